Imports System.Text
Imports System.Runtime.InteropServices

<ComClass(), ComVisible(True)>
Public Class clsRandom

  ' One generator for all calls: a new Random seeded from the clock in every call gives the same
  ' numbers to calls within one clock tick.
  Private Shared ReadOnly m_objRnd As New Random

  <ComVisible(False)>
  Public Shared Function GetRandomNo(ByVal intLowerBoundInc As Integer,
              ByVal intUpperBoundIncl As Integer) As Integer

    ' Random.Next excludes its upper bound, so the +1 makes it inclusive. For example, (1, 6)
    ' calls Next(1, 7) and returns 1 to 6. Random is not thread-safe, hence the lock.
    SyncLock m_objRnd
      Return m_objRnd.Next(intLowerBoundInc, intUpperBoundIncl + 1)
    End SyncLock

  End Function


  <ComVisible(True)>
  Public Function GetRandomNoCOM(ByVal intLowerBoundInc As Integer,
              ByVal intUpperBoundIncl As Integer) As Integer

    Return GetRandomNo(intLowerBoundInc, intUpperBoundIncl)

  End Function


  <ComVisible(False)>
  Public Shared Function CreateRandomCode(Optional ByVal intLenBlock As Integer = 4,
                                          Optional ByVal intBlocks As Integer = 4,
                                          Optional ByVal strBlockSepChr As String = "-",
                                          Optional ByVal strCharList As String = "0,1,2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z",
                                          Optional ByVal blnDoRandomUCASElcase As Boolean = False) As String

    Dim strRet As New StringBuilder
    ' Entries are comma-separated and may be longer than one character. An empty entry, as from
    ' ",,", can be picked as an empty string.
    Dim astrChars() As String = Split(strCharList, ",")
    Dim intUp As Integer = astrChars.GetUpperBound(0)
    Dim strSelChar As String = ""

    Try
      For intRun As Integer = 1 To intBlocks
        For intJ As Integer = 1 To intLenBlock
          strSelChar = astrChars(GetRandomNo(0, intUp))

          If blnDoRandomUCASElcase Then
            ' GetRandomNo(1, 2) returns 1 or 2, so each character is uppercased about half the time.
            If GetRandomNo(1, 2) Mod 2 = 0 Then
              strSelChar = strSelChar.ToUpper

            Else
              strSelChar = strSelChar.ToLower
            End If
          End If

          strRet.Append(strSelChar)
        Next

        ' The separator goes only between blocks. The defaults give 4 blocks of 4, which is 19
        ' characters.
        If intRun < intBlocks Then
          strRet.Append(strBlockSepChr)
        End If
      Next

      Return strRet.ToString

    Catch ex As Exception
      MsgBox(ex.Message & vbCrLf &
             ex.Source)
      Return Nothing
    End Try

  End Function


  <ComVisible(True)>
  Public Function CreateRandomCodeCOM(Optional ByVal intLenBlock As Integer = 4,
                                      Optional ByVal intBlocks As Integer = 4,
                                      Optional ByVal strBlockSepChr As String = "-",
                                      Optional ByVal strCharList As String = "0,1,2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z",
                                      Optional ByVal blnDoRandomUCASElcase As Boolean = False) As String
    Return CreateRandomCode(intLenBlock, intBlocks, strBlockSepChr, strCharList, blnDoRandomUCASElcase)
  End Function

End Class
