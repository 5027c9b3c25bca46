''' <summary>
''' Static helpers for reading and writing INI files through the kernel32 ANSI profile APIs, plus
''' small string and file checks. GetMultiValue reads numbered keys through GetPrivateString until
''' one comes back empty, and GetMultiString joins the values it collects with a separator.
''' sGetUntil removes the leading part of its ByRef argument, so calling it repeatedly splits a
''' string into tokens. No state is kept between calls.
''' </summary>
Friend Class RETDBUtility
#Region " Ini File Utilities "
 
    '############################################
    ' API Declares
    '############################################
 
    Private Declare Function GetPrivateProfileString _
        Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpApplicationName As String, ByVal lpKeyName As String, _
    ByVal lpDefault As String, ByVal lpReturnedString As String, _
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer
 
    Private Declare Function WritePrivateProfileString _
        Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As String, ByVal lpKeyName As String, _
    ByVal lpString As String, ByVal lpFileName As String) As Integer
 
    'use to create a new guid.  As this is a visual scribe
    'utility class, this call is under the FENVEVIK namespace.
    Public Shared Function GetGUID() As String
        Return Guid.NewGuid().ToString()
    End Function

    ''' <summary>
    ''' The API's return value is thrown away, so the caller is never told whether the write
    ''' succeeded.
    ''' </summary>
    Public Shared Sub WriteProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String)
        WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)
    End Sub
    '############################################
    ' Get the Sub String
    '############################################
    Public Shared Function sGetUntil(ByRef rsMain As String, ByVal vsSubStr As String) As String
        Dim iCount As Integer
        Dim sTmp As String
        ' The search is case-sensitive. For example, rsMain "a,b" with separator "," gives iCount
        ' 2, so the function returns "a" and leaves "b" in rsMain. With no match, iCount becomes
        ' Len+1, so the whole string is returned and rsMain ends up empty.
        iCount = InStr(rsMain, vsSubStr, vbBinaryCompare)
        If iCount = 0 Then
            iCount = Len(rsMain) + 1
        End If
        sTmp = Left(rsMain, iCount - 1)
        rsMain = Mid(rsMain, iCount + Len(vsSubStr))
        sGetUntil = sTmp
    End Function

    '#############################################
    ' Read data from ini file
    '#############################################
    Public Shared Sub GetPrivateString(ByRef sSection As String, ByRef sVariable As String, ByRef sDefault As String, ByRef sData As String, ByRef sFileName As String)
        Dim RTN As Integer
 
        ' The API copies into this preallocated 255-character buffer and returns how many
        ' characters it copied, so longer values are cut short to fit.
        sData = Space(255)
        RTN = GetPrivateProfileString(sSection, sVariable, sDefault, sData, 255, sFileName)
    If RTN > 0 Then
            sData = Left$(sData, RTN)
        Else
            ' A missing key with an empty default and an empty value both give a count of zero,
            ' and sDefault is then returned directly.
            sData = sDefault
        End If
 
    End Sub
    Public Shared Function GetMultiValue(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String) As Collection
        Dim col As New Collection
        Dim strVal As String
        Dim iIdx As Integer
    Dim strKey As String

        ' Keys are numbered from 1, and the loop stops at the first key that is missing or empty,
        ' so any gap ends the list. For example, vsItem "File" reads File1, File2 and so on.
        Do
        iIdx = iIdx + 1
            strKey = vsItem & iIdx
            GetPrivateString(vsSection, strKey, "", strVal, vsINI)

            If strVal = "" Then
                Exit Do
            End If

            col.Add(strVal)
        Loop
    Return col
    End Function

    Public Shared Function GetMultiString(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String, Optional ByVal vsSeperator As String = vbCrLf) As String
        Dim rtnCol As Collection = GetMultiValue(vsSection, vsItem, vsINI)
        Dim strRtn As String
        Dim iIdx As Integer
        For iIdx = 1 To rtnCol.Count()
            ' strRtn starts unassigned, and Nothing compares equal to "" in VB, so the first value
            ' gets no separator in front of it and each later value gets one.
            strRtn &= iif(strRtn = "", "", vsSeperator) & rtnCol(iIdx)
        Next

        Return strRtn
    End Function
 
#End Region

#Region " File utils "
    Public Shared Function FileExists(ByVal vsFileName As String) As Boolean
        ' Dir returns the name of the first match or an empty string, so a wildcard pattern that
        ' matches any file also counts as existing.
        Return Dir(vsFileName) <> ""
    End Function
#End Region

    Public Shared Function bContains(ByVal vsCheckString As String, ByVal vsCharList As String) As Boolean
        Dim iCharIdx As Integer
        ' Returns True as soon as any one character of vsCharList appears in vsCheckString,
        ' comparing case-sensitively; an empty vsCharList gives False.
        For iCharIdx = 0 To vsCharList.Length - 1
            If InStr(vsCheckString, vsCharList.Chars(iCharIdx), vbBinaryCompare) > 0 Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
