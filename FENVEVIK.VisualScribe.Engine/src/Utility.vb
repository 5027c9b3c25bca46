''' <summary>
''' Shared helpers for reading and writing INI-style profile files through the ANSI kernel32 profile
''' functions, cutting a string apart piece by piece, making GUID strings, testing for a file and
''' looking for characters. Reads run from GetMultiString to GetMultiValue, which calls
''' GetPrivateString once for each numbered key. GetPrivateString then calls the native reader with
''' a fixed 255-character buffer. No state is kept between calls.
''' </summary>
Friend Class Utility
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Int32, _
    ByVal lpFileName As String) As Int32

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
    ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Int32

    Public Shared Function GetGUID() As String
        Dim g As System.Guid = Guid.NewGuid
        Return g.ToString
    End Function

    Public Shared Sub WriteProfileString(ByVal lpApplicationName As String, _
                                        ByVal lpKeyName As String, _
                                        ByVal lpString As String, _
                                        ByVal lpFileName As String)

        WritePrivateProfileString(lpApplicationName, lpKeyName, lpString, lpFileName)
    End Sub

    ''' <summary>
    ''' Returns the text before the first vsSubStr and removes that text and the separator from
    ''' rsMain. For "a=b;c" and ";" it returns "a=b" and leaves "c". When the separator is missing,
    ''' it returns all of rsMain and leaves rsMain empty.
    ''' </summary>
    Public Shared Function sGetUntil(ByRef rsMain As String, ByVal vsSubStr As String) As String

        Dim lEnd As Integer = InStr(rsMain, vsSubStr)
        If lEnd = 0 Then lEnd = Len(rsMain) + 1
        sGetUntil = Left(rsMain, lEnd - 1)
        rsMain = Mid(rsMain, lEnd + Len(vsSubStr))

    End Function

    Public Shared Sub GetPrivateString(ByRef sSection As String, _
                                        ByRef sVariable As String, _
                                        ByRef sDefault As String, _
                                        ByRef sData As String, _
                                        ByRef sFileName As String)
        'Receive a private string
        Dim RT As Integer

        ' The native call fills this 255-space buffer and returns how many characters it copied,
        ' so Left$ keeps just the value. A zero count falls back to sDefault.
        sData = Space(255)
        RT = GetPrivateProfileString(sSection, sVariable, sDefault, sData, 255, sFileName)

        If RT > 0 Then
            sData = Left$(sData, RT)
        Else
            sData = sDefault
        End If


    End Sub

    Public Shared Function GetMultiValue(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String) As Collection
        Dim Implode As New Collection
        Dim iLine As Int32
        Dim ImplodedLine As String
        Dim sData As String
        ' Reads keys vsItem1, vsItem2 and so on, and stops at the first one that is missing or
        ' empty. With Path1, Path2 and Path4 set, only two values come back.
        Do
            iLine += 1
            ImplodedLine = vsItem & iLine

            Call GetPrivateString(vsSection, ImplodedLine, "", sData, vsINI)

            If sData = "" Then Exit Do

            Implode.Add(sData)
        Loop

        GetMultiValue = Implode
    End Function


    Public Shared Function GetMultiString(ByVal vsSection As String, ByVal vsItem As String, ByVal vsINI As String, Optional ByVal vsSeperator As String = vbCrLf) As String
        Dim Control As Collection = GetMultiValue(vsSection, vsItem, vsINI)

        Dim sOut As String
        For I As Integer = 1 To Control.Count
            ' The separator is added only after sOut already holds text, so the items a and b
            ' become a, separator, b, with no leading separator.
            sOut &= IIf(sOut = "", "", vsSeperator) & Control.Item(I)
        Next

        GetMultiString = sOut
    End Function

    Public Shared Function FileExists(ByVal vsFileName As String) As Boolean

        FileExists = Dir(vsFileName) <> ""

    End Function

    ''' <summary>
    ''' Returns True at the first character of vsCharList that is found in vsCheckString. An empty
    ''' vsCharList gives False.
    ''' </summary>
    Public Shared Function bContains(ByVal vsCheckString As String, ByVal vsCharList As String) As Boolean
        'Boolean checks to see if CheckString contains any of the characters
        'in CharList.
        For iCnt As Integer = 0 To vsCharList.Length - 1

            If InStr(vsCheckString, vsCharList.Chars(iCnt)) > 0 Then
                bContains = True
                Exit Function
            End If
        Next
        'Default bContains to false if it passes the above test
        bContains = False
    End Function
End Class
