Option Compare Text

Partial Public Class ScriptEditControl
    Inherits UserControl

#Region " VARIABLES "

    'Standard auto complete force variables

#End Region

#Region " PROPERTIES "
#End Region

#Region " PRIVATE METHODS "
    ''' <summary>
    ''' Comments or uncomments the selected section of the script
    ''' </summary>
    ''' <param name="voRTF">The rich text box holding the script</param>
    ''' <param name="bComment">True to comment the section, False to uncomment it</param>
    ''' <param name="bColourTokens">True to colour the tokens of an uncommented section</param>
    Private Sub pCommentSection(ByVal voRTF As RichTextBox, ByVal bComment As Boolean, ByVal bColourTokens As Boolean)
        Dim nRemoved As Integer
        Dim nBracketPos As Integer
        Dim nPos As Integer
        Dim nLength As Integer
        Dim nStart As Integer = voRTF.SelectionStart
        nLength = voRTF.SelectionLength

        nStart = voRTF.SelectionStart
        nLength = voRTF.SelectionLength
        nPos = nStart + 1
        nRemoved = 0

        'Remove any comment open delimiters within the section
        Do
            nPos = InStr(nPos, voRTF.Text, DELIM_COMMENT_OPEN)
            ' InStr is 1-based and SelectionStart is 0-based, so nPos - 1 is the character found.
            ' nPos is not advanced after a removal because the next character slides into that
            ' place. The end bound shrinks by one per removal: start 4, length 10 searches
            ' positions 5 to 14, and after two removals only up to 12.
            If nPos = 0 Or nPos > nStart + nLength - nRemoved Then
                Exit Do
            End If
            voRTF.SelectionStart = nPos - 1
            voRTF.SelectionLength = 1
            voRTF.SelectedText = ""
            voRTF.SelectionLength = 0
            nRemoved += 1
        Loop

        'Remove any comment close delimiters within the section
        nPos = nStart + 1
        Do
            nPos = InStr(nPos, voRTF.Text, DELIM_COMMENT_CLOSE)
            ' nRemoved carries over from the open-delimiter loop, so this bound already allows for
            ' the characters removed there.
            If nPos = 0 Or nPos > nStart + nLength - nRemoved Then
                Exit Do
            End If
            voRTF.SelectionStart = nPos - 1
            voRTF.SelectionLength = 1
            voRTF.SelectedText = ""
            voRTF.SelectionLength = 0
            nRemoved += 1
        Loop

        If bComment Then
            'Wrap the section in comment delimiters
            voRTF.SelectionStart = nStart
            voRTF.SelectionLength = 0
            voRTF.SelectionColor = CommentColour
            voRTF.SelectionFont = moFontCommentDelimiter
            voRTF.SelectedText = DELIM_COMMENT_OPEN
            ' The open delimiter inserted at nStart shifts the section one place right, so the
            ' close goes after the shortened section. For example, start 4, length 10 and 2
            ' removed puts it at 13.
            voRTF.SelectionStart = nStart + nLength + 1 - nRemoved
            voRTF.SelectionColor = CommentColour
            voRTF.SelectionFont = moFontCommentDelimiter
            voRTF.SelectedText = DELIM_COMMENT_CLOSE
            ' Reselects only the text between the two delimiters so the body takes the comment
            ' colour too.
            voRTF.SelectionStart = nStart + 1
            voRTF.SelectionLength = nLength - nRemoved
            voRTF.SelectionColor = CommentColour
        Else
            'Colour the section as plain text
            voRTF.SelectionStart = nStart
            ' The whole section is reset to the plain colour before any tokens are recoloured.
            voRTF.SelectionLength = nLength - nRemoved
            voRTF.SelectionColor = PlainTextColour
            voRTF.SelectionLength = 0

            If bColourTokens Then
                nPos = nStart + 1
                Do
                    Dim nClosePos As Integer = InStr(nPos, voRTF.Text, DELIM_TOKEN_CLOSE)
                    nBracketPos = InStr(nPos, voRTF.Text, BRACKET_OPEN)
                    nPos = MinNonZeroValue(nClosePos, nBracketPos)
                    ' The +2 lets a match up to two characters past the section end still be
                    ' recoloured.
                    If nPos = 0 Or nPos > nStart + nLength - nRemoved + 2 Then
                        Exit Do
                    End If
                    voRTF.SelectionStart = nPos - 1
                    Dim sToken As String = sGetToken(voRTF, False, voRTF.SelectionStart)
                    If IsBuiltIn(sToken) Then
                        If Not voRTF.SelectionColor.Equals(BuiltInColour) Then
                            ConvertTokenToBuiltIn(voRTF, True, Nothing)
                        End If
                    ElseIf sToken <> "" Then
                        If Not voRTF.SelectionColor.Equals(BuiltInColour) Then
                            ConvertTokenToBuiltIn(voRTF, False, Nothing)
                        End If
                    End If
                    ' Steps past the character just found so the next InStr call cannot return it
                    ' again.
                    nPos += 1
                Loop
            End If
        End If

        ' Always ends with the caret back at the section start and nothing selected.
        voRTF.SelectionStart = nStart
        voRTF.SelectionLength = 0
    End Sub
#End Region

#Region " PUBLIC METHODS "
    ''' <summary>
    ''' AutoCompleteBrackets
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Brackets()
        Dim oText As DropDownItem
        Dim nBlockType As ItemType
        Dim sTemp As String
        Dim sToken As String

        If mbFormVisible Then
            'Text has been selected in the drop down list
            'The text will be in the RTF box or mfrmcurrent

            'get line text, i.e from the first delim to the cursor
            'use that text as the pattern to match into
            'to the List Box text
            'if there is an exact match then use the text from the List Box
            'else use the text in the RTF
            'in both cases add the remaining text of the list box to the RTF text
            'of the line from cursor position onwards

            'Complete the selectedToken
            oText = CompleteToken()
            sToken = sGetToken(rtfScript, False, rtfScript.SelectionStart)

            ' The pair is inserted only when the completed token is not empty. It is coloured as a
            ' built-in or an ordinary token.
            If sToken <> "" Then
                If IsBuiltIn(sToken) Then
                    rtfScript.SelectionColor = BuiltInColour
                Else
                    rtfScript.SelectionColor = TokenColour
                End If

                rtfScript.SelectionFont = moFontBracket
                rtfScript.SelectedText = BRACKET_OPEN & BRACKET_CLOSE
                ' Moving back one leaves the caret between the two brackets.
                rtfScript.SelectionStart -= 1
            End If


        Else
            If rtfScript.SelectionLength = 0 Then
                nBlockType = BlockType(rtfScript.SelectionStart, rtfScript, False)

                If nBlockType = ItemType.itToken Then
                    ' SelectionStart is 0-based and Mid$ is 1-based, so this is the character just
                    ' after the caret.
                    sTemp = Mid$(rtfScript.Text, rtfScript.SelectionStart + 1, 1)

                    ' Brackets are added only when the caret is inside a token and followed by an
                    ' open bracket or a delimiter.
                    If sTemp = BRACKET_OPEN Or IsCharDelimiter(sTemp) Then
                        rtfScript.SelectionFont = moFontBracket
                        rtfScript.SelectedText = BRACKET_OPEN & BRACKET_CLOSE
                        rtfScript.SelectionStart -= 1
                    End If
                End If

            End If
        End If

        'Toggle the toolbar buttons
        ToggleButtons()
        rtfScript.Focus()


    End Sub
    ''' <summary>
    ''' AutoCompleteToken
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Token()
        Dim nBlockType As ItemType

        nBlockType = BlockType(rtfScript.SelectionStart, rtfScript, False)
        ' Delimiters are added only at a bare caret in plain text, never over a selection or
        ' inside a token or comment. The caret ends between them.
        If rtfScript.SelectionLength = 0 AndAlso nBlockType = ItemType.itPlainText Then
            rtfScript.SelectionColor = TokenColour
            rtfScript.SelectionFont = moFontTokenDelimiter
            rtfScript.SelectedText = DELIM_TOKEN_OPEN & DELIM_TOKEN_CLOSE
            rtfScript.SelectionStart -= 1
        End If

        'Toggle the toolbar buttons
        ToggleButtons()
        rtfScript.Focus()

    End Sub

    ''' <summary>
    ''' Enables a toolbar button to be enabled/disabled
    ''' </summary>
    ''' <param name="vbEnable">True for enabled</param>
    ''' <param name="vchkButton">The button to enable/disable</param>
    Private Sub EnableToolbarButton(ByVal vbEnable As Boolean, ByVal vchkButton As CheckBox)

        'Only want to reset the button's state if it is different to
        'the state required. This is because resetting the button
        'may trigger an associated click event, which we don't want.
        If vchkButton.Enabled <> vbEnable Then
            vchkButton.Enabled = vbEnable
        End If

    End Sub
    ''' <summary>
    ''' Pushes a toolbar button to be pushed/unpushed (checked/unchecked)
    ''' </summary>
    ''' <param name="vbEnable">True for pushed (checked) or false for not pushed (unchecked)</param>
    ''' <param name="vchkButton">The button to push/unpush (check/uncheck)</param>
    Private Sub PushToolbarButton(ByVal vbEnable As Boolean, ByVal vchkButton As CheckBox)

        'Only want to reset the button's state if it is different to
        'the state required. This is because resetting the button
        'may trigger an associated click event, which we don't want.
        If vchkButton.Checked <> vbEnable Then
            vchkButton.Checked = vbEnable
        End If

    End Sub

    ''' <summary>
    ''' Gives the correct form (not neccesarily from the
    ''' Collection) for the inputted collection of tokens.
    ''' </summary>
    ''' <remarks>
    ''' Uses DropDownForm to ensure that the form handed back is correct.
    ''' Attempts to match into the dropdown list using the operator
    ''' tokens of the passed collection. Assumes that the first item
    ''' of the collection will match an item in the top most
    ''' dropdown list of Forms (or Operators).
    ''' </remarks>
    Private Function poGetFormForTokenList(ByVal vcolTokens As Collection) As frmList
        ' Collection indexes start at 1, so this is the top-level list. With no tokens the
        ' top-level form is handed back as it is.
        Dim frmMatch As frmList = mcolForms.Item(1)
        Dim frmTemp As frmList
        Dim ctxListItem As DropDownItem
        Dim sToken As String
        Dim nTokenCount As Integer
        Dim nToken As Integer
        nTokenCount = vcolTokens.Count
        For nToken = 1 To nTokenCount
            sToken = CStr(vcolTokens.Item(nToken))
            frmMatch.MatchExact(sToken)
            ctxListItem = frmMatch.oCurrentItem()
            ' At the first token without an exact match the form is left matched on its start and
            ' the walk stops, so later tokens are ignored.
            If ctxListItem Is Nothing Then
                frmMatch.MatchStart(sToken)
                Exit For
            Else
                ' An item with no sub-items ends the walk, leaving the current form as the answer.
                If ctxListItem.SubItems Is Nothing Then
                    Exit For
                Else
                    frmMatch = oDropDownForm(ctxListItem.SubItems)
                End If
            End If
        Next
        'Hand back the form
        frmTemp = frmMatch
        poGetFormForTokenList = frmTemp

    End Function
    ''' <summary>
    ''' ShowDropDownList
    ''' </summary>
    ''' <remarks>
    ''' Has 3 sections:
    ''' 1. If the first token is a table then display a list of field names matching the initial token onwards,
    '''    otherwise:
    ''' 2. The outer token is matched to the top of the drop down
    ''' 3. Match each of the subtokens to the corresponding list
    ''' </remarks>
    Private Sub ShowDropDownListForCurrentCursorPos()

        'Result flag
        Dim bShowList As Boolean
        'Temporaries:
        Dim nDotPosition As Integer
        Dim fvrPositionInString As Boolean
        Dim nNextDotPosition As Integer
        Dim nSavePosition As Integer
        Dim sToken As String
        Dim oDropDownItem As DropDownItem

        'Get the current token or operator
        Dim colTokenBlocks As Collection = GetBlock(rtfScript.SelectionStart, rtfScript, True)
        Dim colDefaultToken As Collection = pcolDefaultTokenName(rtfScript, rtfScript.SelectionStart)
        Dim colOperator As Collection = psGetTokens(rtfScript)

        ' Don't try to offer DoEvents when the selection is actually inside the
        ' token already selected. This happens in some instances when deleting tokens.
        If Mid$(rtfScript.Text, colTokenBlocks.Item(1).StartPos + 1, 1) = "." _
            And rtfScript.SelectionStart > colTokenBlocks.Item(1).startpos Then
            ' Reached when the block starts with a dot before the caret. Without a default token
            ' name there is nothing to list.
            If colDefaultToken.Item(1) = "" Then Exit Sub
            'build collection of tokens that are not "complete"
            'the assumption is that the last item in each Collection 
            'is incomplete, for example '[' for BRACKET,
            '[Mygroup browse types],Field1 if named "fiel'
            'for COMPLETE
            'add default token
            Dim colToken As New Collection
            Dim sTemp As String
            For Each sTemp In colDefaultToken
                colToken.Add(sTemp)
            Next
            For Each sTemp In colOperator
                colToken.Add(sTemp)
            Next
            mfrmCurrent = poGetFormForTokenList(colToken)
            'Display the DDL (UserDefined or System default
            If mfrmCurrent.ItemCount > 0 Then
                nSavePosition = rtfScript.SelectionStart
                ' InStrRev gives the 1-based position of the last dot before the caret. As a
                ' 0-based SelectionStart that is just after the dot, so poGetPosition places the
                ' list at the start of the partial name. The caret is restored straight after.
                rtfScript.SelectionStart = InStrRev(rtfScript.Text, ".", rtfScript.SelectionStart)
                mfrmCurrent.Location = poGetPosition(mfrmCurrent)
                rtfScript.SelectionStart = nSavePosition
                'Add a full stop to the drop down forms if the text is "incomplete"
                If colDefaultToken.Item(1) <> "" And colOperator.Count = 0 Then
                    AddFullStopToDropDownList("")
                Else
                    'Remove the full stop from the form if necessary
                    RemoveFullStopFromDropDownList()
                End If
                pShowDropDownList()

            Else
                'No drop down available - do nothing

            End If
        Else


            'save the current position

            nSavePosition = rtfScript.SelectionStart
            'get the position after the open bracket
            nDotPosition = InStr(colTokenBlocks.Item(1).StartPos + 1, rtfScript.Text, ".")
            ' True only on the first pass, when the segment is matched against the top-level list.
            ' Later passes keep the previous dot in nNextDotPosition.
            fvrPositionInString = True

            While True

                'move on to the next dot after the first pass
                If Not fvrPositionInString Then
                    nNextDotPosition = nDotPosition
                    nDotPosition = InStr(nDotPosition + 1, rtfScript.Text, ".")
                End If

                ' No further dot inside the block means the segment runs to the block end. The
                ' caret is moved to that segment's start for placing the list.
                If nDotPosition = 0 Or nDotPosition > colTokenBlocks.Item(1).EndPos Then

                    If fvrPositionInString Then
                        sToken = Mid(rtfScript.Text,
                                     colTokenBlocks.Item(1).StartPos + 1,
                                     colTokenBlocks.Item(1).EndPos - colTokenBlocks.Item(1).StartPos - 1)
                        rtfScript.SelectionStart = colTokenBlocks.Item(1).StartPos
                    Else
                        sToken = Mid(rtfScript.Text,
                            nNextDotPosition + 1,
                            colTokenBlocks.Item(1).EndPos - nNextDotPosition - 1)
                        rtfScript.SelectionStart = nNextDotPosition
                    End If
                Else

                    sToken = sGetToken(rtfScript, False, nDotPosition - 1)
                End If

                'If the first token - start at the top
                If fvrPositionInString Then
                    'Match the first token to the top level list

                    mfrmCurrent = mcolForms.Item(1)
                    mfrmCurrent.MatchStart(sToken)
                    mbTopListVisible = True
                Else
                    oDropDownItem = mfrmCurrent.oCurrentItem
                    If oDropDownItem IsNot Nothing Then
                        If oDropDownItem.SubItems IsNot Nothing Then
                            mfrmCurrent = oDropDownForm(oDropDownItem.SubItems)
                            mfrmCurrent.MatchStart(sToken)
                            mbTopListVisible = False
                        Else
                            'Exact match token to next level
                            bShowList = True
                            ' An item without sub-items means the match is complete, so bShowList
                            ' is set, which keeps the list below from being shown.
                            Exit While
                        End If
                    Else
                        'Failed to match Token exactly - exiting
                        Exit While

                    End If
                End If


                ' nDotPosition is 0 only for the last segment, which ends the loop after it is
                ' matched.
                If nDotPosition Then
                    ' Segments wholly before the caret must match exactly. The segment holding the
                    ' caret is matched only by its start.
                    If nSavePosition >= nDotPosition Then
                        mfrmCurrent.MatchExact(sToken)

                        If Not mfrmCurrent.ItemSelected Then

                            'Failed to match to next level - exiting
                            bShowList = True
                            ' Setting bShowList here also keeps the list below from being shown.
                            Exit While
                        End If
                    End If
                Else
                    Exit While
                End If

                ' A dot past the caret means the caret's segment has been matched. The caret is
                ' moved to that segment's start so the list is placed there.
                If nDotPosition > nSavePosition Then
                    If fvrPositionInString Then
                        rtfScript.SelectionStart = colTokenBlocks.Item(1).StartPos
                    Else
                        rtfScript.SelectionStart = nNextDotPosition

                    End If
                    Exit While

                End If

                fvrPositionInString = False
            End While

            If Not bShowList Then
                If mfrmCurrent.TreeView1.Nodes.Count > 0 Then
                    mfrmCurrent.Location = poGetPosition(mfrmCurrent)
                    ' Unlike the dotted case above, one operator token still allows the full stop.
                    If colDefaultToken.Item(1) <> "" And colOperator.Count <= 1 Then
                        AddFullStopToDropDownList("")
                    Else
                        'Remove the full stop from the form if necessary
                        RemoveFullStopFromDropDownList()
                    End If
                    pShowDropDownList()
                Else
                    ' An empty list leaves both visibility flags cleared.
                    mbFormVisible = False
                    mbTopListVisible = False
                End If
            End If
            ' Restores the caret that was moved for positioning the list.
            rtfScript.SelectionStart = nSavePosition


        End If

    End Sub

#End Region




    Private Function SelectionMovable(ByVal voRTF As RichTextBox) As Boolean
        Dim bResult As Boolean
        Dim colBlocks As Collection
        Dim nEnd As Integer
        Dim nStart As Integer
        Dim nSelLen As Integer
        Dim nOpenCount As Integer
        Dim nCloseCount As Integer
        Dim nBraceDiff As Integer
        Dim nBraceDiffTotal As Integer
        Dim nSelectionStart As Integer
        Dim nSelectionLength As Integer
        Dim nStartType As ItemType
        Dim nEndType As ItemType

        'Simply store the start and length of the selection
        'in a temp var, so that the property of these values
        'on the RTF box is not repeatedly called, which is
        'quite slow
        nSelectionStart = voRTF.SelectionStart
        nSelectionLength = voRTF.SelectionLength

        'If the selection start and length have remained the same
        'then we are obviously still on the same selected text block,
        'so there is no need to do all the processing on this block again;
        'We can just pass back the previously calculated boolean stored in
        'the SelectionMovable module variable - this decreases the
        'processing needed by the control significantly
        If nSelectionStart = mnSelectionStart And _
           nSelectionLength = mnSelectionLength Then
            ' Every branch below stores the start and length, so a repeat call for the same
            ' selection returns mbSelectionMovable without working it out again.
            bResult = mbSelectionMovable
        Else

            'use temp start and end variables as a work around
            nStart = voRTF.SelectionStart + 1
            nEnd = voRTF.SelectionStart + voRTF.SelectionLength - 1
            nStartType = BlockType(voRTF.SelectionStart, voRTF, False)
            nEndType = BlockType(voRTF.SelectionStart + voRTF.SelectionLength, voRTF, False)

            ' Delimiter checks are needed only when either end of the selection lies outside plain
            ' text.
            If nStartType <> ItemType.itPlainText Or _
               nEndType <> ItemType.itPlainText Then
                'Check whether any delimiters, comment delimiters or
                'token delimiters are in the selection
                If ContainsDelimsOrTokenBrackets(voRTF.SelectedText) Then
                    colBlocks = GetBlock(voRTF.SelectionStart + 1, voRTF, False)
                    ' Only a single block that the selection covers exactly, from its first to its
                    ' last character, counts as movable.
                    If colBlocks.Count = 1 And voRTF.SelectionStart + 1 = colBlocks.Item(1).startpos And _
                    voRTF.SelectionStart + voRTF.SelectionLength = colBlocks.Item(colBlocks.Count).endpos Then
                        bResult = True
                        mbSelectionMovable = True
                        'Save the original start and length values
                        'in the module vars
                        mnSelectionStart = nSelectionStart
                        mnSelectionLength = nSelectionLength
                    Else
                        bResult = False
                        mbSelectionMovable = False
                        'Save the original start and length values
                        'in the module vars
                        mnSelectionStart = nSelectionStart
                        mnSelectionLength = nSelectionLength
                    End If
                Else
                    bResult = True
                    mbSelectionMovable = True
                    'Save the original start and length values
                    'in the module vars
                    mnSelectionStart = nSelectionStart
                    mnSelectionLength = nSelectionLength
                End If
            Else
                ' Despite their names, nSelLen holds the position of the first BRACKET_OPEN and
                ' nOpenCount the first BRACKET_CLOSE (0 when absent). The selection is refused
                ' when the first close comes before the first open, or an open has no close. For
                ' example, ")(" gives 1 < 2 and "(" gives 0 < 1, while "()" goes on to the count
                ' check.
                nSelLen = InStr(1, voRTF.SelectedText, BRACKET_OPEN)
                nOpenCount = InStr(1, voRTF.SelectedText, BRACKET_CLOSE)

                If nOpenCount < nSelLen Then
                    bResult = False
                    mbSelectionMovable = False
                    'Save the original start and length values
                    'in the module vars
                    mnSelectionStart = nSelectionStart
                    mnSelectionLength = nSelectionLength
                Else
                    ' Names are swapped again: nCloseCount takes the BRACKET_OPEN figure and
                    ' nOpenCount the BRACKET_CLOSE one. The selection is movable only when the
                    ' difference at its start equals the difference just past its end.
                    nCloseCount = CharCount(voRTF, BRACKET_OPEN, voRTF.SelectionStart + 1)
                    nOpenCount = CharCount(voRTF, BRACKET_CLOSE, voRTF.SelectionStart + 1)

                    nBraceDiff = nOpenCount - nCloseCount

                    nCloseCount = CharCount(voRTF, BRACKET_OPEN, voRTF.SelectionStart _
                                                              + voRTF.SelectionLength + 1)
                    nOpenCount = CharCount(voRTF, BRACKET_CLOSE, voRTF.SelectionStart _
                                                              + voRTF.SelectionLength + 1)
                    nBraceDiffTotal = nOpenCount - nCloseCount

                    If nBraceDiff = nBraceDiffTotal Then
                        bResult = True
                        mbSelectionMovable = True
                        'Save the original start and length values
                        'in the module vars
                        mnSelectionStart = nSelectionStart
                        mnSelectionLength = nSelectionLength
                    Else
                        bResult = False
                        mbSelectionMovable = False
                        'Save the original start and length values
                        'in the module vars
                        mnSelectionStart = nSelectionStart
                        mnSelectionLength = nSelectionLength
                    End If
                End If
            End If
        End If

        SelectionMovable = bResult
    End Function

End Class
