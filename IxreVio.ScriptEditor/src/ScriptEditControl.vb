Option Compare Text
Option Explicit On
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text
Imports System.Threading.Thread
Imports System.Xml
Imports System.Runtime.InteropServices

Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

    'Events passed back to the parent forum

    'flag sent when the contents of the scripting control have been updated
    Public Event ContentsChanged As ContentsChangedEventHandler
    'A key has been pressed
    Public Event KeyPressed As KeyPressedEventHandler
    'A mouse click has occured on a token or comment
    Public Event MouseClicked As MouseClickedEventHandler
    'There has been an attempt to cut a comment/token open/close delimiter
    Public Event IllegalCutCopyAttempted As IllegalCutCopyAttemptedEventHandler

    'The open and close delimiters for tokens
    Private DELIM_COMMENT_OPEN As Char
    Private DELIM_COMMENT_CLOSE As Char
    Private DELIM_TOKEN_OPEN As Char
    Private DELIM_TOKEN_CLOSE As Char
    Private BRACKET_OPEN As Char
    Private BRACKET_CLOSE As Char


    Private moFontTokenDelimiter As New Font(New FontFamily("Courier New"), 8, FontStyle.Regular)
    Private moFontTokenDelimiterHighlighted As New Font(New FontFamily("Courier New"), 8, FontStyle.Underline)
    Private moFontCommentDelimiter As New Font(New FontFamily("Courier New"), 8, FontStyle.Regular)
    Private moFontBracket As New Font(New FontFamily("Courier New"), 10, FontStyle.Regular)
    Private moFontBracketHighlighted As New Font(New FontFamily("Courier New"), 10, FontStyle.Underline)

    Private moDropDowns As DropDownItems
    Private mfrmCurrent As frmList
    Private mcolForms As Collection
    Private mcolItemsWithSub As New Collection

    'flags to see whether the form or top level drop down is visible
    Private mbFormVisible As Boolean
    Private mbTopListVisible As Boolean

    'Collection containing a list of commands that are highlighted
    Private mcolHighlightedBlock As Collection

    Private mbSingleLine As Boolean

    'form level copy of the selection start
    Private mnSelectionStart As Integer
    'form level copy of the selection length
    Private mnSelectionLength As Integer

    'Flag to determine whether to cancel key press event
    Private mbCancelKey As Boolean

    'Flag to determine whether to ignore the full stop
    Private mbIgnoreFullStop As Boolean

    'Flag to say whether to don't toggle a highlighted pasteClipboardItem
    Private mbDontToggle As Boolean

    'flag to say if the selected range can be moved
    Private mbSelectionMovable As Boolean

    'Node that has been clicked and, therefore, should be highighted
    Private msHighlightNode As String
    'XML node containing the document definition or null if none given
    Private moDisplayXML As XmlNode

    'Collection of all expressions that have expError markers
    Private mcolMarkers As New Collection


    'Colours used to display the tokens, comments and unhighlighted pasteClipboardItem
    Private TokenColour As Color = Color.Blue
    Private CommentColour As Color = Color.DarkGray
    Private PlainTextColour As Color = Color.Black
    Private BuiltInColour As Color = Color.Fuchsia
    Private TokenHighlightedColour As Color = Color.ForestGreen

    'Undo object
    Private RTFSnapshot As RTFUndo
    Private mcolUndo As New Collection
    Private mcolRedo As New Collection

    'Collection of built in functions
    Private mcolBuiltInList As New BuiltInFunctions

    'Search object
    Private SearchRTF As Search

    ''' <summary>
    ''' Cut and copy are permitted until this flag is cleared.
    ''' </summary>
    Private mbCutCopyAllowed As Boolean = True

    'Used to select/unselect the highlighted block
    Private mbSelStart As Integer
    Private mbSelLength As Integer

    Private mbHighlightBlock As Boolean

    Private Declare Auto Function GetScrollInfo Lib "user32" _
            (ByVal hwnd As Integer, ByVal n As Integer, _
            ByRef lpScrollInfo As SCROLLINFO) As Integer

    Private Declare Auto Function SetScrollInfo Lib "user32" _
            (ByVal hwnd As Integer, ByVal n As Integer, _
            ByRef lpScrollInfo As SCROLLINFO, _
            ByVal fReDraw As Short) As Integer

    Private Declare Auto Function SendMessage Lib "user32" _
            (ByVal hwnd As Integer, ByVal wMsg As Integer, _
            ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Sub Sleep Lib "kernel32" _
    Alias "Sleep" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' SIF_RANGE asks GetScrollInfo/SetScrollInfo for the minimum and maximum of the range only.
    ''' </summary>
    Private Const SIF_RANGE As Integer = &H1
    ''' <summary>
    ''' SB_VERT selects the vertical scroll bar of the window.
    ''' </summary>
    Private Const SB_VERT As Integer = &H1
    ''' <summary>
    ''' WM_VSCROLL with SB_THUMBPOSITION scrolls the text itself; SetScrollInfo moves only the bar.
    ''' </summary>
    Private Const WM_VSCROLL As Integer = &H115
    Private Const SB_THUMBPOSITION As Integer = 4

    ' Identifies formatted nodes in the XML structure
    Private mbMarkAllNodes As Boolean = False
    Friend WithEvents cmdDebugXML As System.Windows.Forms.Button

#Region " Windows Form Designer generated code "
#Region "New Method for Mono"
    ''' <summary>
    ''' This overload only builds the sub-item index. It does not call InitializeComponent, set the
    ''' delimiters or create the search object.
    ''' </summary>
    Public Sub New(ByVal voItems As DropDownItems)
        Call pInitItemsWithSub(voItems)
    End Sub

    Private Sub pInitItemsWithSub(ByVal voItems As DropDownItems)
        ' Replaces the collection from the field initializer, so a repeated call starts from
        ' empty.
        mcolItemsWithSub = New Collection
        Call pInitItemsWithSubInt("", voItems)
    End Sub

    ''' <summary>
    ''' Walks the item tree recursively and records only items that have sub-items, keyed by their
    ''' dotted path. For example, item "A" with sub-item "B", which itself has sub-item "C", gives
    ''' the keys "A" and "A.B"; "C" is a leaf and is skipped.
    ''' </summary>
    Private Sub pInitItemsWithSubInt(ByVal vsPrefix As String, ByVal voItems As DropDownItems)
        Dim oItem As DropDownItem
        For Each oItem In voItems
            If oItem.SubItems.Count > 0 Then
                ' Key and value are the same path. A duplicate path makes Collection.Add throw,
                ' and Collection keys are compared without regard to case.
                mcolItemsWithSub.Add(vsPrefix & oItem.sText, vsPrefix & oItem.sText)
                Call pInitItemsWithSubInt(vsPrefix & oItem.sText & ".", oItem.SubItems)
            End If
        Next
    End Sub

#End Region

    ' Method to create "unusual" characters, that is, ones which are multibyte
    '   These characters, to be acceptable in the RTF format, must have the
    '   form \ud ddd?    where "ddd" is the decimal code for the character
    Private Function pcGetChar(varyUnicodeBytes() As Byte) As Char
        ' Placeholder buffer for exactly one character; the decoder overwrites element 0.
        Dim lpUnicodeBytes As Char() = New [Char](0) {"x"c}
        Dim uEncoding As Encoding = Encoding.Unicode
        ' Encoding.Unicode is little-endian UTF-16, so the first byte is the low byte. Exactly two
        ' bytes are read: extra bytes are ignored, and fewer than two throws.
        uEncoding.GetDecoder().GetChars(varyUnicodeBytes, 0, 2, lpUnicodeBytes, 0)
        pcGetChar = lpUnicodeBytes(0)
    End Function

    Private Sub pInitUniCodeChars()

        ' The delimiters are filled in here rather than declared as constants. Until this runs
        ' they hold Char 0, so any comparison made before it sees that value.
        DELIM_COMMENT_OPEN = pcGetChar(New Byte() {230, 37})
        DELIM_COMMENT_CLOSE = pcGetChar(New Byte() {34, 32})

        DELIM_TOKEN_OPEN = pcGetChar(New Byte() {171, 37})
        DELIM_TOKEN_CLOSE = pcGetChar(New Byte() {170, 37})

        BRACKET_OPEN = pcGetChar(New Byte() {57, 32})
        BRACKET_CLOSE = pcGetChar(New Byte() {58, 32})

    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyBase.Font = Font

        ' Must run before anything reads the delimiter or bracket fields.
        Call pInitUniCodeChars()

        ' Created last, after InitializeComponent and the delimiter set-up, and given this
        ' control.
        SearchRTF = New Search(Me)

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Contained components are released only on an explicit dispose, not during
            ' finalization.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            Call pDisposeFont(moFontTokenDelimiter)
            Call pDisposeFont(moFontTokenDelimiterHighlighted)
            Call pDisposeFont(moFontCommentDelimiter)
            Call pDisposeFont(moFontBracket)
            Call pDisposeFont(moFontBracketHighlighted)
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Releases a font and the font family it was created with.
    Private Sub pDisposeFont(ByVal voFont As Font)
        If voFont Is Nothing Then Exit Sub
        Dim oFamily As FontFamily = voFont.FontFamily
        voFont.Dispose()
        If Not (oFamily Is Nothing) Then
            oFamily.Dispose()
        End If
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rtfScript As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRightClickToken As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRightClickComment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRightClickBrackets As System.Windows.Forms.MenuItem
    Friend WithEvents chkToken1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkComment1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBrackets1 As System.Windows.Forms.CheckBox
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents imlButtons As System.Windows.Forms.ImageList
    Friend WithEvents Undo As System.Windows.Forms.Button
    Friend WithEvents Redo As System.Windows.Forms.Button
    Friend WithEvents Cut As System.Windows.Forms.Button
    Friend WithEvents Copy As System.Windows.Forms.Button
    Friend WithEvents Paste As System.Windows.Forms.Button
    Friend WithEvents Search As System.Windows.Forms.Button
    Friend WithEvents toolButton As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuRightClickCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRightClickCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRightClickPaste As System.Windows.Forms.MenuItem
    Friend WithEvents Highlight As System.Windows.Forms.Button
    Friend WithEvents mnuRightClickHighlight As System.Windows.Forms.MenuItem

#End Region

End Class
