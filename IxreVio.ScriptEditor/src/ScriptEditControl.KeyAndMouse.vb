' Handles keyboard and mouse input for the rich text box rtfScript, deciding which keystrokes
' reach the script text and keeping undo, redo, drop-down list and highlight state in step. For
' each keystroke, KeyDown runs first: it resets the per-keystroke flags, handles shortcuts and
' filters keys by the kind of block under the caret. When it handles a key on a path that reaches
' its end, it sets mbCancelKey, which KeyPress reads to drop the character. KeyPress completes
' tokens from the visible list, opens a new token on Ctrl+Space and sets the caret colour. KeyUp
' then narrows the list, swaps token colouring between built-in and normal, and calls
' ToggleButtons unless an earlier handler set mbDontToggle. MouseUp closes the list, reassesses
' block highlighting and stores the selection in mbSelStart and mbSelLength for the next click.
' Option Compare Text makes string comparisons here, such as sChar = ".", ignore case.
Option Compare Text

Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

#Region " Event Handlers "

    ''' <summary>
    ''' Decides the fate of each key before the text box acts on it. Setting e.Handled stops the
    ''' RichTextBox's own processing, and paths that reach the end copy that into mbCancelKey so
    ''' KeyPress drops the matching character too. Paths that leave through Exit Sub skip that copy,
    ''' so any of them that must also block the character sets mbCancelKey itself, as the token
    ''' branch for brackets does. When the control is read-only, only blocked cut and copy attempts
    ''' are handled.
    ''' </summary>
    Private Sub rtfScript_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtfScript.KeyDown

        Dim oClipboardData As IDataObject = Clipboard.GetDataObject()

        Try

            If IsReadOnly = False Then

                Dim vKeyCode As Keys

                vKeyCode = e.KeyCode

                ' These flags last for one keystroke. KeyPress reads mbCancelKey, the full stop
                ' test in KeyUp reads mbIgnoreFullStop, and KeyUp skips ToggleButtons while
                ' mbDontToggle is set.
                mbCancelKey = False
                mbIgnoreFullStop = False
                mbDontToggle = False

                ' Get the OR'ed value without the modifier keys
                Dim KeyWithoutModifiers As Keys = vKeyCode And Not Keys.Modifiers


                ' Redo is cancelled if we get now change
                If Me.mcolRedo.Count > 0 Then

                    ' The Collection is 1-based and is emptied from the last index down to 1. Any
                    ' key pressed in edit mode clears redo, including movement keys and keys that
                    ' are later blocked.
                    For i As Integer = mcolRedo.Count To 1 Step -1
                        mcolRedo.Remove(i)
                    Next

                    If Me.Redo.Enabled = True Then Me.Redo.Enabled = False

                End If

                ' Ensure there is always an entry in the index 1 item
                If Me.mcolUndo.Count = 0 Then Me.TakeSnapshot(True)

                ' Before Enter inserts a line break, an undo snapshot is taken unless the caret is
                ' inside a token.
                If KeyWithoutModifiers = Keys.Enter Then

                    ' A single-line editor swallows Enter completely and returns before any other
                    ' check.
                    If mbSingleLine Then
                        ' Force control to disregard text entry
                        mbDontToggle = True
                        e.Handled = True

                        ' Just return if single line
                        Exit Sub
                    End If

                    If BlockType(rtfScript.SelectionStart, rtfScript) <> ItemType.itToken Then
                        TakeSnapshot(True)
                    End If

                End If

                ' Open bracket, comma and Shift+9 are the bracket keys. With chkBrackets1 enabled,
                ' Brackets() inserts the brackets and the key itself is suppressed. Otherwise the
                ' key is blocked only when the caret is inside a token.
                If KeyWithoutModifiers = Keys.OemOpenBrackets Or KeyWithoutModifiers = Keys.Oemcomma Or ((ModifierKeys And Keys.Shift) = Keys.Shift AndAlso KeyWithoutModifiers = Keys.D9) Then
                    If chkBrackets1.Enabled Then
                        Brackets()
                        e.Handled = True
                    Else
                        Dim nType As ItemType
                        nType = BlockType(rtfScript.SelectionStart, rtfScript)
                        If nType = ItemType.itToken Then
                            e.Handled = True
                            ' mbCancelKey is set here because Exit Sub skips the copy of e.Handled
                            ' at the end of the method, and without it KeyPress would still insert
                            ' the character.
                            mbCancelKey = True
                            Exit Sub

                        End If
                    End If

                End If

                ' A bare Ctrl press, or Escape while no list is shown, must not trigger a button
                ' refresh on key release.
                If KeyWithoutModifiers = (Keys.ControlKey) Or (KeyWithoutModifiers = Keys.Escape And mbFormVisible = False) Then
                    mbDontToggle = True
                End If

                ' If form is not visible, record the fact that shift is still pressed
                If (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso mbFormVisible = False AndAlso Me.bMovementKey(KeyWithoutModifiers) = True Then
                    ' Shift plus a movement key while no list is shown leaves the key to the text
                    ' box so it can extend the selection. mbDontToggle stays set until KeyUp sees
                    ' the Shift key itself released, so buttons are refreshed once the selection
                    ' is finished.
                    mbDontToggle = True
                    Exit Sub
                End If

                ' Ctrl+' runs Comment only while chkComment1 is unchecked; in both cases the key
                ' is swallowed.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.OemQuotes Then
                    If chkComment1.Checked = False Then
                        Comment(Me.rtfScript)
                        mbDontToggle = True
                        e.Handled = True
                        Exit Sub
                    Else
                        mbDontToggle = True
                        e.Handled = True
                        Exit Sub

                    End If
                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.C Then
                    ' When cut/copy is not allowed, IllegalCutCopyAttempted is raised and the copy
                    ' never happens.
                    If CutCopyAllowed = True Then
                        If Copy.Enabled = True Then
                            ' A highlighted token block is copied whole. The block's first and
                            ' last items give the range, and its highlight is removed before the
                            ' copy.
                            If Not Me.mcolHighlightedBlock Is Nothing Then
                                ' The reference is kept in a local before HighlightBlock is
                                ' called, so the block bounds stay available whatever that call
                                ' does to the field.
                                Dim blockCollection As Microsoft.VisualBasic.Collection = Me.mcolHighlightedBlock
                                Me.HighlightBlock(False, Me.mcolHighlightedBlock, Me.rtfScript)
                                ' StartPos and EndPos are 1-based and inclusive, while
                                ' SelectionStart is 0-based. For example, StartPos 5 and EndPos 12
                                ' give SelectionStart 4 and SelectionLength 8, which covers
                                ' characters 5 through 12.
                                Me.rtfScript.SelectionStart = blockCollection.Item(1).StartPos - 1
                                Me.rtfScript.SelectionLength = blockCollection.Item(blockCollection.Count).EndPos - blockCollection.Item(1).StartPos + 1
                                Me.rtfScript.Copy()

                            Else
                                Me.rtfScript.Copy()

                            End If

                            ' The key is marked handled so the text box does not run its own copy
                            ' as well.
                            e.Handled = True
                            Exit Sub

                        Else
                            e.Handled = True
                            Exit Sub

                        End If
                    Else
                        RaiseEvent IllegalCutCopyAttempted()
                        e.Handled = True

                    End If

                    ' Handle CUT with keyboard short-cuts
                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.X Then
                    If CutCopyAllowed = True Then
                        If Cut.Enabled = True Then
                            ' The snapshot is taken before anything is removed, so undo restores
                            ' the text as it was before the cut. The highlighted block is selected
                            ' first, and e.Handled stays false, so the text box's own Ctrl+X cut
                            ' acts on the selection made here.
                            TakeSnapshot(True)
                            If Not Me.mcolHighlightedBlock Is Nothing Then
                                SelectHighlightedBlock(Me.rtfScript)
                                HighlightBlock(False, Me.mcolHighlightedBlock, Nothing)
                            End If
                            Me.rtfScript.Focus()
                            Exit Sub

                        Else
                            e.Handled = True
                            Exit Sub

                        End If
                    Else
                        RaiseEvent IllegalCutCopyAttempted()
                        e.Handled = True

                    End If

                    ' Handle PASTE with keyboard short-cuts
                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.V Then
                    ' Paste always goes through PasteData, and the text box's own paste is
                    ' suppressed even when Paste is disabled.
                    If Paste.Enabled = True Then
                        Me.PasteData()
                        e.Handled = True
                        Exit Sub

                    Else
                        e.Handled = True
                        Exit Sub

                    End If
                    ' Handle UNDO with keyboard short-cuts
                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.Z Then
                    If Undo.Enabled = True Then
                        UndoAction()

                    End If
                    ' Ctrl+Z is swallowed whether or not undo ran, so the text box's built-in undo
                    ' never competes with the undo collection.
                    e.Handled = True
                    Exit Sub

                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.F Then
                    DisplaySearchForm()
                    e.Handled = True
                    Exit Sub


                ElseIf KeyWithoutModifiers = Keys.Insert Then
                    ' Insert is swallowed, so the text box never switches into overtype mode.
                    e.Handled = True
                    mbDontToggle = True
                    Exit Sub

                ElseIf mbFormVisible And (KeyWithoutModifiers = Keys.Up Or KeyWithoutModifiers = Keys.Down) Then
                    ' While the list is shown, Up and Down move the list selection instead of the
                    ' caret.
                    If KeyWithoutModifiers = Keys.Up Then
                        mfrmCurrent.MoveSelectionUp()

                    End If
                    If KeyWithoutModifiers = Keys.Down Then
                        mfrmCurrent.MoveSelectionDown()

                    End If
                    e.Handled = True
                    mbDontToggle = True
                    Exit Sub

                End If

                ' A non-empty selection is checked first, because what a keystroke may do to it
                ' depends on whether it lies in a highlighted token.
                If rtfScript.SelectionLength > 0 Then
                    ' If a token is selected, check whether acceptable key has been pressed (valid chars, del etc.)
                    If Not Me.mcolHighlightedBlock Is Nothing Then
                        ' selection is in a token, only alow delete and character keystrokes
                        If KeyWithoutModifiers = Keys.Delete Or KeyWithoutModifiers = Keys.Back Then
                            Dim vAns As MsgBoxResult
                            TakeSnapshot(True)
                            ' Yes removes the whole highlighted block's text and returns. No
                            ' instead calls DeleteBlock with 0, collapses the selection with the
                            ' plain colour, and falls through to the Backspace/Delete handling
                            ' further down with nothing selected.
                            vAns = MsgBox("Delete script inside token brackets?", MsgBoxStyle.YesNo)
                            If vAns = MsgBoxResult.Yes Then
                                SelectHighlightedBlock(rtfScript)
                                Me.mcolHighlightedBlock = Nothing
                                rtfScript.SelectedText = ""
                                ToggleButtons()
                                e.Handled = True
                                Exit Sub

                            Else
                                TakeSnapshot(True)
                                DeleteBlock(Me.rtfScript, 0)
                                Me.mcolHighlightedBlock = Nothing
                                rtfScript.SelectionLength = 0
                                rtfScript.SelectionColor = PlainTextColour
                                ToggleButtons()
                                e.Handled = True

                            End If
                        ElseIf bCharValid("", KeyWithoutModifiers) Then
                            ' A valid character replaces the whole highlighted block. The block is
                            ' selected and left unhandled, so the typed character overwrites it.
                            TakeSnapshot(True)
                            SelectHighlightedBlock(rtfScript)
                            Me.mcolHighlightedBlock = Nothing
                        ElseIf bMovementKey(KeyWithoutModifiers) = False Then
                            ' Any other non-movement key is ignored while a token block is
                            ' highlighted.
                            e.Handled = True
                            mbDontToggle = True
                            Exit Sub

                        End If

                    ElseIf bMovementKey(KeyWithoutModifiers) = False Then
                        ' Selection is not in a token - check valid selection and only allow delete or character keystrokes (with Red Marks)
                        Dim bSelVal As Boolean = SelectionMovable(rtfScript)
                        ' A selection that SelectionMovable rejects cannot be typed over or
                        ' deleted; the key is swallowed and the clipboard contents are replaced.
                        If bSelVal = False Then
                            e.Handled = True
                            mbDontToggle = True

                            ' Empty clipboard
                            Clipboard.SetDataObject("")
                            rtfScript.Focus()

                        Else
                            ' Take a snapshot before the cut
                            TakeSnapshot(True)
                            ' A movable selection gets a snapshot, and the key is left to the text
                            ' box so it can replace or delete the selection.
                            Exit Sub
                        End If

                    End If 'mcolHighlightedBlock Is Nothing

                    ' Finished checking highlighted text before and after a text cut operation
                End If 'SelectionLength > 0

                ' Now consider the situation where text is not selected
                If rtfScript.SelectionLength = 0 Then

                    If mbFormVisible = False Then

                        ' With no selection and no list shown, only keys that keep a token's
                        ' structure intact are let through when the caret is inside a token.
                        Dim nType As ItemType = Me.BlockType(rtfScript.SelectionStart, rtfScript)
                        Dim bValid As Boolean = bCharValid("", KeyWithoutModifiers)

                        ' Only allow moves or backspace as the first char in a token with red marks or formatting
                        If nType = ItemType.itToken Then
                            ' if movement key not pressed or a character
                            If Not (bMovementKey(KeyWithoutModifiers) = False And KeyWithoutModifiers <> Keys.OemPeriod _
                                    And KeyWithoutModifiers <> Keys.Delete And KeyWithoutModifiers <> Keys.Back _
                                    And bValid = False _
                                    And ((ModifierKeys And Keys.Control) <> Keys.Control Or KeyWithoutModifiers <> Keys.Space)) Then
                                ' do nothing: a move, full stop, delete, backspace, name character or Ctrl+Space is kept; any other keystroke is removed below
                            ElseIf (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso vKeyCode >= Keys.A AndAlso vKeyCode <= Keys.Z Then
                                ' Shift things like __ don't come out quite right otherwise
                            Else
                                ' Any remaining keystroke inside a token is blocked here.
                                e.Handled = True
                                rtfScript.Focus()
                                mbDontToggle = True
                            End If


                        End If
                    Else
                            ' While the drop-down list is shown, Back, Escape, Space, full stop,
                            ' Decimal, Up and Down always pass. Other keys pass only if bCharValid
                            ' accepts them, or if they are Shift plus a letter.
                            Dim bValid As Boolean = (bCharValid("", KeyWithoutModifiers))

                            ' With the list open, the keys that drive the list or close it pass
                            ' straight through. Other keys pass only if bCharValid accepts them or
                            ' they are Shift plus a letter.
                            Select Case KeyWithoutModifiers
                                Case Keys.Back, Keys.Escape, Keys.Space, Keys.OemPeriod, Keys.Decimal, Keys.Up, Keys.Down
                                ' do nothing
                                Case Else
                                    If bValid = False Then
                                        ' Shift things like __ don't come out quite right otherwise
                                        If (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso vKeyCode >= Keys.A AndAlso vKeyCode <= Keys.Z Then
                                            ' do nothing
                                        Else
                                            e.Handled = True
                                            mbDontToggle = True
                                            rtfScript.Focus()
                                        End If

                                    End If
                            End Select

                    End If ' Not mbFormVisible

                End If 'SelectionLength = 0

                ' Backspace and Delete go through Delete() when no list is shown. It returns True
                ' when it has dealt with the removal itself, in which case the key is suppressed
                ' and buttons are refreshed.
                If KeyWithoutModifiers = Keys.Back Or KeyWithoutModifiers = Keys.Delete Then
                    If mbFormVisible = False Then
                        Dim bHandled As Boolean = Delete(KeyWithoutModifiers)
                        If bHandled = False Then
                            rtfScript.Focus()
                        Else
                            ToggleButtons()
                            e.Handled = True
                            rtfScript.Focus()
                        End If

                    End If
                End If

                ' sChar is the character left of the caret and sNextChar the one right of it. Mid$
                ' is 1-based while SelectionStart is 0-based, so with the caret at 3 in "abcd",
                ' sChar is "c" and sNextChar is "d". At position 0 Mid$ would throw, so sChar is
                ' set to "" instead. At the end of the text, sNextChar comes back empty.
                Dim sChar, sNextChar As String
                If rtfScript.SelectionStart = 0 Then
                    sChar = ""
                Else
                    sChar = Mid$(rtfScript.Text, rtfScript.SelectionStart, 1)
                End If
                sNextChar = Mid$(rtfScript.Text, rtfScript.SelectionStart + 1, 1)

                ' Backspace between two delimiters while the top list is open removes the empty
                ' token just opened. The list closes, and the caret steps back one so a
                ' two-character selection covers both delimiters. For example, with the caret at 5
                ' the selection becomes 4 to 6.
                If KeyWithoutModifiers = Keys.Back AndAlso mbTopListVisible AndAlso IsCharDelimiter(sChar) AndAlso IsCharDelimiter(sNextChar) Then
                    mfrmCurrent.Hide()
                    mfrmCurrent.Deselect()
                    mbFormVisible = False
                    mbTopListVisible = False
                    rtfScript.SelectionStart -= 1
                    rtfScript.SelectionLength = 2
                    rtfScript.SelectedText = ""
                    e.Handled = True
                    rtfScript.Focus()

                ElseIf KeyWithoutModifiers = Keys.Back AndAlso mbTopListVisible AndAlso IsCharDelimiter(sChar) AndAlso Not IsCharDelimiter(sNextChar) Then
                    mfrmCurrent.Hide()
                    mfrmCurrent.Deselect()
                    mbFormVisible = False
                    mbTopListVisible = False
                    e.Handled = True
                    rtfScript.Focus()
                ElseIf KeyWithoutModifiers = Keys.Back AndAlso mbFormVisible AndAlso sChar = "." Then
                    mfrmCurrent.Hide()
                    mfrmCurrent.Deselect()
                    mbFormVisible = False
                    rtfScript.Focus()
                End If

                ' The handled state is passed on to KeyPress through mbCancelKey.
                If e.Handled Then
                    mbCancelKey = True
                End If

                rtfScript.Focus()

            Else

                Dim vKeyCode As Keys

                vKeyCode = e.KeyCode
                ' Sort out what happens if CTRL+C or CTRL+X (COPY) is pressed

                ' Get the OR'ed value without the modifier keys
                Dim KeyWithoutModifiers As Keys = vKeyCode And Not Keys.Modifiers

                ' In read-only mode only blocked copy and cut are intercepted; an allowed copy
                ' falls through to the text box.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.C Then
                    If CutCopyAllowed = False Then
                        RaiseEvent IllegalCutCopyAttempted()
                        e.Handled = True
                        Exit Sub

                    End If
                ElseIf (ModifierKeys And Keys.Control) = Keys.Control AndAlso KeyWithoutModifiers = Keys.X AndAlso CutCopyAllowed = False Then
                    RaiseEvent IllegalCutCopyAttempted()
                    e.Handled = True
                    Exit Sub

                End If
                Exit Sub

            End If

        Catch ex As Exception

            ' Errors are shown through ShowError rather than escaping the event handler.
            ShowError(ex, "")

        End Try

    End Sub

    ''' <summary>
    ''' Acts on the character produced by a key after KeyDown has filtered it. It completes or
    ''' descends tokens while the list is open, creates a token on Ctrl+Space, blocks text typed
    ''' after a closing bracket, and sets the colour and font the typed character will get. It
    ''' starts by honouring mbCancelKey, which KeyDown set for keys it already handled.
    ''' </summary>
    Private Sub rtfScript_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtfScript.KeyPress

        ' abType is passed to BlockType and read afterwards to pick the comment colour for text
        ' inside a token.
        Dim abType As Boolean = False
        Dim nType As ItemType

        Try

            If IsReadOnly = False Then

                ' The flag is cleared when it is used, so it only suppresses the character of the
                ' key that set it.
                If Me.mbCancelKey Then
                    Me.mbCancelKey = False
                    e.Handled = True
                    mbDontToggle = True
                    Exit Sub

                End If

                If mbFormVisible Then
                    ' If nothing is selected then they've "invented" a token and it cannot be autocreated...
                    If mfrmCurrent.TreeView1.SelectedNode Is Nothing Then
                        If e.KeyChar = " " Or e.KeyChar = "." Then
                            e.Handled = True

                            Dim objNode As DropDownItem = CompleteToken()
                            rtfScript.SelectionStart += 1
                            mbIgnoreFullStop = True

                        End If
                    Else

                        If e.KeyChar = " " Then
                            e.Handled = True
                            'Right, they entered a space - could either be we submit the current
                            'selection or we show the next list.
                            If mfrmCurrent.TreeView1.SelectedNode.Text = "." Then
                                DisplaySubList()
                            Else

                                Dim objNode As DropDownItem = CompleteToken()
                                rtfScript.SelectionStart += 1

                            End If
                        ElseIf e.KeyChar = "." Then
                            ' A typed full stop always opens the sub-list while the list is shown,
                            ' and the character itself is suppressed.
                            e.Handled = True
                            DisplaySubList()
                            mbIgnoreFullStop = True

                        End If
                    End If
                End If

                ' Now adjust font colour etc. based on status within non-highlighted select text actions
                ' Mono gives Ctrl+Space as character 0.
                If (e.KeyChar = " " Or e.KeyChar = ChrW(0)) And (ModifierKeys And Keys.Control) = Keys.Control And mbFormVisible = False And rtfScript.SelectionLength = 0 Then

                    ' Ctrl+Space with no selection and no list shown behaves differently by block
                    ' type. In plain text it opens a token, in a token name it shows the list, and
                    ' anywhere else it is swallowed. Mono reports this key as character 0, so both
                    ' values are accepted.
                    nType = BlockType(rtfScript.SelectionStart, rtfScript)

                    ' Both delimiters are inserted in token colour, and the caret steps back one
                    ' so it sits between them. For example, a caret at 10 moves to 12 after the
                    ' insert, then back to 11.
                    If nType = ItemType.itPlainText Then
                        rtfScript.SelectionColor = TokenColour
                        rtfScript.SelectionFont = Me.moFontTokenDelimiter
                        rtfScript.SelectedText = DELIM_TOKEN_OPEN & DELIM_TOKEN_CLOSE
                        rtfScript.SelectionStart -= 1
                        rtfScript.Focus()

                        Dim frmDropDown As frmList = CType(mcolForms(1), frmList)
                        Dim colBlocks As Collection = Me.pcolDefaultTokenName(rtfScript, rtfScript.SelectionStart)
                        ' A non-empty first entry from pcolDefaultTokenName adds the full stop
                        ' item to the drop-down list; otherwise the full stop item is removed and
                        ' the first form becomes current.
                        If colBlocks(1) <> "" Then
                            AddFullStopToDropDownList("")
                        Else
                            mfrmCurrent = CType(mcolForms(1), frmList)
                            RemoveFullStopFromDropDownList()
                        End If
                        ' The list is positioned at the caret and shown only when it has entries.
                        If frmDropDown.TreeView1.Nodes.Count > 0 Then
                            frmDropDown.Location = Me.poGetPosition(frmDropDown)
                            frmDropDown.Deselect()
                            pShowDropDownList()
                            mfrmCurrent = frmDropDown
                        End If

                        e.Handled = True
                        ToggleButtons()
                        rtfScript.Focus()

                    ElseIf nType = ItemType.itToken Then

                        ' need to work out whether in a token name or in brackets of a token
                        Dim colBlock As Collection = GetBlock(rtfScript.SelectionStart, rtfScript, True)
                        ' StartPos is 1-based and fits Mid$ directly. A delimiter as the block's
                        ' first character means the caret is in a token name rather than inside a
                        ' token's brackets.
                        Dim sChar As String = Mid$(rtfScript.Text, colBlock.Item(1).StartPos, 1)

                        If IsCharDelimiter(sChar) Then
                            ShowDropDownListForCurrentCursorPos()
                            e.Handled = True
                            rtfScript.Focus()
                        Else
                            e.Handled = True
                        End If

                    Else

                        e.Handled = True

                    End If

                End If

                ' Nothing can be typed directly to the right of a closing bracket; the character
                ' left of the caret is checked with the same 1-based offset used in KeyDown.
                If rtfScript.SelectionLength = 0 And rtfScript.SelectionStart > 0 Then

                    ' Ensuring cannot insert character to right of a closed bracket.
                    Dim sChar As String
                    sChar = Mid$(rtfScript.Text, rtfScript.SelectionStart, 1)
                    If sChar = Me.BRACKET_CLOSE Then
                        e.Handled = True
                        rtfScript.Focus()
                    End If
                End If

                ' Only printable characters (code above 31) get colour and font set; Backspace (8)
                ' and Enter (13) are skipped.
                If Asc(e.KeyChar) > 31 Then
                    If rtfScript.SelectionLength = 0 Then

                        ' The caret colour follows the block the character lands in. Inside a
                        ' token, abType selects the comment colour, and an existing built-in
                        ' colour is kept instead of being reset to the token colour.
                        nType = Me.BlockType(rtfScript.SelectionStart, rtfScript, abType)
                        Select Case nType
                            Case ItemType.itComment
                                pSetCaretColour(CommentColour)
                            Case ItemType.itPlainText
                                pSetCaretColour(PlainTextColour)
                            Case ItemType.itToken
                                If abType Then
                                    pSetCaretColour(CommentColour)
                                Else
                                    If rtfScript.SelectionColor.Equals(BuiltInColour) Then
                                        pSetCaretColour(BuiltInColour)
                                    Else
                                        pSetCaretColour(TokenColour)
                                    End If
                                End If
                        End Select

                        ' The font is reset to regular so the typed character does not take on the
                        ' delimiter font or any other style from the text next to it.
                        rtfScript.SelectionFont = New System.Drawing.Font(rtfScript.Font, FontStyle.Regular)

                    ElseIf SelectionMovable(rtfScript) Then

                        ' Before a typed character replaces a movable selection, its colour is
                        ' chosen from the block one place after the selection start.
                        nType = Me.BlockType(rtfScript.SelectionStart + 1, rtfScript, abType)
                        If abType Then
                            Me.rtfScript.SelectionColor = CommentColour
                            Me.rtfScript.SelectionFont = New System.Drawing.Font(rtfScript.Font, FontStyle.Regular)
                        ElseIf ContainsDelimsOrTokenBrackets(rtfScript.SelectedText) Then
                            Me.rtfScript.SelectionColor = PlainTextColour
                            Me.rtfScript.SelectionFont = New System.Drawing.Font(rtfScript.Font, FontStyle.Regular)
                        End If
                    End If

                End If

            End If
        Catch ex As Exception

            ShowError(ex, "")

        End Try

    End Sub

    ''' <summary>
    ''' Closes the current list if it is shown; mbTopListVisible is left as it is.
    ''' </summary>
    Private Sub pHideVisibleForm()

        If mbFormVisible Then
            mfrmCurrent.Hide()
            mfrmCurrent.Deselect()
            mbFormVisible = False
        End If

    End Sub

    ''' <summary>
    ''' Takes the list item picked with the mouse, as Space takes the selected one.
    ''' </summary>
    Friend Sub PickListItem()
        ' Follows the same rule as Space in KeyPress: a "." entry opens the sub-list, and any
        ' other entry completes the token with the caret moved past the closing delimiter.
        If mfrmCurrent.TreeView1.SelectedNode.Text = "." Then
            DisplaySubList()
        Else
            CompleteToken()
            rtfScript.SelectionStart += 1
        End If
    End Sub

    ''' <summary>
    ''' Sets the colour of the text typed at the caret. Only a change is set: Mono's RichTextBox, given
    ''' the same colour again at the caret, leaves text that breaks its painting once deleted.
    ''' </summary>
    Private Sub pSetCaretColour(ByVal voColour As Color)
        ' ToArgb compares only the colour value, while Color.Equals also compares how the colour
        ' was named, so a named and an ARGB colour with equal values would count as different.
        If rtfScript.SelectionColor.ToArgb <> voColour.ToArgb Then rtfScript.SelectionColor = voColour
    End Sub

    ''' <summary>
    ''' Runs once the key's effect is in the text. While the list is shown, it narrows the list to
    ''' the token under the caret or closes it on Escape. With the list hidden, it recolours a token
    ''' between built-in and normal, and opens the list after a full stop in a token name. It ends
    ''' by clearing any highlight after movement keys and calling ToggleButtons unless mbDontToggle
    ''' was set earlier in the keystroke.
    ''' </summary>
    Private Sub rtfScript_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtfScript.KeyUp

        Dim stoken As String
        Dim nType As ItemType

        Try

            If IsReadOnly = False Then

                ' KeyPressed is raised on every key release while the control is editable, whether
                ' or not the key was blocked.
                RaiseEvent KeyPressed()

                Dim vKeyCode As Keys
                vKeyCode = e.KeyCode

                ' Get the OR'ed value without the modifier keys
                Dim KeyWithoutModifiers As Keys = vKeyCode And Not Keys.Modifiers

                ' Releasing Shift ends the selection-extending state that KeyDown set for Shift
                ' plus a movement key.
                If KeyWithoutModifiers = Keys.ShiftKey Then
                    mbDontToggle = False
                End If

                If Me.bMovementKey(KeyWithoutModifiers) = False And Not Me.mbFormVisible Then
                    Dim abType As Boolean = False
                    If Me.BlockType(rtfScript.SelectionStart, rtfScript, abType) = ItemType.itToken Then

                        Dim vColInfo As Collection
                        vColInfo = GetBlock(rtfScript.SelectionStart, rtfScript, False)
                        If Me.IsCharDelimiter(Mid$(rtfScript.Text, vColInfo.Item(1).startpos, 1)) Then

                            Dim iFullstop As Integer
                            ' The token name ends at the first full stop inside the block, or at
                            ' the block end if there is none. InStr returns 0 when nothing is
                            ' found, and a full stop past EndPos belongs to later text. For
                            ' example, with a block from 10 to 20, a full stop at 15 reads the
                            ' token at 14, while one at 30, or none, reads it at 19.
                            iFullstop = InStr(vColInfo.Item(1).startpos, rtfScript.Text, ".", CompareMethod.Text)
                            If iFullstop > vColInfo.Item(1).endpos Or iFullstop = 0 Then
                                stoken = Me.sGetToken(rtfScript, False, vColInfo.Item(1).endpos - 1)
                            Else
                                stoken = Me.sGetToken(rtfScript, False, iFullstop - 1)
                            End If

                            ' Text whose colour no longer matches IsBuiltIn for its name is
                            ' converted in the matching direction.
                            If (Me.IsBuiltIn(stoken) And rtfScript.SelectionColor.Equals(Me.TokenColour)) Then
                                Me.ConvertTokenToBuiltIn(rtfScript, True, vColInfo)
                            ElseIf (Not Me.IsBuiltIn(stoken) And rtfScript.SelectionColor.Equals(Me.BuiltInColour)) Then
                                Me.ConvertTokenToBuiltIn(rtfScript, False, vColInfo)
                            End If
                        End If
                    End If
                End If

                If Me.mbFormVisible Then
                    If KeyWithoutModifiers = Keys.Escape Then

                        Dim sChar, sCurrentToken As String
                        sCurrentToken = sGetToken(rtfScript, False, rtfScript.SelectionStart)
                        sChar = Mid$(rtfScript.Text, rtfScript.SelectionStart + 1, 1)
                        ' Escape over an empty token name with a delimiter after the caret removes
                        ' what was just opened. With the top list, both delimiters go (caret back
                        ' one, two characters).
                        If sCurrentToken = "" And IsCharDelimiter(sChar) And Me.mbTopListVisible Then
                            rtfScript.SelectionStart -= 1
                            rtfScript.SelectionLength = 2
                            rtfScript.SelectionColor = PlainTextColour

                            rtfScript.SelectedText = ""

                        ElseIf sCurrentToken = "" And IsCharDelimiter(sChar) And Me.mbTopListVisible = False Then
                            ' With a sub-list, only the character left of the caret is removed.
                            ' The caret is then moved one place right, past the delimiter that
                            ' followed it.
                            rtfScript.SelectionStart -= 1
                            rtfScript.SelectionLength = 1
                            rtfScript.SelectedText = ""
                            rtfScript.SelectionStart += 1
                        End If

                        ' Escape always closes the list and resets both list flags, whatever was
                        ' removed.
                        e.Handled = True
                        mfrmCurrent.Hide()
                        mfrmCurrent.Deselect()
                        Me.mbFormVisible = False
                        mbTopListVisible = False
                        ToggleButtons()
                        rtfScript.Focus()

                    ElseIf Me.bCharValid("", KeyWithoutModifiers) Or KeyWithoutModifiers = Keys.Back Then
                        ' A valid character or Backspace narrows the list to entries that start
                        ' with the current token text; an empty token clears the list selection
                        ' instead.
                        stoken = Me.sGetToken(rtfScript, False, rtfScript.SelectionStart)
                        If stoken <> "" Then
                            mfrmCurrent.MatchStart(stoken)
                            rtfScript.Focus()
                        Else
                            mfrmCurrent.Deselect()
                            rtfScript.Focus()
                        End If

                    End If
                End If ' form visible

                ' A full stop in a token name with no list shown opens the list for the name
                ' before it, unless KeyPress already used this full stop to complete or descend a
                ' token.
                If Not Me.mbFormVisible And KeyWithoutModifiers = Keys.OemPeriod And Not Me.mbIgnoreFullStop Then
                    Dim abType As Boolean = False
                    nType = BlockType(rtfScript.SelectionStart, rtfScript, abType)
                    If nType = ItemType.itToken Then

                        Dim vColInfo As Collection
                        vColInfo = Me.GetBlock(rtfScript.SelectionStart, rtfScript, True)
                        Dim sChar As String
                        sChar = Mid$(rtfScript.Text, vColInfo.Item(1).StartPos, 1)

                        If Me.IsCharDelimiter(sChar) Then
                            ShowDropDownListForCurrentCursorPos()
                            rtfScript.Focus()
                        Else
                            e.Handled = True
                            rtfScript.Focus()
                        End If
                    End If

                End If

                ' Any movement key removes the current block highlight.
                If Me.bMovementKey(KeyWithoutModifiers) = True Then
                    If Me.mcolHighlightedBlock Is Nothing = False Then
                        Me.HighlightBlock(False, Me.mcolHighlightedBlock, Nothing)
                    End If
                End If

                If mbDontToggle = False Then
                    ToggleButtons()
                End If

                rtfScript.Focus()

            End If
        Catch ex As Exception

            ShowError(ex, "")

        End Try

    End Sub

    ''' <summary>
    ''' Corrects the caret after a click, then updates editing state in edit mode. It takes an undo
    ''' snapshot and decides whether the click counts for block highlighting by comparing it with
    ''' the selection stored on the previous release. A left click closes an open list and clears
    ''' any current highlight.
    ''' </summary>
    Private Sub rtfScript_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtfScript.MouseUp

        '---------------------------------------------------------------------
        ' Description : When clicked, update current status based on new selected text window
        '---------------------------------------------------------------------

        Dim colBlocks As Collection
        Dim nTextStatus As ItemType
        Dim sChar As String

        Try

            ' Under Mono, a click past the end of a line that ends in a token can leave the caret after
            ' the line break, below the click, in a formatting run that typing then fails on. The caret
            ' is set again through SelectionStart, back at the end of the clicked line.
            If rtfScript.SelectionLength = 0 Then
                ' The caret's pixel row is compared with the click's row. If the caret ended up on
                ' a lower line, it steps back one character to the end of the clicked line.
                If rtfScript.SelectionStart > 0 AndAlso e.Y < rtfScript.GetPositionFromCharIndex(rtfScript.SelectionStart).Y Then
                    rtfScript.SelectionStart -= 1
                Else
                    rtfScript.SelectionStart = rtfScript.SelectionStart
                End If
            End If

            If IsReadOnly = False Then
                RaiseEvent MouseClicked()

                ' Every click in edit mode adds an undo snapshot, even when nothing changes.
                TakeSnapshot(True)

                ' mbSelStart and mbSelLength hold the selection from the previous release. A click
                ' strictly inside it clears mbHighlightBlock. For example, after a selection at 10
                ' of length 5, clicks at 11 to 14 clear it, while 10 or 15 set it.
                If rtfScript.SelectionStart > mbSelStart And rtfScript.SelectionStart < mbSelStart + mbSelLength Then
                    mbHighlightBlock = False
                Else
                    mbHighlightBlock = True
                End If

                If e.Button = MouseButtons.Left Then
                    ' when not a form displayed, and no token selected, toggle buttons
                    If mbFormVisible Then
                        ' A left click while the list is open only closes it. The stored selection
                        ' is reset to 0 and the method returns before the new position is saved.
                        mfrmCurrent.Hide()
                        mfrmCurrent.Deselect()
                        mbFormVisible = False
                        mbTopListVisible = False
                        ToggleButtons()
                        rtfScript.Focus()
                        mbSelStart = 0
                        mbSelLength = 0
                        Exit Sub
                    End If

                    If Not Me.mcolHighlightedBlock Is Nothing Then

                        Me.HighlightBlock(False, Me.mcolHighlightedBlock, Nothing)

                    End If

                    If mbHighlightBlock Then
                        If rtfScript.SelectionLength = 0 Then

                            nTextStatus = BlockType(rtfScript.SelectionStart, rtfScript)

                            ' A caret in a token or comment block whose first character is not a
                            ' delimiter does not count for highlighting.
                            If nTextStatus = ItemType.itToken Or nTextStatus = ItemType.itComment Then
                                colBlocks = Me.GetBlock(rtfScript.SelectionStart, rtfScript, False)
                                sChar = Mid$(Me.rtfScript.Text, colBlocks.Item(1).StartPos, 1)
                                If Me.IsCharDelimiter(sChar) = False Then

                                    mbHighlightBlock = False

                                End If
                            End If
                        End If
                    End If

                    ToggleButtons()
                    rtfScript.Focus()

                End If

                ' The stored selection is kept for every mouse button, so the next click's
                ' comparison uses the latest selection.
                mbSelStart = rtfScript.SelectionStart
                mbSelLength = rtfScript.SelectionLength

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' One handler serves all three toolbar check boxes; ToolbarButtonClick receives the sender to
    ''' tell them apart, and any error goes to ShowError.
    ''' </summary>
    Private Sub chkToken1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToken1.Click, chkComment1.Click, chkBrackets1.Click

        Try
            ToolbarButtonClick(sender)
        Catch ex As Exception
            ShowError(ex, "")
        End Try


    End Sub


End Class
