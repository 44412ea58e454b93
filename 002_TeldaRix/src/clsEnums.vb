' Collects the enums shared by the COM-visible classes, many of them mirroring .NET enums with the
' same numbers, plus Shared helpers that turn any enum type into a DataTable of ID and Name rows.
' EnumToDataTable is the core: EnumToComboBox binds its table to a ComboBox, and
' EnumToValueListString flattens it into a separated string. The small value helpers convert an
' enum value to its number or its text.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Microsoft.VisualBasic.ComClass()> <System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsEnums


    ''' <summary>
    ''' The only instance member of the class; all other members are nested enums or Shared, so COM
    ''' clients get one callable method.
    ''' </summary>
    <ComVisible(True)>
    Public Sub DummySubForCOMVisibleNoErrorWarnung()
        MsgBox("hello dummy")
    End Sub

#Region "Enums"

    ''' <summary>
    ''' Members take the numeric values of System.Windows.Forms.DialogResult, so a cast in either
    ''' direction keeps the meaning.
    ''' </summary>
    <ComVisible(True)>
    Public Enum DialogResultEnum
        None = System.Windows.Forms.DialogResult.None
        OK = System.Windows.Forms.DialogResult.OK
        Cancel = System.Windows.Forms.DialogResult.Cancel
        Abort = System.Windows.Forms.DialogResult.Abort
        Retry = System.Windows.Forms.DialogResult.Retry
        Ignore = System.Windows.Forms.DialogResult.Ignore
        Yes = System.Windows.Forms.DialogResult.Yes
        No = System.Windows.Forms.DialogResult.No
    End Enum

    ''' <summary>
    ''' Single bits, so levels combine with Or or + and are tested with And, e.g. (val And
    ''' permLvl_Edit) &lt;&gt; 0.
    ''' </summary>
    <ComVisible(True)>
    Public Enum permLvlEnum
        permLvl_Read = 1
        permLvl_Edit = 2
        permLvl_Add = 4
        permLvl_Delete = 8
    End Enum

    ''' <summary>
    ''' Each combination adds distinct bits, so + equals Or: permVal_EditAdd is 1+2+4 = 7 and
    ''' permVal_EditAddDelete is 15. Every value except permVal_DenyAll contains permLvl_Read.
    ''' </summary>
    <ComVisible(True)>
    Public Enum PermValEnum
        permVal_DenyAll = 0
        permVal_ReadOnly = permLvlEnum.permLvl_Read
        permVal_Edit = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Edit
        permVal_Add = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Add
        permVal_EditAdd = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Edit + permLvlEnum.permLvl_Add
        permVal_ReadDelete = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Delete
        permVal_EditDelete = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Edit + permLvlEnum.permLvl_Delete
        permVal_AddDelete = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Add + permLvlEnum.permLvl_Delete
        permVal_EditAddDelete = permLvlEnum.permLvl_Read + permLvlEnum.permLvl_Edit + permLvlEnum.permLvl_Add + permLvlEnum.permLvl_Delete
    End Enum

    ''' <summary>
    ''' clsEmail.SendEmail passes this to frmMailSend.ShowForm to choose how the mail form is shown.
    ''' </summary>
    <ComVisible(True)>
    Public Enum ShowFormMode
        dontShow = 0
        show = 1
        showTopLevel = 2
        showDialog = 3
    End Enum

    ''' <summary>
    ''' None and Limited are aliases of 0 and 1; Enum.GetNames lists aliases as well, so
    ''' EnumToDataTable yields two rows each for those numbers.
    ''' </summary>
    <ComVisible(True)>
    Public Enum OkProtectionLevelEnum
        NoProtection = 0
        OneDigit = 1
        TwoDigits = 2
        ThreeDigits = 3
        FourCharCode = 4
        FiveCharCode = 5
        None = NoProtection
        Limited = OneDigit
    End Enum


    ''' <summary>
    ''' Enums aus clsString
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(True)>
    Public Enum CutStringLeftRightEnum
        'String / CutString
        CutStringLeft = 1
        CutStringRight = 2
        CutStringBoth = 3
        ''' <summary>
        ''' cutRight and RightString are aliases of 2, so they give extra rows with ID 2 in
        ''' EnumToDataTable; EnumToValueListString passes CutStringRight to clsString.CutString.
        ''' </summary>
        cutRight = CutStringRight
        RightString = CutStringRight
    End Enum

    ''' <summary>
    ''' Von System.Diagnostics.ProcessWindowStyle
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(True)>
    Public Enum ProcessWindowStyleEnum
        ''' <summary>
        ''' Same numbers as System.Diagnostics.ProcessWindowStyle and as
        ''' clsDiagnostics.ProcessWindowStyleEnum, so values cast across all three.
        ''' </summary>
        normal = ProcessWindowStyle.Normal
        maximized = ProcessWindowStyle.Maximized
        minimized = ProcessWindowStyle.Minimized
        hidden = ProcessWindowStyle.Hidden
    End Enum

    ''' <summary>
    ''' Von System.Windows.Forms.DataGridViewAutoSizeColumnMode
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(True)>
    Public Enum AutoSizeDataGridColumsEnum
        none = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        AllCells = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        AllCellsExceptHeader = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        ColumnHeader = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        DisplayedCells = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        DisplayedCellsExceptHeader = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader
        Fill = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    End Enum


#End Region


#Region "Enum Functions"

    ''' <summary>
    ''' wandelt einen Enum in eine Datatable z.B. für read enum values into a combobox
    ''' cbo.ValueMember = Wert des Enums
    ''' cbo.DisplayMember = Name des Enums
    ''' </summary>
    ''' <param name="enumType"></param>
    ''' <param name="strSortBy_ID_or_Name"></param>
    ''' <param name="strUnderscoreReplaceChar"></param>
    ''' <param name="strCutThisInitNameChars"></param>
    ''' <remarks></remarks>
    Public Shared Sub EnumToComboBox(ByVal cbo As ComboBox,
                                                  ByVal enumType As Type,
                                                  Optional ByVal strSortBy_ID_or_Name As String = "ID",
                                                  Optional ByVal strUnderscoreReplaceChar As String = " ",
                                                  Optional ByVal strCutThisInitNameChars As String = "",
                                                  Optional ByVal strFilterExpr As String = "")

        ' Column 0 of the table holds the enum value and column 1 the display name; if
        ' EnumToDataTable fails, Nothing is passed on after the error has been shown.
        Dim dtb As System.Data.DataTable
        dtb = EnumToDataTable(enumType, strSortBy_ID_or_Name, strUnderscoreReplaceChar, strCutThisInitNameChars, strFilterExpr)
        clsListControl.SetDataSource(cbo, dtb, "0", "1", Nothing, -1)

    End Sub

    ''' <summary>
    ''' wandelt einen values Enum in eine Datatable
    ''' </summary>
    ''' <param name="enumType"></param>
    ''' <param name="strSortBy_ID_or_Name"></param>
    ''' <param name="strUnderscoreReplaceChar"></param>
    ''' <param name="strCutThisInitNameChars"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(False)>
    Public Shared Function EnumToDataTable(ByVal enumType As Type,
                                                  Optional ByVal strSortBy_ID_or_Name As String = "ID",
                                                  Optional ByVal strUnderscoreReplaceChar As String = " ",
                                                  Optional ByVal strCutThisInitNameChars As String = "",
                                                  Optional ByVal strFilterExpr As String = "") As DataTable


        ' The table gets an Integer column ID and a String column Name, with one row per name from
        ' Enum.GetNames, aliases included.
        Dim dtb As System.Data.DataTable = New DataTable("MyEnum")

        Dim itemName As String = ""

        Try

            'add the FieldNames to the DataTable
            With dtb.Columns

                .Add("ID", GetType(Integer))
                .Add("Name", GetType(String))

            End With

            With dtb.Rows

                For Each itemName In [Enum].GetNames(enumType)

                    'add enum item name to dtb, replace "_" of enum-names by strUnderscoreReplaceChar
                    Dim strName As String = itemName.Replace("_", strUnderscoreReplaceChar)
                    ' The prefix is matched after the underscore replacement, so it must use the
                    ' replacement character: "windowStyle_Normal" with " " becomes "windowStyle
                    ' Normal", and cutting "windowStyle " leaves "Normal".
                    If Not String.IsNullOrEmpty(strCutThisInitNameChars) AndAlso strName.StartsWith(strCutThisInitNameChars) Then
                        strName = strName.Substring(strCutThisInitNameChars.Length)
                    End If

                    'add row to dtb
                    .Add([Enum].Parse(enumType, itemName), strName)

                Next

            End With

            'apply filter and sort, if passed in

            Dim dv As New DataView(dtb)
            ' strFilterExpr uses DataView.RowFilter syntax over the ID and Name columns, e.g. "ID
            ' > 0"; an invalid expression throws into the Catch.
            If Not String.IsNullOrEmpty(strFilterExpr) Then dv.RowFilter = strFilterExpr
            ' Only "ID" or "Name", in any casing, are applied as the sort; any other value keeps
            ' the order that Enum.GetNames gave.
            If strSortBy_ID_or_Name.Equals("ID", StringComparison.OrdinalIgnoreCase) OrElse _
                    strSortBy_ID_or_Name.Equals("Name", StringComparison.OrdinalIgnoreCase) Then
                dv.Sort = strSortBy_ID_or_Name
            End If

            ' ToTable copies only the rows passing the filter, in the sort order, into a new
            ' table.
            EnumToDataTable = dv.ToTable

        Catch ex As Exception

            ' Also reached when enumType is not an enum type, since Enum.GetNames throws for it.
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' returns a valuelist string out of one single enum.
    ''' </summary>
    ''' <param name="enumType"></param>
    ''' <param name="strSortBy_ID_or_Name"></param>
    ''' <param name="strUnderscoreReplaceChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EnumToValueListString(ByVal enumType As Type,
                                                 Optional ByVal strSortBy_ID_or_Name As String = "ID",
                                                 Optional ByVal strIDNameSepChar As String = ";",
                                                 Optional ByVal strRecordSepChar As String = ";",
                                                 Optional ByVal strUnderscoreReplaceChar As String = "_",
                                                 Optional ByVal strCutInitNameChars As String = "",
                                                 Optional ByVal strFilterExpr As String = "") As String

        Dim sb As New StringBuilder

        Try

            ' The default underscore replacement "_" keeps enum names unchanged here, unlike
            ' EnumToDataTable's default of " ".
            Dim dtb As DataTable = EnumToDataTable(enumType, strSortBy_ID_or_Name, strUnderscoreReplaceChar, strCutInitNameChars, strFilterExpr)

            For Each dtr As DataRow In dtb.Rows
                ' Each row adds ID, separator, Name and record separator; with both separators ";"
                ' and PermValEnum the text starts "0;permVal_DenyAll;1;permVal_ReadOnly;" and ends
                ' in a trailing ";", and is then handed to clsString.CutString with
                ' CutStringRight.
                sb.Append(dtr(0).ToString).Append(strIDNameSepChar).Append(dtr(1).ToString).Append(strRecordSepChar)
            Next

            Return (clsString.CutString(sb.ToString,
                                        strRecordSepChar,
                                        CutStringLeftRightEnum.CutStringRight))

        Catch ex As Exception

            ' A Nothing table from EnumToDataTable fails at dtb.Rows and ends here, so the error
            ' is shown twice and Nothing is returned.
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try


    End Function

    ''' <summary>
    ''' wandelt einen Enum Wert in seinen numerischen string um
    ''' </summary>
    ''' <param name="intEnumItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Diagnostics.DebuggerStepThrough()>
    Public Shared Function EnumValToNumString(ByVal intEnumItem As Integer) As String
        ' "D" formats the number as plain decimal digits, e.g. 7 gives "7" and -3 gives "-3"; an
        ' Integer-based enum value widens to the Integer parameter without a cast.
        Return intEnumItem.ToString("D")
    End Function

    ''' <summary>
    ''' short version of EnumValToNumString
    ''' </summary>
    ''' <param name="intEnumItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ValToNumStr(ByVal intEnumItem As Integer) As String
        Return intEnumItem.ToString("D")
    End Function

    Public Shared Function ValToInt(ByVal intEnumItem As Integer) As Integer
        ' Returns its argument unchanged; called with an enum value, it yields that value as
        ' Integer through the widening conversion.
        Return intEnumItem
    End Function

    Public Shared Function ValueTypeIsEnum(ByRef objValue As Object) As Boolean
        ' A boxed enum value reports its enum type and gives True, while a plain Integer gives
        ' False; Nothing throws a NullReferenceException.
        Return objValue.GetType.IsEnum
    End Function

#End Region

End Class
