Option Compare Text

Imports System.Drawing.Printing

Partial Public Class ScriptEditControl
  Inherits System.Windows.Forms.UserControl

#Region "Private Subroutines and Function"

  Private Sub ToggleButtons()
    ' This subroutine updates the toolbar, to reflect the current state and enables / disables 
    ' toolbar buttons accordingly. Method:     Analyse the current state based on the text selection.
    '                                          Buttons are enabled / disabled and 
    '                                          pushed in as appropriate
    
    Dim idData As System.Windows.Forms.IDataObject
    Dim bIsCommentedToken As Boolean
    Dim bCanPaste As Boolean
    Dim nStartType As ItemType
    Dim nEndType As ItemType
    Dim nBlockType As ItemType
    Dim strClipboard As String
    Dim strNext As String
    Dim strPrevious As String
    ' Enable the copy/paste buttons. The enabling may be overridden below
    ' Mono gives Nothing for a clipboard that was never set: read that as an empty one.
    idData = If(Clipboard.GetDataObject(), New DataObject)
    ' With no text on the clipboard this gives Nothing, which compares equal to "" below.
    strClipboard = CStr(idData.GetData(DataFormats.Text))

    ' While a drop-down list is shown these stay as pShowDropDownList left them, which is
    ' disabled.
    If Not (mbFormVisible) Then
      Search.Enabled = True
      Undo.Enabled = mcolUndo.Count > 0
      Redo.Enabled = mcolRedo.Count > 0
    End If
    If rtfScript.SelectionLength > 0 Then
      If mcolHighlightedBlock IsNot Nothing Then
        EnableToolbarButton(True, chkComment1)
        ' By value: a colour read back from RTF under Mono is not the named colour.
        If rtfScript.SelectionColor.ToArgb = CommentColour.ToArgb Then
          PushToolbarButton(True, chkComment1)
        Else
          PushToolbarButton(False, chkComment1)
        End If
        EnableToolbarButton(True, chkToken1)
        PushToolbarButton(True, chkToken1)
        EnableToolbarButton(False, chkBrackets1)
        PushToolbarButton(False, chkBrackets1)
        If CutCopyAllowed Then
          Cut.Enabled = True
          Copy.Enabled = True
        End If
        If strClipboard <> "" Then
          Paste.Enabled = True
        Else
          Paste.Enabled = False
        End If
      Else
        If SelectionMovable(rtfScript) Then
          nStartType = BlockType(rtfScript.SelectionStart, rtfScript)
          ' This is the position just after the selection, so a selection ending at a token
          ' boundary is caught.
          nEndType = BlockType(rtfScript.SelectionStart + rtfScript.SelectionLength, rtfScript)
          If (nStartType = ItemType.itToken) Or (nEndType = ItemType.itToken) Then
            EnableToolbarButton(False, chkComment1)
          Else
            EnableToolbarButton(True, chkComment1)
          End If
          If rtfScript.SelectionColor.ToArgb = CommentColour.ToArgb Then
            PushToolbarButton(True, chkComment1)
          Else
            PushToolbarButton(False, chkComment1)
          End If
          If rtfScript.SelectionColor.Equals(TokenColour) Or rtfScript.SelectionColor.Equals(BuiltInColour) Then
            EnableToolbarButton(True, chkToken1)
            PushToolbarButton(True, chkToken1)
          Else
            EnableToolbarButton(False, chkToken1)
            PushToolbarButton(False, chkToken1)
          End If
          EnableToolbarButton(False, chkBrackets1)
          PushToolbarButton(False, chkBrackets1)
          If CutCopyAllowed Then
            Cut.Enabled = True
            Copy.Enabled = True
          End If
          ' Allow pasting on the tokencolour, or a comment
          If (rtfScript.SelectionColor.Equals(TokenColour)) Or (rtfScript.SelectionColor.Equals(CommentColour)) Then
            ' But not on a boundary
            If (nStartType = ItemType.itToken) Or (nEndType = ItemType.itToken) Then
              ' On a token boundary, paste only text that has no delimiters or token brackets, so
              ' the token stays whole.
              bCanPaste = Not ContainsDelimsOrTokenBrackets(strClipboard)
            Else
              bCanPaste = True
            End If
          Else
            bCanPaste = True
          End If
          If bCanPaste Then
            Paste.Enabled = True
          Else
            Paste.Enabled = False
          End If
        Else
          ' If we've got a block highlighted set buttons en-suite
          If (mcolHighlightedBlock Is Nothing) Then
            ' No buttons are enabled for multiple selection on 
            ' different lines
            If rtfScript.SelectionColor.ToArgb = CommentColour.ToArgb Then
              EnableToolbarButton(True, chkComment1)
              PushToolbarButton(True, chkComment1)
            Else
              EnableToolbarButton(False, chkComment1)
              PushToolbarButton(False, chkComment1)
            End If
            ' Buttons are enabled if you have multiple items selected 
            ' within a Token
            If rtfScript.SelectionColor.Equals(TokenColour) Or rtfScript.SelectionColor.Equals(BuiltInColour) Then
              EnableToolbarButton(True, chkToken1)
              PushToolbarButton(True, chkToken1)
            Else
              EnableToolbarButton(False, chkToken1)
              PushToolbarButton(False, chkToken1)
            End If
            EnableToolbarButton(False, chkBrackets1)
            PushToolbarButton(False, chkBrackets1)
            Cut.Enabled = False
            Copy.Enabled = False
            Paste.Enabled = False
          End If
        End If
      End If
      If (mcolHighlightedBlock IsNot Nothing) Then
        Highlight.Enabled = True
      Else
        Highlight.Enabled = False
      End If
    Else
      ' Get the characters one either side of the cursor 
      If rtfScript.SelectionStart = 0 Then
        strPrevious = ""
      Else
        strPrevious = Mid(rtfScript.Text, rtfScript.SelectionStart, 1)
      End If
      strNext = Mid(rtfScript.Text, rtfScript.SelectionStart + 1, 1)

      nBlockType = BlockType(rtfScript.SelectionStart, rtfScript, bIsCommentedToken)

      If nBlockType = ItemType.itToken Then
        ' If we have a commented out token
        If bIsCommentedToken Then
          EnableToolbarButton(True, chkComment1)
          PushToolbarButton(True, chkComment1)
        Else
          EnableToolbarButton(False, chkComment1)
          PushToolbarButton(False, chkComment1)
        End If
        EnableToolbarButton(True, chkToken1)
        PushToolbarButton(True, chkToken1)
        ' Allow Brackets button to be pressed when cursor immediately preceeds a token delimiter
        If (strNext = BRACKET_OPEN) Or IsCharDelimiter(strNext) Then
          EnableToolbarButton(True, chkBrackets1)
          PushToolbarButton(False, chkBrackets1)
        Else
          EnableToolbarButton(False, chkBrackets1)
          PushToolbarButton(False, chkBrackets1)
        End If
      ElseIf nBlockType = ItemType.itComment Then
        EnableToolbarButton(True, chkComment1)
        PushToolbarButton(True, chkComment1)
        EnableToolbarButton(False, chkToken1)
        PushToolbarButton(False, chkToken1)
        EnableToolbarButton(False, chkBrackets1)
        PushToolbarButton(False, chkBrackets1)
      Else
        EnableToolbarButton(True, chkComment1)
        PushToolbarButton(False, chkComment1)
        EnableToolbarButton(True, chkToken1)
        PushToolbarButton(False, chkToken1)
        EnableToolbarButton(False, chkBrackets1)
        PushToolbarButton(False, chkBrackets1)
      End If
      'Enable the Paste button UNLESS you are ON a token 
      'bracket
      Cut.Enabled = False
      Copy.Enabled = False
      ' Don't allow the user the chance to paste token delimiters
      ' elsewhere in the script
      If ContainsDelimsOrTokenBrackets(strClipboard) Then
        If nBlockType = ItemType.itToken Then
          Paste.Enabled = False
        ElseIf nBlockType = ItemType.itComment Then
          If ContainsCommentDelims(strClipboard) Then
            Paste.Enabled = False
          Else
            Paste.Enabled = True
          End If
        Else
          Paste.Enabled = True
        End If
      Else
        ' Pasting is blocked right after a BRACKET_CLOSE that is followed by a BRACKET_OPEN or
        ' DELIM_TOKEN_CLOSE.
        If (((strPrevious = BRACKET_CLOSE) And (strNext = BRACKET_OPEN)) Or _
            ((strPrevious = BRACKET_CLOSE) And (strNext = DELIM_TOKEN_CLOSE))) Then
          Paste.Enabled = False
        Else
          Paste.Enabled = True
        End If
      End If
      ' No Line Copy or Paste or Highlight if we are INSIDE a 
      ' Token Bracket
      If ((strPrevious <> BRACKET_CLOSE) And (Len(rtfScript.Text) > 0)) Then
        Highlight.Enabled = True
      Else
        Highlight.Enabled = False
      End If
    End If

  End Sub


  ' Purpose : This sub retrieves the current scroll position of the 
  '           passed textbox
  Private Sub pGetScrollPos(ByVal voRTF As RichTextBox, _
                            ByRef roPos As SCROLLINFO)

    Dim oPos As SCROLLINFO
    On Error Resume Next ' no user32 under Mono: the scroll position is then not read

    If voRTF Is rtfScript Then
      ' Set up the scroll position structure
      With oPos
        .cbSize = Len(oPos)
        ' Len on the structure gives its size in bytes. For any box other than rtfScript, roPos is
        ' left unchanged.
        .fMask = 7
      End With
      ' Retrieve the position of the vertical scroll bar 
      GetScrollInfo(voRTF.Handle.ToInt32(), SB_VERT, oPos)

      roPos = oPos
    End If
  End Sub


  ' Purpose : This sub sets the current scroll position of the 
  '           passed textbox

  Private Sub pSetScrollPos(ByVal voRTF As RichTextBox, _
                            ByRef roPos As SCROLLINFO)

    Dim oPos As SCROLLINFO
    On Error Resume Next ' no user32 under Mono: the scroll position is then not restored

    If voRTF Is rtfScript Then
      oPos = roPos
      ' Set up the scroll position structure
      With oPos
        .cbSize = Len(oPos)
        .fMask = 7
      End With

      ' Restore the scroll position
      SetScrollInfo(voRTF.Handle.ToInt32(), SB_VERT, oPos, True)
      SendMessage(voRTF.Handle.ToInt32(), WM_VSCROLL, (oPos.nPos << 16) Or SB_THUMBPOSITION, 0)
      ' Repaint so the text matches the restored scroll position.
      voRTF.Invalidate()
    End If

  End Sub


  Private Function HighlightBlock(ByVal Highlight As Boolean, _
                                  ByVal block As Collection, _
                                  Optional ByVal voRTF As RichTextBox = Nothing) As Boolean
    ' Purpose: This function highlights the brackets of the passed block,
    '          or removes their highlighting.

    Dim nIndex As Integer
    Dim lSelStart As Integer
    Dim lSelLen As Integer
    Dim nInScript As Integer
    Dim nOutScript As Integer
    Dim rtfTemp As New RichTextBox
    Dim bOpeningBracket As Boolean
    Dim oBlockToHighlightCopy As Collection
    Dim oPos As SCROLLINFO

    Try
    If voRTF Is Nothing Then
      voRTF = rtfScript
    End If
    ' Work with a copy to avoid flicker
    rtfTemp.Rtf = sMonoRtf(voRTF.Rtf, voRTF.Text)
    rtfTemp.SelectionStart = voRTF.SelectionStart
    rtfTemp.SelectionLength = voRTF.SelectionLength

    ' With a selection and no highlighted block, return before mcolHighlightedBlock, fonts or
    ' toolbar are touched.
    If mcolHighlightedBlock Is Nothing And _
       rtfTemp.SelectionLength > 0 Then
      Exit Function
    End If


    ' Assume no opening bracket until proven
    bOpeningBracket = False

    oBlockToHighlightCopy = block
    ' And does not short-circuit, so block.Count is always read and block must not be Nothing. A
    ' block is remembered only when highlighting is asked for and it has more than one item.
    If Highlight = True And oBlockToHighlightCopy.Count > 1 Then
      ' Set the Highlight mcolHighlightedBlock
      mcolHighlightedBlock = oBlockToHighlightCopy
    Else
      ' No Highlight required
      mcolHighlightedBlock = Nothing
    End If

    ' Assigning Rtf back below resets the scroll, so the position is read here and restored after
    ' the copy.
    pGetScrollPos(voRTF, oPos)

    If Highlight = True Then
      ' mcolHighlightedBlock has already been set at this point, even though no fonts change.
      If rtfTemp.SelectionLength > 0 Then
        ' Don't draw a rectangle around the [TOKENAME]=>
        ' unless the user has selected it directly
        Exit Function
      End If

      For nIndex = 1 To oBlockToHighlightCopy.Count
        ' Don't highlight the opening delimeter
        Dim sFirstChar As String
        sFirstChar = Mid$(rtfTemp.Text, oBlockToHighlightCopy(nIndex).StartPos, 1)

        ' Only item 1 is tested. If it starts with BRACKET_CLOSE it is left alone and the
        ' selection is not moved onto it afterwards.
        If nIndex = 1 And sFirstChar = BRACKET_CLOSE Then
          ' Do Nothing
        Else
          bOpeningBracket = True
          ' StartPos and EndPos are 1-based and inclusive, while SelectionStart is 0-based.
          ' Example: StartPos 5, EndPos 8 gives SelectionStart 4 and length 4.
          rtfTemp.SelectionStart = oBlockToHighlightCopy(1).StartPos - 1
          rtfTemp.SelectionLength = oBlockToHighlightCopy(1).EndPos - oBlockToHighlightCopy(1).StartPos + 1
          If nIndex > 1 Then
            nInScript = oBlockToHighlightCopy(nIndex).StartPos
            nOutScript = oBlockToHighlightCopy(nIndex).EndPos
            rtfTemp.SelectionStart = nInScript - 1
            If nIndex < oBlockToHighlightCopy.Count Then
              rtfTemp.SelectionLength = nOutScript - nInScript + 1
              rtfTemp.SelectionFont = moFontBracketHighlighted
            Else
              rtfTemp.SelectionLength = nOutScript - nInScript
              rtfTemp.SelectionFont = moFontBracketHighlighted
              rtfTemp.SelectionStart = rtfTemp.SelectionStart + 1
              rtfTemp.SelectionLength = 1
              rtfTemp.SelectionFont = moFontTokenDelimiterHighlighted
            End If
          End If
        End If
      Next


      ' Leave item 1 selected, so the opening part shows as the current selection.
      If bOpeningBracket Then
        rtfTemp.SelectionStart = oBlockToHighlightCopy(1).StartPos - 1
        rtfTemp.SelectionLength = oBlockToHighlightCopy(1).EndPos - oBlockToHighlightCopy(1).StartPos + 1
      End If
    Else
      ' The user's selection is kept across the refonting. Item 1 is never refonted on either
      ' path.
      lSelStart = rtfTemp.SelectionStart
      lSelLen = rtfTemp.SelectionLength
      For nIndex = 2 To oBlockToHighlightCopy.Count
        nInScript = oBlockToHighlightCopy(nIndex).StartPos
        nOutScript = oBlockToHighlightCopy(nIndex).EndPos
        rtfTemp.SelectionStart = nInScript - 1
        If nIndex < oBlockToHighlightCopy.Count Then
          rtfTemp.SelectionLength = nOutScript - nInScript + 1
          rtfTemp.SelectionFont = moFontBracket
        Else
          rtfTemp.SelectionLength = nOutScript - nInScript
          rtfTemp.SelectionFont = moFontBracket
          rtfTemp.SelectionStart = rtfTemp.SelectionStart + 1
          rtfTemp.SelectionLength = 1
          rtfTemp.SelectionFont = moFontTokenDelimiter
        End If
      Next
      rtfTemp.SelectionStart = lSelStart
      rtfTemp.SelectionLength = lSelLen
    End If
    ' Put the text back
    voRTF.Rtf = sMonoRtf(rtfTemp.Rtf, rtfTemp.Text)
    voRTF.SelectionStart = rtfTemp.SelectionStart
    voRTF.SelectionLength = rtfTemp.SelectionLength

    pSetScrollPos(voRTF, oPos)

    ' Update the toolbar
    ToggleButtons()
    ' Any exception from Focus is swallowed.
    Try
      voRTF.Focus()
    Catch
      ' This fixes an error when "Syntax Check" is clicked for the second time
      ' by some superstitious means.  This error does not occur anywhere else
    End Try
    Finally
      rtfTemp.Dispose()
    End Try
  End Function

  Private Function IsTokenEmpty(ByVal voRTF As RichTextBox, ByVal intStartPos As Integer) As Boolean

    Dim colPosn As Collection
    Dim strRTFChar As String
    Dim strCurrentLine As String
    Dim nCount As Integer
    Dim nLoopIndex As Integer
    Dim nStartPos As Integer
    Dim nEndPos As Integer

    colPosn = GetBlock(intStartPos, voRTF, False)
    ' Takes the text from the first item's start to the end of the script.
    strCurrentLine = Mid$(voRTF.Text, colPosn(1).StartPos())
    If IsCharDelimiter(strCurrentLine) Then
      For nCount = 1 To colPosn.Count()
        nStartPos = colPosn(nCount).StartPos - 1
        nEndPos = colPosn(nCount).EndPos - 1
        ' The -1 here and +1 in Mid cancel out, so this walks 1-based StartPos to EndPos
        ' inclusive.
        For nLoopIndex = nStartPos To nEndPos
          strRTFChar = Mid$(voRTF.Text, nLoopIndex + 1, 1)
          If Not IsCharDelimiter(strRTFChar) And _
             strRTFChar <> BRACKET_OPEN And _
             strRTFChar <> BRACKET_CLOSE Then
            ' Any character that is not a delimiter or bracket means the token has a name.
            Return False
          End If
        Next
      Next
      ' We have a token name 
      ' If the function is returning False it means that some other
      ' character, i.e. not a bracket exists in the token name
      Return True
    End If
  End Function

  Private Function poGetPosition(ByVal vfrmList As frmList) As Point

    Dim location2 As Point
    Dim location1 As Point

    location2 = rtfScript.GetPositionFromCharIndex(rtfScript.SelectionStart)
    location1 = rtfScript.PointToScreen(location2)
    ' Screen coordinates: 5 pixels left of the caret and one font height below it.
    poGetPosition = New Point(location1.X - 5, location1.Y + rtfScript.Font.Height)
    ' Ensure that the list now appears WITHIN the screen (and not off the bottom)
    If poGetPosition.Y + vfrmList.Height > Screen.PrimaryScreen.WorkingArea.Height Then
      ' If the list would run past the bottom of the primary screen's working area, show it above
      ' the caret instead.
      poGetPosition.Y = location1.Y - vfrmList.Height
    End If


    ' Ensure that the list now appears WITHIN the screen (and not off the right)
    If poGetPosition.X + vfrmList.Width > Screen.PrimaryScreen.WorkingArea.Width Then
      ' Keep the list 10 pixels inside the right edge of the primary screen's working area.
      poGetPosition.X = Screen.PrimaryScreen.WorkingArea.Width - vfrmList.Width - 10
    End If

  End Function


  Private Function poGetCursorPosition() As Point
    Dim location2 As Point
    Dim location1 As Point

    location2 = rtfScript.GetPositionFromCharIndex(rtfScript.SelectionStart)
    location1 = rtfScript.PointToScreen(location2)
    poGetCursorPosition = New Point(location1.X, location1.Y)

  End Function

  ' Purpose : This sub displays the current drop down list
  Private Sub pShowDropDownList()

    ' Editing buttons stay off while a list is open. ToggleButtons leaves Search, Undo and Redo
    ' alone while mbFormVisible is set.
    Cut.Enabled = False
    Copy.Enabled = False
    Paste.Enabled = False
    Search.Enabled = False
    Undo.Enabled = False
    Redo.Enabled = False

    mfrmCurrent.SetWidth()
    pGetParentForm(mfrmCurrent)
    mfrmCurrent.Show()
    mbFormVisible = True
    ' Collection indexes start at 1, so this tests for the first list.
    If mfrmCurrent Is mcolForms(1) Then
      mbTopListVisible = True
    Else
      mbTopListVisible = False
    End If
  End Sub


  Private Function bMovementKey(ByVal nKeycode As System.Windows.Forms.Keys) As Boolean
    ' Purpose : Used to determine whether a key was used to change the cursor position

    If (nKeycode = System.Windows.Forms.Keys.Up) Or _
        (nKeycode = System.Windows.Forms.Keys.Down) Or _
        (nKeycode = System.Windows.Forms.Keys.Left) Or _
        (nKeycode = System.Windows.Forms.Keys.Right) Or _
        (nKeycode = System.Windows.Forms.Keys.Home) Or _
        (nKeycode = System.Windows.Forms.Keys.End) Or _
        (nKeycode = System.Windows.Forms.Keys.PageUp) Or _
        (nKeycode = System.Windows.Forms.Keys.PageDown) Then
      ' Any other key leaves the default of False.
      bMovementKey = True
    End If
  End Function

  Private Function BlockType(ByVal vlPosition As Integer, ByVal voRTF As RichTextBox, Optional ByRef vbIsCommentedToken As Boolean = False) As ItemType
    ' PURPOSE:      This function takes the current position and returns the type of block
    '               at that position.
    Dim lngCommentOpen As Integer
    Dim lngToken As Integer
    Dim lngSquare As Integer
    Dim lngSquareClose As Integer
    Dim lngTokenClose As Integer
    Dim lngCommentClose As Integer
    Dim lngTokenLeft As Integer
    Dim lngTokenRight As Integer


    ' Position 0, or a caret at or past the end of the text, is always plain text.
    If vlPosition < 1 Or vlPosition >= Len(voRTF.Text) Then
      Return ItemType.itPlainText
    End If

    ' InStr is 1-based, so vlPosition + 1 starts at the character just after the caret. Only text
    ' ahead of the caret is searched, and 0 means the delimiter was not found.
    lngCommentOpen = InStr(vlPosition + 1, voRTF.Text, DELIM_COMMENT_OPEN, CompareMethod.Text)
    lngCommentClose = InStr(vlPosition + 1, voRTF.Text, DELIM_COMMENT_CLOSE, CompareMethod.Text)

    lngToken = InStr(vlPosition + 1, voRTF.Text, DELIM_TOKEN_OPEN, CompareMethod.Text)
    lngTokenClose = InStr(vlPosition + 1, voRTF.Text, DELIM_TOKEN_CLOSE, CompareMethod.Text)
    lngSquare = InStr(vlPosition + 1, voRTF.Text, BRACKET_OPEN, CompareMethod.Text)
    lngSquareClose = InStr(vlPosition + 1, voRTF.Text, BRACKET_CLOSE, CompareMethod.Text)

    ' lngTokenLeft is the closest opening token
    lngTokenLeft = MinNonZeroValue(lngCommentOpen, lngToken)
    lngTokenLeft = MinNonZeroValue(lngTokenLeft, lngSquareClose)
    ' lngTokenRight is the closest closing token
    lngTokenRight = MinNonZeroValue(lngCommentClose, lngTokenClose)
    lngTokenRight = MinNonZeroValue(lngTokenRight, lngSquare)

    ' The above code has been written on two lines to get around
    ' a bug in the VB editor which occurs with this
    ' line of code.
    If (lngTokenRight = 0) And (lngTokenLeft = 0) Then
      Return ItemType.itPlainText
    ElseIf (lngTokenRight = 0) Then
      Return ItemType.itPlainText
    ElseIf lngTokenLeft = 0 Then
      ' This means we have a token name which is NOT enclosed
      ' The name we want then must be the closest to the FRONT
      If lngCommentClose = lngTokenRight Then
        Return ItemType.itComment
      ElseIf lngTokenClose = lngTokenRight Then
        Return ItemType.itToken
      End If
    ElseIf ((lngCommentClose < lngCommentOpen) Or ((lngCommentClose > 0) And (lngCommentOpen = 0))) Then
      If lngTokenRight > lngTokenLeft Then
        Return ItemType.itComment
      ElseIf lngTokenRight = lngCommentClose Then
        Return ItemType.itComment
      Else
        ' This may be commented out but it is also a token
        vbIsCommentedToken = True
        Return ItemType.itToken
      End If

    Else
      ' An opening delimiter ahead comes before the nearest closing one, so the caret is between
      ' blocks.
      If lngTokenRight > lngTokenLeft Then
        Return ItemType.itPlainText
      Else
        Return ItemType.itToken
      End If
    End If

  End Function


  Public Sub Comment(ByVal voRTF As RichTextBox)
    ' PURPOSE:        This sub adds or removes comments from selected text

    Dim colPosn As Collection
    Dim strNext As String
    Dim strPrevious As String
    Dim objTemp As RichTextBox
    Dim NType As ItemType

    ' With no selection, only plain text gets a new empty comment. No undo snapshot is taken on
    ' this path.
    If Len(voRTF.SelectedText) = 0 Then
      NType = BlockType(voRTF.SelectionStart, voRTF)
      If NType = ItemType.itPlainText Then
        ' If nothing is selected ( the cursor is on a line)
        ' then simply insert a pair of comment tokens
        voRTF.SelectionColor = CommentColour
        voRTF.SelectionFont = moFontCommentDelimiter
        ' Show a comment symbol
        voRTF.SelectedText = DELIM_COMMENT_OPEN & DELIM_COMMENT_CLOSE
        ' Move the cursor back to the comment click
        voRTF.SelectionStart = voRTF.SelectionStart - 1
        ToggleButtons()
      End If
      Try
        voRTF.Focus()
      Catch
        ' This fixes an error when "Comment" is clicked for the second time
        ' by some superstitious means.  This error does not occur anywhere else
      End Try
      Exit Sub

    End If
    ' Initialise the temporary Richtext box
    objTemp = New RichTextBox
    ' Put the text into it
    objTemp.Rtf = sMonoRtf(voRTF.Rtf, voRTF.Text)
    ' Set the selection start and length to the correct values
    objTemp.SelectionStart = voRTF.SelectionStart
    objTemp.SelectionLength = voRTF.SelectionLength

    ' Is the button marked as Comment
    If chkComment1.Checked = True Then
      ' I want to make sure that it's allowed to have a
      ' comment here.  I will read the text before and after 
      ' the current selection
      If objTemp.SelectionStart > 0 Then
        strPrevious = Mid(objTemp.Text, objTemp.SelectionStart, 1)
      Else
        strPrevious = ""
      End If
      ' Is the selected block highlighted?
      If mcolHighlightedBlock IsNot Nothing Then
        ' With a highlighted block, the character checked is the one after the block's last item,
        ' not after the selection.
        strNext = Mid(objTemp.Text, mcolHighlightedBlock(mcolHighlightedBlock.Count()).EndPos + 1, 1)
      Else
        strNext = Mid(objTemp.Text, objTemp.SelectionStart + objTemp.SelectionLength + 1, 1)
      End If


      ' The selection itself begins and ends with the comment delimiters.
      If ((SelectionMovable(rtfScript)) And _
          (Strings.Left(objTemp.SelectedText, 1) = DELIM_COMMENT_OPEN) And _
          (Strings.Right(objTemp.SelectedText, 1) = DELIM_COMMENT_CLOSE)) Then
        ' Save the current state for the Undo ability
        TakeSnapshot(True)
        If mcolHighlightedBlock IsNot Nothing Then
          ' Keep the block before unhighlighting, because HighlightBlock with False sets
          ' mcolHighlightedBlock to Nothing and the positions would be lost.
          colPosn = mcolHighlightedBlock

          ' Restores the plain bracket fonts on objTemp before the comment delimiters are
          ' stripped. pGetScrollPos and pSetScrollPos act only on rtfScript, so a temporary box
          ' leaves the scroll bar alone.
          HighlightBlock(False, mcolHighlightedBlock, objTemp)

          objTemp.SelectionStart = colPosn(1).StartPos - 1
          objTemp.SelectionLength = colPosn(colPosn.Count()).EndPos - colPosn(1).StartPos + 1

        End If

        pCommentSection(objTemp, False, True)
      ElseIf ((SelectionMovable(rtfScript) Or (Not mcolHighlightedBlock Is Nothing)) And _
              (strPrevious = DELIM_COMMENT_OPEN) And _
          (strNext = DELIM_COMMENT_CLOSE)) Then
        ' Save the current state for the Undo ability
        TakeSnapshot(True)
        If mcolHighlightedBlock IsNot Nothing Then
          colPosn = mcolHighlightedBlock

          HighlightBlock(False, mcolHighlightedBlock, objTemp)

          ' Widen the span by one character on each side to take in the delimiters around the
          ' block. Example: StartPos 5, EndPos 9 gives SelectionStart 3 and length 7, which covers
          ' 1-based characters 4 to 10.
          objTemp.SelectionStart = colPosn(1).StartPos - 2
          objTemp.SelectionLength = colPosn(colPosn.Count()).EndPos - colPosn(1).StartPos + 3
        Else
          ' Same widening for a plain selection: one character before it and one after it.
          objTemp.SelectionStart = objTemp.SelectionStart - 1
          objTemp.SelectionLength = objTemp.SelectionLength + 2
        End If
        pCommentSection(objTemp, False, True)
      End If
    Else
      ' If the button is enabled we want to remove a comment
      ' Save the current state for the Undo ability
      TakeSnapshot(True)
      If mcolHighlightedBlock IsNot Nothing Then
        colPosn = mcolHighlightedBlock

        HighlightBlock(False, mcolHighlightedBlock, objTemp)

        objTemp.SelectionStart = colPosn(1).StartPos - 1
        objTemp.SelectionLength = colPosn(colPosn.Count()).EndPos - colPosn(1).StartPos + 1
      End If

      pCommentSection(objTemp, True, True)
    End If

    ' Now I have marked the highlighted line
    ' Replace the text
    voRTF.Rtf = sMonoRtf(objTemp.Rtf, objTemp.Text)

    ' and reset the active selection start and length
    voRTF.SelectionStart = objTemp.SelectionStart
    voRTF.SelectionLength = objTemp.SelectionLength
    objTemp.Dispose()

    ' Update the toolbar
    ToggleButtons()
    Try
      voRTF.Focus()
    Catch
      ' This fixes an error when "Comment" is clicked for the second time
      ' by some superstitious means.  This error does not occur anywhere else
    End Try
  End Sub

#End Region

End Class
