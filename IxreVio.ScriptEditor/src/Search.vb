' Runs find, find-next and replace for one ScriptEditControl through a search form obtained from
' modScriptEditor.GetSearchForm, which this class binds to its editor and listens to through
' WithEvents. A form event such as DoSearch or ReplaceSingular runs pSearch. pSearch reads the
' form's options, works out a 1-based start from the editor's selection and the fields kept from
' the previous search, and then selects the match. The fields carry state from one press to the
' next, and pResetSearch must run whenever the caret moves outside a search, so keystrokes,
' clicks, focus and form events call it. The parent form and, for an MDI child, its MDI parent are
' tracked so the search form is rebound to this editor when that window becomes active.
Option Explicit On 
Public Class Search
    ''' <summary>
    ''' Fetched again from GetSearchForm before most uses and set to Nothing when the form closes;
    ''' the event handlers compare its ScriptEditControl with mseSearch because that property can
    ''' point at an editor other than this one.
    ''' </summary>
    Private WithEvents mfrmSearchForm As frmSearch

    Private WithEvents mfrmParent As Form
    Private msSearch As String
    Private WithEvents mseSearch As ScriptEditControl
    ''' <summary>
    ''' 1-based position where the current search region began, taken from the caret by
    ''' pResetSearch; in direction 0, a match at or beyond it after the wrap ends the pass.
    ''' </summary>
    Private mnStartPos As Integer
    ''' <summary>
    ''' True once pSearch has selected a match since the last reset; together with mnCurrentPos it
    ''' tells a follow-on search apart from a caret the user has moved.
    ''' </summary>
    Private mbFound As Boolean
    ''' <summary>
    ''' Index from Combo1: 0 searches forward and wraps once to the text start, 1 searches forward
    ''' to the end without wrapping, and 2 searches backward without wrapping.
    ''' </summary>
    Private mnDirection As Integer
    ''' <summary>
    ''' 1-based start handed to InStr or InStrRev; GetNextWholeWordPosition also moves it as it
    ''' skips matches that are not whole words.
    ''' </summary>
    Private mnSearchStartPos As Integer
    ''' <summary>
    ''' Set when a direction-0 search has wrapped back to position 1, so every later match must lie
    ''' before mnStartPos.
    ''' </summary>
    Private mbLoopComplete As Boolean
    ''' <summary>
    ''' 0-based SelectionStart recorded after the last match or replacement; a different
    ''' SelectionStart on the next call means the caret was moved.
    ''' </summary>
    Private mnCurrentPos As Integer
    Private mbSearchFormDisplayed As Boolean = False

    Private WithEvents mfrmMDIParent As Form 'if frmParent (above) is an MDI child

    ''' <summary>
    ''' Looks up the editor's form at once so that its activation events can rebind the search form.
    ''' </summary>
    Public Sub New(ByVal vseSearch As ScriptEditControl)
        mseSearch = vseSearch
        pGetParentForm()
    End Sub

    Public Sub SetTextFromControl()

        Dim nPosition As Integer

        ' The form is bound to this editor before pResetSearch runs, because pResetSearch only
        ' acts when that binding matches.
        mfrmSearchForm = modScriptEditor.GetSearchForm()
        mfrmSearchForm.ScriptEditControl = mseSearch
        pResetSearch()
        mnSearchStartPos = mnStartPos + 1

        'set the search text to the selected text if there is any.
        If mseSearch.InternalControl.SelectionLength > 0 Then
            nPosition = InStr(1, mseSearch.InternalControl.SelectedText, vbLf, CompareMethod.Binary)

            ' The selected text, with its formatting passed through sMonoRtf, becomes the search
            ' string; it is then fully selected and given a regular style with the ReplaceText
            ' font.
            mfrmSearchForm.SearchText.Rtf = sMonoRtf(mseSearch.InternalControl.SelectedRtf, mseSearch.InternalControl.SelectedText)
            mfrmSearchForm.SearchText.SelectionStart = 0
            mfrmSearchForm.SearchText.SelectionLength = Len(mfrmSearchForm.SearchText.Text)
            mfrmSearchForm.SearchText.SelectionFont = New Font(mfrmSearchForm.ReplaceText.Font, FontStyle.Regular)

        End If

        mfrmSearchForm.Show()
        mfrmSearchForm.Focus()

    End Sub


    ''' <summary>
    ''' Public entry point for a search that shows no messages; it returns the 1-based match
    ''' position, or 0 when there is no match.
    ''' </summary>
    Public Function Search() As Integer
        mfrmSearchForm = modScriptEditor.GetSearchForm()
        Search = pSearch()
    End Function


    ''' <summary>
    ''' Returns the 1-based position of the match it selected, or 0 when there is none; it rereads
    ''' the form's options on every call, so changes made on the form apply to the next press.
    ''' </summary>
    Private Function pSearch() As Integer

        mfrmSearchForm = modScriptEditor.GetSearchForm()

        'get the search parameters
        msSearch = mfrmSearchForm.SearchText.Text
        mnDirection = mfrmSearchForm.Combo1.SelectedIndex
        Dim bMatchCase As Boolean = mfrmSearchForm.MatchCase.Checked
        Dim bWholeWord As Boolean = mfrmSearchForm.WholeWord.Checked

        'don't aways reset the search, because then the
        'selection start is reset for each new search
        If mbFound And mseSearch.InternalControl.SelectionStart <> mnCurrentPos Then
            'The user has changed something - reset search
            pResetSearch()
        End If

        Dim nFoundPos As Integer

        'search the text
        Select Case mnDirection
            Case 0 'down
                If mbFound Then
                    ' Starts just after the selected match. For example, a selection at 0-based
                    ' start 4 with length 3 covers 1-based positions 5 to 7, so the search resumes
                    ' at 8.
                    mnSearchStartPos = _
                        mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength + 1
                Else
                    ' With no match of its own yet, a selection that already equals the search
                    ' string is stepped over, so find moves on to the next occurrence; otherwise
                    ' the search begins at the selection start so a match there is found.
                    If mseSearch.InternalControl.SelectedText = mfrmSearchForm.SearchText.Text Then
                        mnSearchStartPos = _
                            mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength + 1

                    Else
                        mnSearchStartPos = mseSearch.InternalControl.SelectionStart + 1
                    End If
                End If

                If bMatchCase Then
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(True, True)
                    Else
                        nFoundPos = InStr(mnSearchStartPos, mseSearch.InternalControl.Text, msSearch, CompareMethod.Binary)
                    End If

                Else
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(False, True)
                    Else
                        ' Case is ignored by upper-casing both the text and the search string
                        ' before a binary compare.
                        nFoundPos = InStr(mnSearchStartPos, UCase(mseSearch.InternalControl.Text), UCase(msSearch), CompareMethod.Binary)
                    End If
                End If

                ' After the wrap, a match at or beyond the region start would repeat ground
                ' already covered, so it counts as not found. For example, a caret at 0-based 10
                ' gives mnStartPos 11; after the end is reached the search restarts at 1, a match
                ' at 5 is taken, and one at 11 or later ends the pass.
                If nFoundPos >= mnStartPos And mbLoopComplete Then
                    nFoundPos = 0
                ElseIf nFoundPos = 0 And mnSearchStartPos >= mnStartPos And mbLoopComplete = False Then
                    'try again from very beginning
                    mnSearchStartPos = 1
                    ' The same four-way choice of search runs again from position 1.
                    If bMatchCase Then
                        If bWholeWord Then
                            nFoundPos = GetNextWholeWordPosition(True, True)
                        Else
                            nFoundPos = InStr(mnSearchStartPos, mseSearch.InternalControl.Text, msSearch, CompareMethod.Binary)
                        End If

                    Else
                        If bWholeWord Then
                            nFoundPos = GetNextWholeWordPosition(False, True)
                        Else
                            nFoundPos = InStr(mnSearchStartPos, UCase(mseSearch.InternalControl.Text), UCase(msSearch), CompareMethod.Binary)
                        End If
                    End If

                    ' On the wrapped pass only matches before the region start count.
                    If nFoundPos >= mnStartPos Then
                        nFoundPos = 0
                    End If
                    ' Set even when nothing was found, so the next call does not wrap a second
                    ' time.
                    mbLoopComplete = True
                End If

            ' Unlike index 0, this branch has no wrap, so reaching the end of the text returns 0.
            Case 1 'All -- down from the current position
                'don't look backwards from the start of the selected text
                If mbFound Then
                    mnSearchStartPos = _
                        mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength + 1
                Else
                    If mseSearch.InternalControl.SelectedText = mfrmSearchForm.SearchText.Text Then
                        mnSearchStartPos = _
                            mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength + 1
                    Else
                        'don't want to start search from 1 
                        mnSearchStartPos = mseSearch.InternalControl.SelectionStart + 1
                    End If

                End If

                If bMatchCase Then
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(True, True)
                    Else
                        nFoundPos = InStr(mnSearchStartPos, mseSearch.InternalControl.Text, msSearch, CompareMethod.Binary)
                    End If

                Else
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(False, True)
                    Else
                        nFoundPos = InStr(mnSearchStartPos, UCase(mseSearch.InternalControl.Text), UCase(msSearch), CompareMethod.Binary)
                    End If
                End If

            Case 2 'up
                If mbFound Then
                    ' The 0-based selection start equals the number of characters before the
                    ' selection, so used as an InStrRev start it confines matches to the text
                    ' above the selection.
                    mnSearchStartPos = mseSearch.InternalControl.SelectionStart
                Else
                    If mseSearch.InternalControl.SelectedText = mfrmSearchForm.SearchText.Text Then
                        mnSearchStartPos = mseSearch.InternalControl.SelectionStart
                    Else
                        ' For an unrelated selection, the selected characters are included, so a
                        ' match inside the selection can be found.
                        mnSearchStartPos = mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength
                    End If
                End If

                ' InStrRev rejects a start of 0, and a caret at the very beginning leaves nothing
                ' above it to search.
                If mnSearchStartPos = 0 Then
                    nFoundPos = 0
                ElseIf bMatchCase Then
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(True, False)
                    Else
                        nFoundPos = InStrRev(mseSearch.InternalControl.Text, msSearch, mnSearchStartPos, CompareMethod.Binary)
                    End If
                Else
                    If bWholeWord Then
                        nFoundPos = GetNextWholeWordPosition(False, False)
                    Else
                        nFoundPos = InStrRev(UCase(mseSearch.InternalControl.Text), UCase(msSearch), mnSearchStartPos, CompareMethod.Binary)
                    End If

                End If
        End Select


        ' Focus returns to the editor whether or not a match was found.
        mseSearch.InternalControl.Focus()
        If nFoundPos Then
            ' Converts the 1-based InStr result to the 0-based SelectionStart, and records it in
            ' mnCurrentPos so the next call knows the selection is its own.
            mseSearch.InternalControl.SelectionStart = nFoundPos - 1
            mseSearch.InternalControl.SelectionLength = Len(msSearch)
            mbFound = True
            mnCurrentPos = mseSearch.InternalControl.SelectionStart
        End If

        pSearch = nFoundPos
    End Function

    Public Sub ShowSearchForm()
        mfrmSearchForm = modScriptEditor.GetSearchForm()
        mfrmSearchForm.Show()
    End Sub

    ''' <summary>
    ''' Starts a fresh search region at the caret by clearing mbFound and mbLoopComplete and
    ''' recomputing mnStartPos; it does nothing while the form is closed or bound to another editor.
    ''' </summary>
    Private Sub pResetSearch()
        If mfrmSearchForm IsNot Nothing Then
            If mfrmSearchForm.ScriptEditControl Is mseSearch Then
                mbFound = False
                mnDirection = mfrmSearchForm.Combo1.SelectedIndex
                ' The forward directions take the 1-based position of the selection start;
                ' direction 2 takes the selection end.
                Select Case mnDirection
                    Case 0
                        mnStartPos = mseSearch.InternalControl.SelectionStart + 1
                    Case 1
                        mnStartPos = mseSearch.InternalControl.SelectionStart + 1
                    Case 2
                        mnStartPos = mseSearch.InternalControl.SelectionStart + mseSearch.InternalControl.SelectionLength
                End Select
                mnCurrentPos = mseSearch.InternalControl.SelectionStart
                mbLoopComplete = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes the 1-based start and the length of a match and reports whether the characters on both
    ''' sides are separators: one of .[](){}, a space, a line feed, or a character the editor
    ''' reports as a delimiter or token bracket. A match at position 1 has no character before it,
    ''' so that side counts as separated.
    ''' </summary>
    Private Function WholeWord(ByVal vnCurPos As Integer, ByVal vnStringLength As Integer) As Boolean
        Dim pchar As String = ""
        Dim nchar As String
        Dim pword As Boolean = True
        Dim nword As Boolean = True

        If vnCurPos > 1 Then
            pchar = Mid(mseSearch.InternalControl.Text, vnCurPos - 1, 1)
            If (InStr(1, ".[](){}", pchar, CompareMethod.Binary) = 0) And _
                pchar <> " " And _
                pchar <> vbLf And _
                Not mseSearch.IsCharDelimiter(pchar) And _
                Not mseSearch.IsCharTokenBracket(pchar) Then
                'not seperated from previous word 
                pword = False
            End If
        End If

        ' The character after the match sits at vnCurPos plus the length; for example, a
        ' 3-character match at 5 checks position 8.
        If vnCurPos < Len(mseSearch.InternalControl.Text) Then
            nchar = Mid(mseSearch.InternalControl.Text, vnCurPos + vnStringLength, 1)
            If (InStr(1, ".[](){}", nchar, CompareMethod.Binary) = 0) And _
                nchar <> " " And _
                nchar <> vbLf And _
                Not mseSearch.IsCharDelimiter(nchar) And _
                Not mseSearch.IsCharTokenBracket(nchar) Then
                'not seperated from next word 
                nword = False
            End If
        End If

        If pword And nword Then
            WholeWord = True
        Else
            WholeWord = False
        End If
    End Function

    ''' <summary>
    ''' Runs one search for the form's find button and reports the result. When nothing more is
    ''' found after at least one match since the last reset, the region is reported as searched;
    ''' otherwise the text is reported as not found.
    ''' </summary>
    Private Sub mfrmSearchForm_DoSearch() Handles mfrmSearchForm.DoSearch
        Dim nPosition As Integer
        Try
            If mfrmSearchForm.ScriptEditControl Is mseSearch Then
                If mfrmSearchForm.SearchText.Text = "" Then
                    MsgBox("Search string cannot be empty.")
                    Exit Sub
                End If
                nPosition = pSearch()
                If nPosition = 0 Then
                    If mbFound Then
                        MsgBox("The specified region has been searched.", MsgBoxStyle.OkOnly, "Visual Scribe")

                    Else
                        MsgBox("Search text is not found.", MsgBoxStyle.OkOnly, "Visual Scribe")
                    End If
                    ' The reset makes the next press start a new pass from the caret, and the
                    ' search text is selected so it can be retyped at once.
                    pResetSearch()
                    mfrmSearchForm.SearchText.SelectionStart = 0
                    mfrmSearchForm.SearchText.SelectionLength = Len(mfrmSearchForm.SearchText.Text)
                    mfrmSearchForm.SearchText.Focus()
                End If
            End If 'mfrmSearchForm.ScriptEditControl Is mseSearch
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the plain search and skips matches that WholeWord rejects, returning the 1-based
    ''' position of the first whole-word match, or 0. It reads and moves the shared
    ''' mnSearchStartPos, so pSearch sees the advanced value afterwards.
    ''' </summary>
    Private Function GetNextWholeWordPosition(ByVal vbMatchCase As Boolean, ByVal vbDirectionDown As Boolean) As Integer

        Dim nFoundAt As Integer

        If vbDirectionDown Then

            While True
                If vbMatchCase Then
                    nFoundAt = InStr(mnSearchStartPos, mseSearch.InternalControl.Text, msSearch, CompareMethod.Binary)
                Else
                    nFoundAt = InStr(mnSearchStartPos, UCase(mseSearch.InternalControl.Text), UCase(msSearch), CompareMethod.Binary)
                End If

                If nFoundAt = 0 Then
                    'not found
                    Exit While
                ElseIf WholeWord(nFoundAt, Len(msSearch)) Then
                    'found it
                    Exit While
                End If

                'keep looking
                mnSearchStartPos = nFoundAt + Len(msSearch)
            End While

        Else

            While True
                If vbMatchCase Then
                    nFoundAt = InStrRev(mseSearch.InternalControl.Text, msSearch, mnSearchStartPos, CompareMethod.Binary)
                Else
                    nFoundAt = InStrRev(UCase(mseSearch.InternalControl.Text), UCase(msSearch), mnSearchStartPos, CompareMethod.Binary)
                End If

                If nFoundAt = 0 Then
                    'not found
                    Exit While
                ElseIf WholeWord(nFoundAt, Len(msSearch)) Then
                    'found it
                    Exit While
                End If

                'keep looking
                mnSearchStartPos = nFoundAt
                ' Going up, a start equal to the rejected position already excludes a match longer
                ' than one character, but a 1-character match would be found again. For example,
                ' searching x rejected at 7 moves the start to 6; reaching 0 ends the search
                ' because InStrRev rejects that start.
                If Len(msSearch) = 1 Then
                    mnSearchStartPos = nFoundAt - 1
                    If mnSearchStartPos = 0 Then
                        nFoundAt = 0
                        Exit While
                    End If
                End If
            End While

        End If

        Return nFoundAt

    End Function

    ''' <summary>
    ''' Acts only when the form is bound to this editor, and shows any error in a message box
    ''' instead of passing it back to the form.
    ''' </summary>
    Private Sub mfrmSearchForm_ReplaceSingular() Handles mfrmSearchForm.ReplaceSingular
        Try
            If mfrmSearchForm.ScriptEditControl Is mseSearch Then
                ReplaceSingular()
            End If 'mfrmSearchForm.ScriptEditControl Is mseSearch
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks both strings before any edit: neither may contain the editor's OpenBracket or
    ''' CloseBracket, and the search string may not be empty.
    ''' </summary>
    Private Sub ReplaceSingular()
        Dim nPos As Integer

        If ContainsTokenBrackets(False) Then
            MsgBox("Replace string cannot contain token brackets.")
            mfrmSearchForm.Focus()
        ElseIf ContainsTokenBrackets(True) Then
            MsgBox("Search string cannot contain token brackets.")
            mfrmSearchForm.Focus()
        ElseIf mfrmSearchForm.SearchText.Text = "" Then
            MsgBox("No replacement was made.  Search string cannot be empty.")
            mfrmSearchForm.Focus()
        Else
            ' The first press only finds and selects. Text is replaced only when the selection is
            ' still the match a search found, or when it already equals the search text.
            If (mbFound = False Or mseSearch.InternalControl.SelectionStart <> mnCurrentPos) And mseSearch.InternalControl.SelectedText <> mfrmSearchForm.SearchText.Text Then
                nPos = pSearch()
                If nPos = 0 Then
                    MsgBox("Search text is not found.", MsgBoxStyle.OkOnly, "Visual Scribe")
                End If
                mfrmSearchForm.Focus()
            Else

                mseSearch.TakeSnapshot(True)

                mseSearch.InternalControl.SelectedText = mfrmSearchForm.ReplaceText.Text
                ' Searching up, the caret goes back to the start of the replacement.
                If mfrmSearchForm.Combo1.SelectedIndex = 2 Then mseSearch.InternalControl.SelectionStart -= Len(mfrmSearchForm.ReplaceText.Text)

                ' Setting SelectedText leaves the caret after the inserted text with nothing
                ' selected. Recording that position stops pSearch from taking it as a user move.
                ' The next search then starts beyond the replacement in the search's direction,
                ' so replacement text that contains the search string is not matched again.
                mnCurrentPos = mseSearch.InternalControl.SelectionStart

                ' Selects the next match right away, so each press replaces what is selected and
                ' then shows the next candidate.
                nPos = pSearch()
                If nPos = 0 Then
                    MsgBox("The specified region has been searched.", MsgBoxStyle.OkOnly, "Visual Scribe")
                    ' No match is selected now, so the next press must search again, not replace.
                    pResetSearch()
                End If
                mfrmSearchForm.Focus()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces every match in one pass around the text, starting at the caret, and reports the
    ''' count; a selection that already equals the search string is replaced first. Setting Combo1
    ''' to index 0 makes pSearch use the wrapping direction, so the loop ends when the wrapped pass
    ''' reaches the region start, and that direction stays selected on the form afterwards.
    ''' </summary>
    Private Sub ReplaceAll()

        Dim nNumberOfReplaces As Integer = 0
        Dim nPos As Integer = 0

        If ContainsTokenBrackets(False) Then
            MsgBox("Replace string cannot contain token brackets.")
            mfrmSearchForm.Focus()
        ElseIf ContainsTokenBrackets(True) Then
            MsgBox("Search string cannot contain token brackets.")
            mfrmSearchForm.Focus()
        ElseIf mfrmSearchForm.SearchText.Text = "" Then
            MsgBox("No replacements were made.  Search string cannot be empty.")
            mfrmSearchForm.Focus()
        Else
            pResetSearch()
            If mbFound = False And mseSearch.InternalControl.SelectedText = mfrmSearchForm.SearchText.Text Then
                mbFound = True
                mnCurrentPos = mseSearch.InternalControl.SelectionStart

                If nNumberOfReplaces = 0 Then
                    mseSearch.TakeSnapshot(True)
                End If
                mseSearch.InternalControl.SelectedText = mfrmSearchForm.ReplaceText.Text
                mnCurrentPos = mseSearch.InternalControl.SelectionStart

                nNumberOfReplaces += 1
            End If
            mfrmSearchForm.Combo1.SelectedIndex = 0
            Do
                nPos = pSearch()
                If nPos = 0 Then
                    Exit Do
                End If

                ' Only one snapshot is taken, just before the first replacement of the run.
                If nNumberOfReplaces = 0 Then
                    mseSearch.TakeSnapshot(True)
                End If
                mseSearch.InternalControl.SelectedText = mfrmSearchForm.ReplaceText.Text
                ' Recording the caret after the replacement stops pSearch from resetting, and with
                ' nothing selected the next search begins right after the inserted text.
                mnCurrentPos = mseSearch.InternalControl.SelectionStart
                nNumberOfReplaces += 1
                ' After the wrap, replacements lie before the start, which moves with them.
                If mbLoopComplete Then mnStartPos += Len(mfrmSearchForm.ReplaceText.Text) - Len(msSearch)

            Loop
            ' No match is selected now, so the next Replace must search again.
            pResetSearch()
            If nNumberOfReplaces = 1 Then
                MsgBox(CStr(nNumberOfReplaces) & " replacement was made.")
            Else
                MsgBox(CStr(nNumberOfReplaces) & " replacements were made.")
            End If
            mfrmSearchForm.Focus()

        End If
    End Sub

    Private Sub mfrmSearchForm_ReplacesAll() Handles mfrmSearchForm.ReplacesAll
        Try
            If mfrmSearchForm.ScriptEditControl Is mseSearch Then
                ReplaceAll()
            End If 'mfrmSearchForm.ScriptEditControl Is mseSearch
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the search box (True) or the replace box (False) contains the editor's open
    ''' or close bracket string, using a case-sensitive InStr from position 1.
    ''' </summary>
    Private Function ContainsTokenBrackets(ByVal vbSearchText As Boolean) As Boolean

        Dim rtbText As RichTextBox = New RichTextBox
        Dim nFirstLeft As Integer
        Dim nFirstRight As Integer
        Dim nStartPos As Integer
        Dim sOpenBracket As String
        Dim sCloseBracket As String
        Dim bContainsBrackets As Boolean

        sOpenBracket = mseSearch.OpenBracket
        sCloseBracket = mseSearch.CloseBracket
        nStartPos = 1
        bContainsBrackets = False

        If vbSearchText Then
            rtbText = mfrmSearchForm.SearchText
        Else
            rtbText = mfrmSearchForm.ReplaceText
        End If
        nFirstLeft = InStr(nStartPos, rtbText.Text, sOpenBracket, CompareMethod.Binary)
        nFirstRight = InStr(nStartPos, rtbText.Text, sCloseBracket, CompareMethod.Binary)
        If (nFirstLeft <> 0 Or nFirstRight <> 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Drops the reference to the closed form and returns focus to the editor; On Error Resume Next
    ''' lets this run even after mfrmParent_Closed has cleared mseSearch.
    ''' </summary>
    Private Sub mfrmSearchForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSearchForm.Closed
        On Error Resume Next
        mfrmSearchForm = Nothing
        mseSearch.rtfScript.Focus()
    End Sub

    Private Sub SetFocus()
        On Error Resume Next
        mfrmSearchForm.Focus()
    End Sub

    ''' <summary>
    ''' When the editor gains focus it takes over the search form and starts a new region at its
    ''' caret.
    ''' </summary>
    Private Sub mseSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mseSearch.Enter

        Try
            pSetSearchControl()
            pResetSearch()
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binding the form to this editor lets the ScriptEditControl checks in this class's form-event
    ''' handlers pass for this instance.
    ''' </summary>
    Private Sub pSetSearchControl()
        Try
            mfrmSearchForm = modScriptEditor.GetSearchForm()
            mfrmSearchForm.ScriptEditControl = mseSearch
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the search form when this editor's window becomes active with the editor as its
    ''' focused control.
    ''' </summary>
    Private Sub mfrmParent_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmParent.Activated
        Try
            If mfrmParent.ActiveControl Is mseSearch Then
                pSetSearchControl()
            End If
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The form asks for a reset, so the next search starts a new region from the caret.
    ''' </summary>
    Private Sub mfrmSearchForm_ResetSearch() Handles mfrmSearchForm.ResetSearch
        On Error Resume Next
        pResetSearch()
    End Sub

    ''' <summary>
    ''' A keystroke can move the caret or change the text, so it starts a new region; the Nothing
    ''' check covers events that arrive after the editor was released.
    ''' </summary>
    Private Sub mseSearch_KeyPressed() Handles mseSearch.KeyPressed
        On Error Resume Next
        If mseSearch Is Nothing Then
        Else
            pResetSearch()
        End If
    End Sub

    ''' <summary>
    ''' A click can move the caret, so it also starts a new region.
    ''' </summary>
    Private Sub mseSearch_MouseClicked() Handles mseSearch.MouseClicked


        On Error Resume Next
        If mseSearch Is Nothing Then
        Else
            pResetSearch()
        End If
    End Sub
    ''' <summary>
    ''' Releases the editor, both parent forms and the search form when the editor's window closes.
    ''' mseSearch is cleared before the search form is closed, so that form's Closed handler finds
    ''' no editor to focus, and its On Error Resume Next absorbs the failure.
    ''' </summary>
    Private Sub mfrmParent_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmParent.Closed

        On Error Resume Next
        mseSearch = Nothing
        mfrmParent = Nothing
        mfrmMDIParent = Nothing

        If mfrmSearchForm Is Nothing Then
        Else
            mfrmSearchForm.Close()
            mfrmSearchForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Moving the editor to a new parent rebinds the search form and looks up the parent forms
    ''' again; assigning the WithEvents fields moves their handlers to the new forms.
    ''' </summary>
    Private Sub mseSearch_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mseSearch.ParentChanged

        On Error Resume Next
        mfrmSearchForm.ScriptEditControl = mseSearch
        pGetParentForm()
    End Sub

    ''' <summary>
    ''' ParentForm is Nothing until the editor is placed on a form, and in that case both fields
    ''' stay Nothing.
    ''' </summary>
    Private Sub pGetParentForm()
        mfrmParent = mseSearch.ParentForm
        If mfrmParent IsNot Nothing AndAlso mfrmParent.IsMdiChild Then
            mfrmMDIParent = mfrmParent.MdiParent
        Else
            mfrmMDIParent = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles both MDI child activation and activation of the MDI parent itself, and rebinds only
    ''' when this editor's form is the active child and the editor is its focused control.
    ''' </summary>
    Private Sub mfrmMDIParent_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mfrmMDIParent.MdiChildActivate, mfrmMDIParent.Activated

        Try
            If mfrmMDIParent.ActiveMdiChild Is mfrmParent Then
                If mfrmParent.ActiveControl Is mseSearch Then
                    pSetSearchControl()
                End If
            End If
        Catch exError As Exception
            MsgBox(exError.Message)
        End Try
    End Sub

End Class

Public Enum DropDownType As Integer
    ddtObject = 0
    ddtFunction = 1
    ddtBuiltInItem = 2
End Enum

Public Enum ItemType As Integer
    itPlainText = 0
    itToken = 1
    itComment = 2
    itBuiltIn = 3
End Enum
