Imports System.Data.Common

''' <summary>
''' Business partners (GP) of the main database: health insurers (GPKrKa) and group membership
''' (GPGPGr). The connection is passed in open.
''' </summary>
Public Class clsGP

    ''' <summary>
    ''' Finds the insurer partner by its IK. When there is none and bInsertNew is set, inserts a GP
    ''' row (GPName and GPFaName from sName, GPVorname "(IK)" when bSetVornameToIK is set) and its
    ''' GPKrKa row; when there is one and bUpdate is set, updates its name and address. Returns the
    ''' partner's GPID, or 0 when there is none and none was inserted.
    ''' </summary>
    Public Shared Function InsertGPKrKa(ByVal cnn As DbConnection, ByVal lIK As Integer, ByVal sName As String,
                                        ByVal sPLZ As String, ByVal sOrt As String, ByVal sStrasse As String,
                                        ByVal sBemerkung As String,
                                        ByVal enmKrKaTyp As clsGlobals.KrKaTypEnum, ByVal enmKrKaSubTyp As clsGlobals.KrKaSubTypEnum,
                                        ByVal bUpdate As Boolean, ByVal bInsertNew As Boolean, ByVal bSetVornameToIK As Boolean) As Integer
        Dim lGPID As Integer = CInt(ExecScalar(cnn, "SELECT GPID FROM GPKrKa WHERE KrKaIK=?", 0, lIK))

        If lGPID > 0 Then
            If bUpdate Then
                ExecNonQuery(cnn, "UPDATE GP SET GPName=?, GPFaName=?, PLZ=?, Ort=?, Strasse=? WHERE GPID=?",
                             sName, sName, sPLZ, sOrt, sStrasse, lGPID)
            End If
        ElseIf bInsertNew Then
            ' The next free ID is computed here, so GPID needs no autonumber column.
            lGPID = CInt(ExecScalar(cnn, "SELECT MAX(GPID) FROM GP", 0)) + 1
            ExecNonQuery(cnn, "INSERT INTO GP (GPID, GPName, GPVorname, GPFaName, PLZ, Ort, Strasse, GPBemerkung) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                         lGPID, sName, If(bSetVornameToIK, "(" & lIK.ToString & ")", CObj(DBNull.Value)), sName, sPLZ, sOrt, sStrasse, sBemerkung)
            ExecNonQuery(cnn, "INSERT INTO GPKrKa (GPID, KrKaIK, KrKaTyp, KrKaSubTyp) VALUES (?, ?, ?, ?)",
                         lGPID, lIK, CInt(enmKrKaTyp), CInt(enmKrKaSubTyp))
        End If
        Return lGPID
    End Function

    ''' <summary>
    ''' Puts the partner into the group, unless it is in it already.
    ''' </summary>
    Public Shared Sub PutGPToGPGr(ByVal cnn As DbConnection, ByVal lGPID As Integer, ByVal lGPGrID As Integer)
        If CInt(ExecScalar(cnn, "SELECT COUNT(*) FROM GPGPGr WHERE GPID=? AND GPGrID=?", 0, lGPID, lGPGrID)) = 0 Then
            ExecNonQuery(cnn, "INSERT INTO GPGPGr (GPID, GPGrID) VALUES (?, ?)", lGPID, lGPGrID)
        End If
    End Sub

    ''' <summary>A command with one positional (?) parameter for each value, in order.</summary>
    Private Shared Function CreateCommand(ByVal cnn As DbConnection, ByVal sSQL As String, ByVal ParamArray oValues() As Object) As DbCommand
        Dim cmd As DbCommand = cnn.CreateCommand
        cmd.CommandText = sSQL
        For Each oValue As Object In oValues
            Dim p As DbParameter = cmd.CreateParameter
            p.Value = oValue
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Private Shared Sub ExecNonQuery(ByVal cnn As DbConnection, ByVal sSQL As String, ByVal ParamArray oValues() As Object)
        CreateCommand(cnn, sSQL, oValues).ExecuteNonQuery()
    End Sub

    ''' <summary>The first value of the result, or oDefault for no row or NULL.</summary>
    Private Shared Function ExecScalar(ByVal cnn As DbConnection, ByVal sSQL As String, ByVal oDefault As Object, ByVal ParamArray oValues() As Object) As Object
        Dim oRet As Object = CreateCommand(cnn, sSQL, oValues).ExecuteScalar
        If oRet Is Nothing OrElse oRet Is DBNull.Value Then Return oDefault
        Return oRet
    End Function

End Class
