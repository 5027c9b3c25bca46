Option Compare Text
Option Strict On
Option Explicit On

Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    'Class for defining nodes and storing their start and length for linkage between
    'document and source.
    Private Class NodeMarker

        Private mnStart As Integer
        Private mnEnd As Integer
        Private moNode As System.Xml.XmlNode

        'Sets this node's values.
        Public Sub New(ByVal vnStart As Integer, ByVal vnEnd As Integer, _
                Optional ByVal voNode As System.Xml.XmlNode = Nothing)
            mnStart = vnStart
            mnEnd = vnEnd
            moNode = voNode
        End Sub

        'Gets the node length.
        Public ReadOnly Property nLength() As Integer
            Get
                ' The length is end minus start, e.g. start 10 and end 25 give 15.
                nLength = nEnd - nStart
            End Get
        End Property

        'Gets the node start position in the RTF.
        Public ReadOnly Property nStart() As Integer
            Get
                nStart = mnStart
            End Get
        End Property

        'Gets the node end position in the RTF.
        Public ReadOnly Property nEnd() As Integer
            Get
                nEnd = mnEnd
            End Get
        End Property

        'Gets the document node pointer.
        Public ReadOnly Property oNode() As System.Xml.XmlNode
            Get
                oNode = moNode
            End Get
        End Property
    End Class

    'Class for defining undo buffer storage as the RTF text and selection information, 
    'so undos can select previously slected text.
    Private Class RTFUndo
        Private RTFText As String
        Private SelStart As Integer
        Private SelLength As Integer
        Private colHighlightedBlock As Collection

        'Creates and populates a new undo record.
        Public Sub New(ByVal voRTF As RichTextBox, ByVal voHighlightedBlock As Collection)
            ' The whole RTF is stored, so each record holds a full copy of the text and
            ' formatting.
            RTFText = sMonoRtf(voRTF.Rtf, voRTF.Text)
            SelStart = voRTF.SelectionStart
            SelLength = voRTF.SelectionLength
            ' The record holds the collection passed in, not a copy. Later changes to that
            ' collection show in this record.
            colHighlightedBlock = voHighlightedBlock
        End Sub

        'Gets the undo RTF.
        Public ReadOnly Property RTF() As String
            Get
                RTF = RTFText
            End Get
        End Property

        'Gets the RTF selection start.
        Public ReadOnly Property SelectionStart() As String
            Get
                ' The stored Integer is returned as text, e.g. 12 comes back as "12", so callers
                ' must convert it before using it as a position.
                SelectionStart = CStr(SelStart)
            End Get
        End Property

        'Gets the RTF selection length.
        Public ReadOnly Property SelectionLength() As String
            Get
                ' This is also returned as text, like SelectionStart.
                SelectionLength = CStr(SelLength)
            End Get
        End Property

        'Gets the higlighted block collection.
        Public ReadOnly Property HighlightedBlock() As Collection
            Get
                HighlightedBlock = colHighlightedBlock
            End Get
        End Property
    End Class

    'Enum for delimeters.
    Private Enum DelimiterType
        ''' <summary>
        ''' These explicit values keep each kind fixed if members are reordered.
        ''' </summary>
        CommentOpen = 0
        CommentClose = 1
        TokenOpen = 2
        TokenClose = 3
    End Enum

    'Enum for keeping track of toggle states.
    Private Enum Toggles
        ''' <summary>
        ''' These explicit values keep each toggle fixed if members are reordered.
        ''' </summary>
        Token = 0
        Brackets = 1
        Comments = 2
    End Enum

    'Scroll bar info
    Private Structure SCROLLINFO
        ''' <summary>
        ''' The field order and Integer widths follow the Win32 SCROLLINFO layout. Reordering the
        ''' fields would change what an API call reads.
        ''' </summary>
        Public cbSize As Integer
        Public fMask As Integer
        Public nMin As Integer
        Public nMax As Integer
        Public nPage As Integer
        Public nPos As Integer
        Public nTrackPos As Integer
    End Structure
#End Region 'Declarations

#Region "VB.NET UserControl Declarations"
#End Region 'VB.NET UserControl Declarations

#Region "Constants"
    'Constants for defining the start delimmiter for block comments, e.g., /*.
    'Constants for defining the end delimmiter for block comments, e.g., */.
    'Constants for defining the start delimmiter for block tokens, e.g., {.
    'Constants for defining the end delimmiter for block tokens, e.g., }.
    'Constants for defining the start delimmiter for matching brackets, e.g., {.
    'Constants for defining the end delimmiter for matching brackets, e.g., }.
#End Region 'Constants

#Region "Private Members"
    'The collection of forms used by the control.
    'The collection used to track what text has been highlighted and it's color, if applicable.
#End Region 'Private Members

#Region "Friend form variables"
    'The parent form.
    'The Parent MDI Form.
#End Region 'Friend form variables

#Region "Event Handlers"
    'Delegate for the IllegalCutCopyAttempted event.
    Public Delegate Sub IllegalCutCopyAttemptedEventHandler()

    'Delegate for the MouseClicked event.
    Public Delegate Sub MouseClickedEventHandler()

    'Delegate for the KeyPressed event.
    Public Delegate Sub KeyPressedEventHandler()

    'Delegate for the ContentsChanged event.
    Public Delegate Sub ContentsChangedEventHandler(ByVal sender As Control, ByVal e As System.EventArgs)
#End Region 'Event Handlers

#Region "Delimeter Functions"
    'Returns whether the specified string is or contains delimiters.
    Private Function ContainsDelimsOrTokenBrackets( _
            ByVal vsString As String) As Boolean
        ' InStr returns 0 when the character is absent, so the result is True if any one of the
        ' six characters appears. With Option Compare Text, a letter delimiter would match in
        ' either case.
        If InStr(1, vsString, CStr(DELIM_COMMENT_OPEN)) = 0 And _
                InStr(1, vsString, CStr(DELIM_COMMENT_CLOSE)) = 0 And _
                InStr(1, vsString, CStr(DELIM_TOKEN_OPEN)) = 0 And _
                InStr(1, vsString, CStr(DELIM_TOKEN_CLOSE)) = 0 And _
                InStr(1, vsString, CStr(BRACKET_OPEN)) = 0 And _
                InStr(1, vsString, CStr(BRACKET_CLOSE)) = 0 Then
            ContainsDelimsOrTokenBrackets = False
        Else
            ContainsDelimsOrTokenBrackets = True
        End If
    End Function

    'Returns whether the specified string is (or contains) comment delimiters.
    Private Function ContainsCommentDelims( _
            ByVal vsString As String) As Boolean
        ' Only the two comment characters are tested here; token and bracket characters do not
        ' count.
        If InStr(1, vsString, CStr(DELIM_COMMENT_OPEN)) = 0 And _
                InStr(1, vsString, CStr(DELIM_COMMENT_CLOSE)) = 0 Then
            ContainsCommentDelims = False
        Else
            ContainsCommentDelims = True
        End If
    End Function

    'Returns the current bracket delimiter.
    Public ReadOnly Property OpenBracket() As String
        Get
            ' The Char is returned as a one-character String.
            OpenBracket = CStr(BRACKET_OPEN)
        End Get
    End Property

    'Returns the close ("}") delimiter.
    Public ReadOnly Property CloseBracket() As String
        Get
            CloseBracket = CStr(BRACKET_CLOSE)
        End Get
    End Property
#End Region 'Delimeter Functions

#Region "Text Formatting and Control"
    'Clicking the Cut menu item calls the Cut button's click event.
    Private Sub mnuRightClickCut_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles mnuRightClickCut.Click
        ' Exceptions are reported through ShowError rather than escaping the menu event.
        Try
            Cut_Click(sender, e)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    'Clicking the Copy menu item calls the Copy button's click event.
    Private Sub mnuRightClickCopy_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles mnuRightClickCopy.Click
        Try
            Copy_Click(sender, e)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub


    'Clicking the Paste menu Item calls the paste routine.
    Private Sub mnuRightClickPaste_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles mnuRightClickPaste.Click
        Try
            PasteData()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    'This procedure gets the Parent Form and its owner, the MDI parent.
    Private Sub pGetParentForm(Optional ByVal voForm As Form = Nothing)
        ' Errors are skipped. If FindForm returns Nothing, the MdiParent read fails and
        ' mfrmMDIParent stays Nothing. If mcolForms is Nothing or empty, the Owner assignment is
        ' skipped.
        On Error Resume Next
        'Get the parent form.
        mfrmParent = Me.FindForm()
        'Set to nothing to remove ambiguity of MDIparent assignment
        mfrmMDIParent = Nothing
        ' This is Nothing when the parent form is not an MDI child.
        mfrmMDIParent = mfrmParent.MdiParent

        'Set parent for optionally passed in form.
        If voForm IsNot Nothing Then
            ' Owning the form to the parent keeps it tied to that form rather than standing alone.
            voForm.Owner = mfrmParent
        End If

        'Set parent for UserName form.
        CType(mcolForms.Item(1), Form).Owner = mfrmParent
    End Sub

    'Deactivates the form or any other form objects in our case, our MDIChild form object.
    Private Sub mfrmParent_Deactivate(ByVal sender As Object, _
            ByVal e As System.EventArgs) _
            Handles mfrmParent.Deactivate, mfrmParent.Closed, _
            mfrmParent.LocationChanged, mfrmMDIParent.LocationChanged, _
            mfrmMDIParent.Deactivate, mfrmMDIParent.MdiChildActivate
        ' This runs on moves, deactivation, closing and MDI child changes of either form. Errors
        ' are skipped so hiding helper forms never raises from these events.
        On Error Resume Next
        'Hide any visible objects.
        pHideVisibleForm()
    End Sub
    '*Allow Multiple CTRL-V (now accounts for combiantion of Paste or Data on the Clipboard.
    '    Specifically - account for Paste to text editor, copy to word, then paste back in.*)
    Private Sub Paste_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Paste.EnabledChanged
        ' When copying is forbidden, any attempt to enable Paste is undone here. Setting Enabled
        ' back to False raises this event again, but Paste is then disabled, so the handler does
        ' not loop.
        If CutCopyAllowed = False Then
            If Paste.Enabled = True Then
                Paste.Enabled = False
            End If
        End If
    End Sub

    'Handles highlighting buttone clicks
    Private Sub Highlight_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles Highlight.Click
        Try
            HighlightClick()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    'Handles highlighting menu item clicks
    Private Sub mnuRightClickHighlight_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles mnuRightClickHighlight.Click
        Try
            HighlightClick()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    'Click handler for highlight buttons.
    Private Sub HighlightClick()
        ' If a block is already highlighted, a click removes that highlight. Otherwise the block
        ' at the caret is highlighted.
        If mcolHighlightedBlock IsNot Nothing Then
            SelectHighlightedBlock(rtfScript)
            HighlightBlock(False, mcolHighlightedBlock, Nothing)
        Else
            'No highlighted text removal - highlight the current block.
            Dim colCurrentBlock As Collection = _
                    GetBlock(rtfScript.SelectionStart, rtfScript, False)
            HighlightBlock(True, colCurrentBlock, Nothing)
        End If
    End Sub
#End Region 'TEXT FORMATTING AND CONTROL

#Region "VB.NET Wizard-Generated Code"
#End Region 'VB.NET Wizard-Generated Code
End Class
