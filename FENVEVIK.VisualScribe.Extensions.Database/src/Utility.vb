''' <summary>
''' Gathers static helpers for INI files read and written through the kernel32 ANSI profile
''' functions, plus small string and file checks. GetPrivateString wraps the raw read with a fixed
''' 255-character buffer and a default value. GetMultiValue calls it for numbered keys until one is
''' missing, and GetMultiString joins those results.
''' </summary>
Friend Class Utility
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer


    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Integer


    Public Shared Function GetGUID() As String
        Return Guid.NewGuid.ToString()
    End Function

    Public Shared Sub WriteProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String)
        ' The API's success result is not passed back to the caller.
        WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)
    End Sub

    ''' <summary>
    ''' Returns the text before the first vsSubStr and trims that part plus the separator from
    ''' rsMain. For example, "a;b;c" with ";" returns "a" and leaves "b;c". If the separator is
    ''' absent, the whole string is returned and rsMain becomes "".
    ''' </summary>
    Public Shared Function sGetUntil(ByRef rsMain As String, ByVal vsSubStr As String) As String
        Dim lnPos As Integer
        lnPos = InStr(rsMain, vsSubStr)
        If lnPos = 0 Then lnPos = Len(rsMain) + 1
        sGetUntil = Left(rsMain, lnPos - 1)
        rsMain = Mid(rsMain, lnPos + Len(vsSubStr))
    End Function

    Public Shared Sub GetPrivateString(ByRef sSection As String, ByRef sVariable As String, ByRef sDefault As String, ByRef sData As String, ByRef sFileName As String)
        Dim lnChars As Integer
        ' The API fills at most 255 characters including its terminator, so longer values come
        ' back cut to 254.
        sData = Space(255)
        lnChars = GetPrivateProfileString(sSection, sVariable, sDefault, sData, 255, sFileName)
        ' lnChars counts copied characters without the terminator; zero covers both a missing key
        ' and an empty value, and both yield sDefault.
        If lnChars > 0 Then
            sData = Left(sData, lnChars)
        Else
            sData = sDefault
        End If
    End Sub

    ''' <summary>
    ''' Reads vsItem1, vsItem2 and so on until the first missing or empty key. With File1, File2 and
    ''' File4 present, only two items are returned because File3 stops the loop.
    ''' </summary>
    Public Shared Function GetMultiValue(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String) As Collection
        Dim lnIndex As Integer, lsKey As String, lsData As String
        GetMultiValue = New Collection
        While True
            lnIndex = lnIndex + 1
            lsKey = vsItem + CStr(lnIndex)
            GetPrivateString(vsSection, lsKey, "", lsData, vsINI)
            If lsData = "" Then Exit Function
            GetMultiValue.Add(lsData)
        End While
    End Function

    Public Shared Function GetMultiString(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String, Optional ByVal vsSeperator As String = vbCrLf) As String
        Dim lsData As Collection, lnIdx As Integer, lsFenvevik As String
        lsData = GetMultiValue(vsSection, vsItem, vsINI)
        For lnIdx = 1 To lsData.Count
            ' The separator goes only between items, so "a" and "b" become "a", vbCrLf, "b", with
            ' no leading separator.
            lsFenvevik = lsFenvevik & IIf(lsFenvevik = "", "", vsSeperator) & lsData.Item(lnIdx)
        Next
        Return lsFenvevik
    End Function

    Public Shared Function FileExists(ByVal vsFileName As String) As Boolean
        ' Dir returns "" when nothing matches; a wildcard pattern counts as existing if any file
        ' matches it.
        FileExists = Dir(vsFileName) <> ""
    End Function

    Public Shared Function bContains(ByVal vsCheckString As String, ByVal vsCharList As String) As Boolean
        Dim lnPos As Integer

        For lnPos = 0 To vsCharList.Length - 1
            ' True as soon as any single character of vsCharList occurs in vsCheckString; an empty
            ' list gives False.
            If InStr(vsCheckString, vsCharList.Chars(lnPos)) > 0 Then Return True
        Next
        Return False
    End Function

End Class
