Friend Module modScriptEditor

#Region "Management of Windows Singleton Helper"

    Private WithEvents mfrmSearch As frmSearch
    ''' <summary>
    ''' Returns the one shared dialog, and creates it again after the previous one has gone.
    ''' </summary>
    Public Function GetSearchForm() As frmSearch

        Dim bFirstUse As Boolean = False
        If mfrmSearch Is Nothing Then
            mfrmSearch = New frmSearch
        End If

        Return mfrmSearch

    End Function

    ''' <summary>
    ''' Clearing the field on both Closed and Disposed makes the next GetSearchForm build a new form
    ''' instead of returning a disposed one.
    ''' </summary>
    Private Sub mfrmSearch_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSearch.Closed
        'Allow the form instance to be destroyed.
        mfrmSearch = Nothing
    End Sub

    Private Sub mfrmSearch_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSearch.Disposed
        'Allow the form instance to be destroyed.
        mfrmSearch = Nothing
    End Sub

#End Region 'Management of Windows Singleton Helper

    ''' <summary>
    ''' RTF copied out of a box holding vsText, mended where Mono wrote it. Mono writes a character
    ''' above 255 as \'hhhh (no \u); in a text run holding \ { or } it escapes these only over the
    ''' run's first characters, doubling the backslash of \' escapes there and leaving later braces
    ''' bare; and it may end with a \par that reads back as one more line. Its text has no groups,
    ''' so a bare brace there is text. Should the mended RTF still not read back as vsText, the
    ''' text alone is given, without its colours.
    ''' </summary>
    Friend Function sMonoRtf(ByVal vsRtf As String, ByVal vsText As String) As String
        Dim nBody As Integer = InStr(vsRtf, "{\*\generator Mono RichTextBox;}")
        If nBody = 0 Then Return vsRtf
        nBody += Len("{\*\generator Mono RichTextBox;}") - 1
        Dim sBody As String = Regex.Replace(vsRtf.Substring(nBody, vsRtf.LastIndexOf("}") - nBody), "(?<!\\)((?:\\\\)*)(\\?\\'(?:([1-7][0-9A-F]{2,3})|(?=[0-9A-F]{2}))|[{}])", Function(m) m.Groups(1).Value & If(m.Groups(3).Success, "\u" & Convert.ToInt32(m.Groups(3).Value, 16) & "?", If(m.Groups(2).Value.EndsWith("'"), "\'", "\" & m.Groups(2).Value)))
        Dim oCheck As New RichTextBox
        oCheck.Rtf = vsRtf.Substring(0, nBody) & sBody & "}"
        If oCheck.Text = vsText Then Return vsRtf.Substring(0, nBody) & sBody & "}"
        If oCheck.Text = vsText & vbLf Then Return vsRtf.Substring(0, nBody) & Regex.Replace(sBody, "\\par\s*$", "") & "}"
        Return "{\rtf1\ansi " & Regex.Replace(vsText, "[\\{}]|\n|[^\t -~]", Function(m) If(m.Value = vbLf, "\par ", If(m.Value Like "[\{}]", "\" & m.Value, "\u" & AscW(m.Value) & "?"))) & "}"
    End Function

End Module
