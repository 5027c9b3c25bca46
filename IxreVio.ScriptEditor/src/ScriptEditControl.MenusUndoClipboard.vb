' Wires the editor's context menu, toolbar undo and redo, cut, copy and paste, and token drop-down
' navigation to the RichTextBox rtfScript. Undo and redo share two bounded collections of RTFUndo
' snapshots. Each action first snapshots the current state onto the opposite stack, then restores
' the top entry of its own stack and calls ToggleButtons to resync the controls. Paste recolours
' incoming clipboard content to suit the block at the caret, and all RTF is sent through sMonoRtf
' before it is assigned. The token helpers walk the script text backwards over brackets and
' dot-separated names to rebuild the path through nested drop-down lists. Option Compare Text
' makes the = and InStr comparisons in this file case-insensitive.
Option Compare Text

Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every UI handler here wraps its action in Try and passes any exception to ShowError, so a
    ''' failure is reported instead of escaping the event.
    ''' </summary>
    Private Sub mnuRightClickToken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickToken.Click
        Try
            Call Token()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuRightClickComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickComment.Click
        Try
            Call Comment(rtfScript)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub mnuRightClickBrackets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClickBrackets.Click
        Try
            Call Brackets()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ToggleButtons runs first so the toolbar states are current, and the menu items then copy
    ''' those states.
    ''' </summary>
    Private Sub mnuRightClick_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRightClick.Popup
        Try
            Call ToggleButtons()
            ' Token insertion is offered only while the toolbar button is enabled and not already
            ' pressed.
            mnuRightClickToken.Enabled = chkToken1.Enabled And Not chkToken1.Checked
            mnuRightClickBrackets.Enabled = chkBrackets1.Enabled
            mnuRightClickComment.Enabled = chkComment1.Enabled
            mnuRightClickComment.Checked = chkComment1.Checked
            mnuRightClickCut.Enabled = Cut.Enabled
            mnuRightClickCopy.Enabled = Copy.Enabled
            mnuRightClickPaste.Enabled = Paste.Enabled
            mnuRightClickHighlight.Enabled = Me.Highlight.Enabled
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fires for every change, including the Rtf assignments made by undo, redo and paste.
    ''' </summary>
    Private Sub rtfScript_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtfScript.TextChanged

        RaiseEvent ContentsChanged(Me, e)

    End Sub

    Private Sub Undo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Undo.Click
        Try
            Call UndoAction()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub Redo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Redo.Click
        Try
            ' Pushing the current state onto the undo stack first lets this redo be undone, and
            ' TakeSnapshot(True) also enables Undo.
            Call TakeSnapshot(True)
            ' The top of the stack is the last item, because the Collection is 1-based and Count
            ' is the newest entry's index.
            rtfScript.Rtf = mcolRedo(mcolRedo.Count).rtf
            rtfScript.SelectionStart = mcolRedo(mcolRedo.Count).SelectionStart
            rtfScript.SelectionLength = mcolRedo(mcolRedo.Count).SelectionLength
            mcolHighlightedBlock = mcolRedo(mcolRedo.Count).highlightedblock
            ' Runs after mcolHighlightedBlock is restored, so the button states reflect the
            ' restored block.
            Call ToggleButtons()
            ' Pops the entry just applied, and Redo is disabled once the stack is empty.
            mcolRedo.Remove(mcolRedo.Count)
            If mcolRedo.Count = 0 Then
                Redo.Enabled = False
            End If
            rtfScript.Focus()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Captures rtfScript and the highlighted block into the shared RTFSnapshot field and appends
    ''' it to the undo stack (True) or the redo stack (False). Each stack holds at most 15 entries:
    ''' at a Count of 15 the oldest, index 1, is dropped before the add, and at a Count of 14 the
    ''' add brings it to 15.
    ''' </summary>
    Friend Sub TakeSnapshot(ByVal bUndo As Boolean)
        If bUndo Then
            RTFSnapshot = New RTFUndo(rtfScript, mcolHighlightedBlock)
            If mcolUndo.Count > 14 Then
                mcolUndo.Remove(1)
            End If
            mcolUndo.Add(RTFSnapshot)
            Undo.Enabled = True
        Else
            RTFSnapshot = New RTFUndo(rtfScript, mcolHighlightedBlock)
            If mcolRedo.Count > 14 Then
                mcolRedo.Remove(1)
            End If
            mcolRedo.Add(RTFSnapshot)
            Redo.Enabled = True
        End If
    End Sub

    Private Function IsBuiltIn(ByVal vsToken As String) As Boolean

        IsBuiltIn = mcolBuiltInList.Exists(vsToken)

    End Function

    ''' <summary>
    ''' Recolours the items of a block as built-in (True) or ordinary token (False). The work is
    ''' done on a detached RichTextBox loaded with voRTF's content, and the result goes back to
    ''' voRTF in a single Rtf assignment. Without voBlock, the block is found by GetBlock at the
    ''' caret on that copy.
    ''' </summary>
    Private Sub ConvertTokenToBuiltIn(ByVal voRTF As RichTextBox, ByVal voChangeToBuiltIn As Boolean, Optional ByVal voBlock As Collection = Nothing)

        Dim vlPosition As Integer
        Dim vlLength As Integer
        Dim vlCntr As Integer
        Dim vcolItems As Collection

        vlPosition = voRTF.SelectionStart
        vlLength = voRTF.SelectionLength
        Dim vfrmDummyForm As New RichTextBox
        vfrmDummyForm.Rtf = sMonoRtf(voRTF.Rtf, voRTF.Text)
        vfrmDummyForm.SelectionStart = vlPosition
        vfrmDummyForm.SelectionLength = vlLength
        If voBlock IsNot Nothing Then
            vcolItems = voBlock
        Else
            vcolItems = GetBlock(vlPosition, vfrmDummyForm, False)
        End If

        For vlCntr = 1 To vcolItems.Count
            ' Block positions are 1-based and inclusive. For example, startpos 5 and endpos 9 give
            ' SelectionStart 4 and SelectionLength 5.
            vfrmDummyForm.SelectionStart = vcolItems.Item(vlCntr).startpos - 1
            vfrmDummyForm.SelectionLength = vcolItems.Item(vlCntr).endpos - vcolItems.Item(vlCntr).startpos + 1
            If voChangeToBuiltIn Then
                vfrmDummyForm.SelectionColor = BuiltInColour
            Else
                vfrmDummyForm.SelectionColor = TokenColour
            End If
        Next vlCntr
        voRTF.Rtf = sMonoRtf(vfrmDummyForm.Rtf, vfrmDummyForm.Text)
        ' Puts back the caret and selection saved before the Rtf was replaced.
        voRTF.SelectionStart = vlPosition
        voRTF.SelectionLength = vlLength

    End Sub

    ''' <summary>
    ''' Selects from the first item's StartPos to the last item's EndPos, using the same 1-based to
    ''' 0-based conversion as ConvertTokenToBuiltIn. It needs mcolHighlightedBlock set and
    ''' non-empty.
    ''' </summary>
    Private Sub SelectHighlightedBlock(ByVal voRTF As RichTextBox)

        voRTF.SelectionStart = mcolHighlightedBlock.Item(1).StartPos - 1
        voRTF.SelectionLength = mcolHighlightedBlock.Item(mcolHighlightedBlock.Count).EndPos - mcolHighlightedBlock.Item(1).StartPos + 1

    End Sub

    Private Sub UndoAction()

        ' Mirrors Redo_Click: the current state goes onto the redo stack before the newest undo
        ' entry is restored and popped.
        Call TakeSnapshot(False)
        rtfScript.Rtf = mcolUndo(mcolUndo.Count).rtf
        rtfScript.SelectionStart = mcolUndo(mcolUndo.Count).SelectionStart
        rtfScript.SelectionLength = mcolUndo(mcolUndo.Count).SelectionLength
        mcolHighlightedBlock = mcolUndo(mcolUndo.Count).highlightedblock
        Call ToggleButtons()
        mcolUndo.Remove(mcolUndo.Count)
        If mcolUndo.Count = 0 Then
            Me.Undo.Enabled = False
        End If
        rtfScript.Focus()

    End Sub

    Private Sub Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copy.Click
        Try
            Dim vcolH As Collection
            vcolH = mcolHighlightedBlock 'need to reselect block in case mcolHighlightedBlock is destroyed in HighlightBlock before we copy
            If mcolHighlightedBlock IsNot Nothing Then
                Call HighlightBlock(False, mcolHighlightedBlock, rtfScript)
                ' The span is taken from vcolH, so the whole highlighted block is copied rather
                ' than only the current selection.
                rtfScript.SelectionStart = vcolH.Item(1).StartPos - 1
                rtfScript.SelectionLength = vcolH.Item(vcolH.Count).EndPos - vcolH.Item(1).StartPos + 1
                rtfScript.Copy()
            Else
                rtfScript.Copy()
            End If
            Call ToggleButtons()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub Cut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cut.Click
        Try

            ' The snapshot is taken before the text changes so that the cut can be undone.
            Call TakeSnapshot(True)
            If mcolHighlightedBlock IsNot Nothing Then
                ' A highlighted block widens the selection to the full block, so the entire block
                ' is cut.
                Call SelectHighlightedBlock(rtfScript)
                Call HighlightBlock(False, mcolHighlightedBlock, Nothing)
            End If
            rtfScript.Cut()
            rtfScript.Focus()
            Call ToggleButtons()

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts clipboard content at the caret or over the selection, choosing its colour from the
    ''' kind of block it lands in. Plain-text clips go in only at plain-text positions. RTF clips
    ''' that contain delimiters or token brackets pass further checks, and other RTF clips take a
    ''' colour from the caret block or the replaced selection.
    ''' </summary>
    Private Sub PasteData()

        Dim vbDelimBlock As Boolean
        Dim vbCommentBlock As Boolean
        Dim veClipType As ItemType
        Dim vbClipRTBInitialised As Boolean

        Dim veClipboardData As System.Windows.Forms.IDataObject
        veClipboardData = If(Clipboard.GetDataObject(), New DataObject) ' Mono: Nothing when never set

        Dim vClipRTB As New RichTextBox
        ' Plain text is assumed until BlockType is asked. The flag vbClipRTBInitialised records
        ' whether veClipType has been computed; it does not track vClipRTB.
        veClipType = ItemType.itPlainText
        vbClipRTBInitialised = False

        If rtfScript.SelectionLength = 0 Then
            ' With no selection, the block at the caret decides the colour. vbDelimBlock is passed
            ' in and read later when choosing the comment colour.
            veClipType = BlockType(rtfScript.SelectionStart, rtfScript, vbDelimBlock)
            vbClipRTBInitialised = True
        End If

        ' When there is no RTF on the clipboard, the block type is found even when text is
        ' selected.
        If Not veClipboardData.GetDataPresent(DataFormats.Rtf) Then
            If vbClipRTBInitialised = False Then
                veClipType = BlockType(rtfScript.SelectionStart, rtfScript, vbDelimBlock)
                vbClipRTBInitialised = True
            End If
            Dim vs As String
            ' A missing text format yields Nothing, which VB's <> treats as equal to an empty
            ' string, so nothing is pasted in that case.
            vs = veClipboardData.GetData(DataFormats.Text)
            ' Plain text is pasted only when the caret block is plain text; inside a comment or
            ' token this branch inserts nothing.
            If veClipType = ItemType.itPlainText Then
                If vs <> "" Then
                    Call TakeSnapshot(True)
                    ' The text is built in a scratch box with the editor's font and
                    ' PlainTextColour, so it arrives as RTF matching the script.
                    vClipRTB.Font = rtfScript.Font
                    vClipRTB.Text = vs
                    vClipRTB.SelectionStart = 0
                    vClipRTB.SelectionLength = Len(vClipRTB.Text)
                    vClipRTB.SelectionColor = PlainTextColour
                    rtfScript.SelectedRtf = sMonoRtf(vClipRTB.Rtf, vClipRTB.Text)
                End If
            End If

        Else
            ' The clipboard RTF and its Unicode text go through sMonoRtf, and the whole clip is
            ' selected so that SelectionColor and SelectedRtf act on all of it.
            vClipRTB.Rtf = sMonoRtf(veClipboardData.GetData(DataFormats.Rtf), veClipboardData.GetData(DataFormats.UnicodeText))
            vClipRTB.SelectionStart = 0
            vClipRTB.SelectionLength = Len(vClipRTB.Text)
            Call TakeSnapshot(True)
            ' The highlighted block becomes the selection, so the paste replaces it.
            If mcolHighlightedBlock IsNot Nothing Then
                Call SelectHighlightedBlock(rtfScript)
                Call HighlightBlock(False, mcolHighlightedBlock, Nothing)
            End If

            ' A clip carrying delimiters or token brackets is inserted only when SelectionMovable
            ' accepts it, nothing is selected, and the caret is not inside a token.
            If ContainsDelimsOrTokenBrackets(vClipRTB.Text) Then
                If SelectionMovable(vClipRTB) Then
                    If (rtfScript.SelectionLength = 0) And (BlockType(rtfScript.SelectionStart, rtfScript, vbCommentBlock) <> ItemType.itToken) Then
                        If veClipType = ItemType.itComment Or vbDelimBlock Then
                            If Not vClipRTB.SelectionColor.Equals(CommentColour) Then
                                vClipRTB.SelectionColor = CommentColour
                                rtfScript.SelectedRtf = sMonoRtf(vClipRTB.SelectedRtf, vClipRTB.SelectedText)
                            End If
                        ElseIf ContainsCommentDelims(vClipRTB.Text) Then
                            ' The clip as read above: Mono's own paste would read its unmended RTF.
                            rtfScript.SelectedRtf = sMonoRtf(vClipRTB.SelectedRtf, vClipRTB.SelectedText)
                        Else
                            ' In this case the clip has no comment delimiters of its own, so
                            ' pCommentSection is applied to it first. SelectAll then makes
                            ' SelectedRtf return the whole result.
                            Call pCommentSection(vClipRTB, False, True)
                            vClipRTB.SelectAll()
                            rtfScript.SelectedRtf = sMonoRtf(vClipRTB.SelectedRtf, vClipRTB.SelectedText)
                        End If
                    End If
                End If
            Else
                ' Here the veClipType from the earlier BlockType call picks the colour. For
                ' example, a caret inside a token makes the clip TokenColour.
                If rtfScript.SelectionLength = 0 Then
                    If veClipType = ItemType.itComment Or vbDelimBlock Then
                        vClipRTB.SelectionColor = CommentColour
                    ElseIf veClipType = ItemType.itToken Then
                        vClipRTB.SelectionColor = TokenColour
                    Else
                        vClipRTB.SelectionColor = PlainTextColour
                    End If
                Else
                    ' When replacing a selection, a selection holding delimiters or brackets makes
                    ' the clip plain text. Otherwise the clip takes the selection's colour, so a
                    ' word replaced inside a comment stays comment-coloured.
                    If ContainsDelimsOrTokenBrackets(rtfScript.SelectedText) Then
                        vClipRTB.SelectionColor = PlainTextColour
                    Else
                        Dim c As System.Drawing.Color
                        c = rtfScript.SelectionColor
                        vClipRTB.SelectionColor = c
                    End If
                End If
                rtfScript.SelectedRtf = sMonoRtf(vClipRTB.SelectedRtf, vClipRTB.SelectedText)
            End If
        End If

        rtfScript.Focus()

        Call ToggleButtons()

    End Sub

    Private Sub Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Paste.Click
        Try
            Call PasteData()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the innermost open bracket before vlPosition that has no matching close. It then takes
    ''' the token delimited just before that bracket and walks its dot-separated names through the
    ''' drop-down lists with MatchExact. Each name whose entry has sub-items is collected, and the
    ''' walk stops at the first name that is not found or has none. When nothing is found the result
    ''' is colDefaults, a single empty string, which callers test through Item(1).
    ''' </summary>
    Private Function pcolDefaultTokenName(ByVal voRTF As RichTextBox, _
                                          ByVal vlPosition As Integer) As Collection

        Dim vbLastWasBuiltIn As Boolean
        Dim colTokens As New Collection
        Dim colDefaults As New Collection
        Dim vlLastCloseBracket As Integer
        Dim vlNextOpenBracket, vlNextCloseBracket As Integer
        Dim vlNameIndex, vlNameIndex2 As Integer
        Dim vcolBlock As Collection
        Dim vbCheckForBuiltIn As Boolean
        Dim vlBracketLevel, vlDelimCommentlevel As Integer
        Dim voFormReturned As DropDownItem

        pcolDefaultTokenName = New Collection 'get default list by searching backwards through the script
        colDefaults.Add("") 'return if cancelled - do not change

        vbLastWasBuiltIn = False
        ' vlPosition is a 0-based caret value used as a 1-based InStrRev start, so the search
        ' includes the character just before the caret.
        vlNextCloseBracket = vlPosition ' will include char preceding vlPosition
        If vlNextCloseBracket = 0 Then
            'Failure condition - no more brackets - return default name
            Return colDefaults
        End If

        If InStrRev(voRTF.Text, BRACKET_OPEN, vlNextCloseBracket) = 0 Then
            'Failure condition - no more brackets - return default name
            Return colDefaults
        End If

        vlBracketLevel = 0
        vlDelimCommentlevel = 0
        Do
            vlNextOpenBracket = vlNextCloseBracket
            vlLastCloseBracket = vlNextCloseBracket
            If vlNextOpenBracket > 0 Then
                vlNextOpenBracket = InStrRev(voRTF.Text, BRACKET_OPEN, vlNextOpenBracket)
            End If
            If vlLastCloseBracket > 0 Then
                vlLastCloseBracket = InStrRev(voRTF.Text, BRACKET_CLOSE, vlLastCloseBracket)
            End If

            If vlNextOpenBracket = 0 And vlLastCloseBracket = 0 Then
                'No more tokens...return default
                Return colDefaults
            End If
            ' A bracket !
            If (vlNextOpenBracket > vlLastCloseBracket) Then
                ' A close bracket directly followed by an open bracket is stepped over as a pair
                ' without changing the level.
                If vlLastCloseBracket = vlNextOpenBracket - 1 Then
                    'found pair...
                    vlNextCloseBracket = vlLastCloseBracket - 1
                Else
                    vlBracketLevel = vlBracketLevel - 1
                    If vlBracketLevel < 0 Then
                        vlNextCloseBracket = vlNextOpenBracket
                        vlNameIndex = InStrRev(voRTF.Text, DELIM_TOKEN_OPEN, vlNextCloseBracket)
                        vcolBlock = GetBlock(vlNameIndex, voRTF, True)
                        'get first level name of this token
                        vlNameIndex2 = InStr(vlNameIndex, voRTF.Text, ".")
                        Dim vsFnName As String
                        Dim vbHasSub As Boolean
                        Dim vfrmCurrList As frmList
                        vfrmCurrList = mcolForms(1)
                        vbHasSub = True
                        Do
                            If vlNameIndex2 <> 0 And vlNameIndex2 < vcolBlock.Item(1).endpos Then
                                vsFnName = Mid$(voRTF.Text, vlNameIndex + 1, vlNameIndex2 - vlNameIndex - 1)
                                vbCheckForBuiltIn = True
                                ' An empty first name means the token starts with a dot. The
                                ' enclosing token's path is then resolved by recursion from before
                                ' the delimiter, and the list built from that path is searched
                                ' instead of the top-level list.
                                If vsFnName = "" Then
                                    If vbHasSub Then
                                        colTokens = pcolDefaultTokenName(voRTF, vlNameIndex - 1)
                                        If colTokens.Item(1) = "" Then
                                            colTokens = New Collection
                                        Else
                                            vfrmCurrList = poGetFormForTokenList(colTokens)
                                        End If
                                    End If
                                End If
                            Else
                                vbCheckForBuiltIn = False
                                vsFnName = Mid$(voRTF.Text, vlNameIndex + 1, vcolBlock.Item(1).endpos - vlNameIndex - 1)
                            End If
                            If vsFnName <> "" Then
                                'exact search - even if it's part of a built-in -i've already searched so not fussed....
                                With vfrmCurrList
                                    .MatchExact(vsFnName)

                                    voFormReturned = .oCurrentItem
                                End With
                                If voFormReturned Is Nothing Then
                                    Exit Do 'cant find it so get me outta here - in effect this breaks into the single level section - everything should be setup OK
                                End If
                                If voFormReturned.SubItems Is Nothing Then
                                    Exit Do
                                End If
                                If voFormReturned.SubItems.Count = 0 Then
                                    Exit Do
                                End If
                                colTokens.Add(vsFnName)
                                ' The last segment, with no further dot inside the block, ends the
                                ' walk after it is recorded. Earlier segments descend into the
                                ' matched item's sub-list.
                                If vbCheckForBuiltIn = False Then Exit Do
                                vfrmCurrList = oDropDownForm(voFormReturned.SubItems)
                            End If
                            vlNameIndex = vlNameIndex2
                            vlNameIndex2 = InStr(vlNameIndex + 1, voRTF.Text, ".")
                            vbHasSub = False 'already got first subtoken above - interested in subsequent values
                        Loop
                        ' With no names found, the search moves on to brackets further back,
                        ' recursing from before the current name position.
                        If colTokens.Count = 0 Then
                            'Found token but no defaults - so look for more brackets
                            If vlNameIndex > 0 Then
                                Return pcolDefaultTokenName(voRTF, vlNameIndex - 1)
                            Else 'missing closing tokens
                                'just return default here - otherwise may get stuck in a loop
                                Return colDefaults
                            End If
                        Else
                            Return colTokens
                        End If
                    End If
                    vlNextCloseBracket = vlNextOpenBracket - 1
                End If
            Else
                vlBracketLevel = vlBracketLevel + 1
                vlNextCloseBracket = vlLastCloseBracket - 1
            End If
        Loop While vlBracketLevel >= 0

        Return New Collection

    End Function

    ''' <summary>
    ''' Splits the token at the caret into its dot-separated names, from the token start up to and
    ''' including the segment containing the caret. An empty first segment is skipped, but later
    ''' empty segments are kept so positions line up with list levels.
    ''' </summary>
    Private Function psGetTokens(ByVal voRTF As RichTextBox) As Collection

        Dim vlPosition As Integer
        Dim vbFirst As Boolean = True
        Dim vbLastLoop As Boolean
        Dim vcolBlock As Collection
        Dim vlNameIndex, vsNameSection As Integer

        vlPosition = voRTF.SelectionStart
        psGetTokens = New Collection
        vcolBlock = GetBlock(vlPosition, voRTF, True)
        vlNameIndex = vcolBlock.Item(1).startpos
        Do
            vsNameSection = vlNameIndex
            vlNameIndex = InStr(vlNameIndex + 1, voRTF.Text, ".")
            ' The final segment ends at the block's endpos, and Mid excludes both the dot and the
            ' character at endpos.
            If vlNameIndex = 0 Or vlNameIndex > vcolBlock.Item(1).endpos Then
                vlNameIndex = vcolBlock.Item(1).endpos
            End If
            If vlNameIndex > vlPosition Then
                vbLastLoop = True
            End If
            'will (if exists) be at start of first token - which holds nested info
            If vsNameSection = 0 Then
                vsNameSection = vcolBlock.Item(1).startpos
            End If
            Dim vsString As String
            vsString = Mid$(voRTF.Text, vsNameSection + 1, vlNameIndex - vsNameSection - 1)
            If (vsString <> "") Or (Not vbFirst) Then
                psGetTokens.Add(vsString)
            End If
            If vbLastLoop Then Exit Do
            vbFirst = False
        Loop
    End Function

    Private Sub RemoveFullStopFromDropDownList()

        ' The full stop is only ever added to the top-level list.
        CType(mcolForms(1), frmList).SetFullStopInList(False, "")

    End Sub

    ''' <summary>
    ''' Also makes the top-level list the current form, which later code then shows.
    ''' </summary>
    Private Sub AddFullStopToDropDownList(ByVal vsDescription As String)

        mfrmCurrent = mcolForms(1)

        mfrmCurrent.SetFullStopInList(True, vsDescription)

    End Sub

    ''' <summary>
    ''' Reacts to the chosen drop-down entry. Choosing "." types a dot and rebuilds the list chain
    ''' for the token now at the caret. Any other entry completes the token and, when that item has
    ''' sub-items, types a dot and opens its child list.
    ''' </summary>
    Private Sub DisplaySubList()

        Dim vcolItems As Collection
        Dim vlNumEntries As Integer
        Dim voCurrDropDn As DropDownItem
        Dim vsEntry As String

        If mfrmCurrent.TreeView1.SelectedNode.Text = "." Then

            rtfScript.SelectedText = "."
            mfrmCurrent.Hide()
            mfrmCurrent.Deselect()
            mbFormVisible = False

            vcolItems = pcolDefaultTokenName(rtfScript, rtfScript.SelectionStart)
            mfrmCurrent = mcolForms(1)

            vsEntry = vcolItems.Item(1)
            mfrmCurrent.MatchExact(vsEntry)

            ' The loop runs one past the collected names so that it descends once more and shows
            ' the children of the last name, matched with an empty prefix. For example, names a
            ' and b give: exact match a, then b in a's list, then "" in b's list.
            For vlNumEntries = 2 To vcolItems.Count + 1
                voCurrDropDn = mfrmCurrent.oCurrentItem
                If voCurrDropDn.SubItems IsNot Nothing Then
                    mfrmCurrent = oDropDownForm(voCurrDropDn.SubItems)

                    If vlNumEntries > vcolItems.Count Then
                        vsEntry = ""
                    Else
                        vsEntry = vcolItems.Item(vlNumEntries)
                    End If

                    mfrmCurrent.MatchStart(vsEntry)

                End If
            Next vlNumEntries
            mfrmCurrent.Location = poGetPosition(mfrmCurrent)
            Call RemoveFullStopFromDropDownList()
            Call pShowDropDownList()
            Me.Focus()

        Else
            voCurrDropDn = CompleteToken() 'includes pasting fullstop and tidy up - if function is added to tidy up prior to dd list display then need to remove it from here
            mfrmCurrent.Hide()
            mfrmCurrent.Deselect()
            mbFormVisible = False
            mbTopListVisible = False

            If voCurrDropDn IsNot Nothing Then
                If voCurrDropDn.SubItems IsNot Nothing Then
                    rtfScript.SelectedText = "."
                    mfrmCurrent = oDropDownForm(voCurrDropDn.SubItems)
                    mfrmCurrent.Location = poGetPosition(mfrmCurrent)
                    pShowDropDownList()
                    Me.Focus()
                Else
                    ' With no sub-list to open, the caret steps one character forward past the
                    ' completed token.
                    rtfScript.SelectionStart = rtfScript.SelectionStart + 1
                End If
            Else
                rtfScript.SelectionStart = rtfScript.SelectionStart + 1
            End If
        End If

    End Sub

    Private Sub Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Search.Click
        Try
            Call DisplaySearchForm()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub DisplaySearchForm()

        Call SearchRTF.SetTextFromControl()

    End Sub

    ''' <summary>
    ''' Hides any open drop-down list when focus leaves the control.
    ''' </summary>
    Private Sub ScriptEditControl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Try
            Call pHideVisibleForm()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ScriptEditControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On Error Resume Next lets each remaining tooltip still be set if one call fails.
        On Error Resume Next
        toolButton.SetToolTip(Me.chkToken1, "Insert Token")
        toolButton.SetToolTip(Me.chkBrackets1, "Insert Brackets")
        toolButton.SetToolTip(Me.chkComment1, "Insert Comment")
        toolButton.SetToolTip(Me.Cut, "Cut")
        toolButton.SetToolTip(Me.Copy, "Copy")
        toolButton.SetToolTip(Me.Paste, "Paste")
        toolButton.SetToolTip(Me.Search, "Find")
        toolButton.SetToolTip(Me.Undo, "Undo")
        toolButton.SetToolTip(Me.Redo, "Redo")
        toolButton.SetToolTip(Me.Highlight, "Highlight Block")

    End Sub

    ''' <summary>
    ''' Returns the smaller of two values while treating 0 as absent, which suits InStr results
    ''' where 0 means not found. For example, (3, 7) gives 3, (0, 7) gives 7 and (0, 0) gives 0.
    ''' </summary>
    Private Function MinNonZeroValue(ByVal vnValue1 As Integer, _
                                     ByVal vnValue2 As Integer) As Integer

        If vnValue1 = 0 And vnValue2 = 0 Then
            MinNonZeroValue = 0
        ElseIf vnValue1 <> 0 And vnValue2 <> 0 Then
            MinNonZeroValue = Math.Min(vnValue1, vnValue2)
        Else
            MinNonZeroValue = Math.Max(vnValue1, vnValue2)
        End If

    End Function

    Function IsCharDelimiter(ByVal vsChar As String) As Boolean

        ' Select Case True tests each Case expression in order and takes the first that is True.
        Select Case True
            Case vsChar = DELIM_COMMENT_OPEN
                IsCharDelimiter = True
            Case vsChar = DELIM_COMMENT_CLOSE
                IsCharDelimiter = True
            Case vsChar = DELIM_TOKEN_OPEN
                IsCharDelimiter = True
            Case vsChar = DELIM_TOKEN_CLOSE
                IsCharDelimiter = True
            Case Else
                IsCharDelimiter = False
        End Select

    End Function

    Function IsCharTokenBracket(ByVal vsChar As String) As Boolean

        Select Case True
            Case vsChar = BRACKET_OPEN
                IsCharTokenBracket = True
            Case vsChar = BRACKET_CLOSE
                IsCharTokenBracket = True
            Case Else
                IsCharTokenBracket = False
        End Select

    End Function

    ''' <summary>
    ''' Counts occurrences of vsChar in the text from the 1-based position vlPosition to the end.
    ''' Each search resumes one character after the last hit, so multi-character matches may
    ''' overlap; for example, "aa" in "aaa" from 1 counts 2.
    ''' </summary>
    Private Function CharCount(ByVal voRTF As RichTextBox, _
                               ByVal vsChar As String, _
                               ByVal vlPosition As Integer) As Integer

        Dim vlSPF, vlCharPos As Integer

        vlSPF = 0
        vlCharPos = vlPosition
        Do
            vlCharPos = InStr(vlCharPos, voRTF.Text, vsChar)
            If vlCharPos = 0 Then
                Exit Do
            End If
            vlSPF = vlSPF + 1
            vlCharPos = vlCharPos + 1
        Loop

        CharCount = vlSPF

    End Function


End Class
