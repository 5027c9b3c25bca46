' Builds a script editor control from a button toolbar and a rich text box, and exposes properties
' that mostly forward to that text box. Node highlighting reads NodeMarker entries (start, length,
' node) from mcolMarkers, either by scanning for a node object or by key lookup. The oText setter
' renders an XML node into the text and resets mcolMarkers in read-only mode. GetBlock classifies
' a caret position with BlockType, then searches back and forward for delimiters; for a token with
' an argument list it calls lCloseBracket to match nested brackets. Option Compare Text makes
' plain string comparisons case-insensitive.
Option Compare Text
Option Explicit On 
Imports System.Drawing.Font
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Xml

Imports Microsoft.Win32

Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

#Region "Windows design - error catching - windows design definitions"


#Region "Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ScriptEditControl))
        Me.imlButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdDebugXML = New System.Windows.Forms.Button
        Me.Highlight = New System.Windows.Forms.Button
        Me.Search = New System.Windows.Forms.Button
        Me.Paste = New System.Windows.Forms.Button
        Me.Copy = New System.Windows.Forms.Button
        Me.Cut = New System.Windows.Forms.Button
        Me.Redo = New System.Windows.Forms.Button
        Me.Undo = New System.Windows.Forms.Button
        Me.chkComment1 = New System.Windows.Forms.CheckBox
        Me.chkBrackets1 = New System.Windows.Forms.CheckBox
        Me.chkToken1 = New System.Windows.Forms.CheckBox
        Me.rtfScript = New System.Windows.Forms.RichTextBox
        Me.mnuRightClick = New System.Windows.Forms.ContextMenu
        Me.mnuRightClickToken = New System.Windows.Forms.MenuItem
        Me.mnuRightClickBrackets = New System.Windows.Forms.MenuItem
        Me.mnuRightClickComment = New System.Windows.Forms.MenuItem
        Me.mnuRightClickCut = New System.Windows.Forms.MenuItem
        Me.mnuRightClickCopy = New System.Windows.Forms.MenuItem
        Me.mnuRightClickPaste = New System.Windows.Forms.MenuItem
        Me.mnuRightClickHighlight = New System.Windows.Forms.MenuItem
        Me.toolButton = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlButtons
        '
        Me.imlButtons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlButtons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlButtons.ImageStream = CType(resources.GetObject("imlButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlButtons.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdDebugXML, Me.Highlight, Me.Search, Me.Paste, Me.Copy, Me.Cut, Me.Redo, Me.Undo, Me.chkComment1, Me.chkBrackets1, Me.chkToken1})
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(384, 20)
        Me.pnlButtons.TabIndex = 0
        '
        'cmdDebugXML
        '
        Me.cmdDebugXML.Location = New System.Drawing.Point(244, 0)
        Me.cmdDebugXML.Name = "cmdDebugXML"
        Me.cmdDebugXML.Size = New System.Drawing.Size(24, 20)
        Me.cmdDebugXML.TabIndex = 11
        Me.cmdDebugXML.Text = "XML"
        Me.toolButton.SetToolTip(Me.cmdDebugXML, "Debug only: Copy XML representation to clipboard")
        Me.cmdDebugXML.Visible = False
        '
        'Highlight
        '
        Me.Highlight.Enabled = False
        Me.Highlight.Image = CType(resources.GetObject("Highlight.Image"), System.Drawing.Bitmap)
        Me.Highlight.Location = New System.Drawing.Point(216, 0)
        Me.Highlight.Name = "Highlight"
        Me.Highlight.Size = New System.Drawing.Size(24, 20)
        Me.Highlight.TabIndex = 10
        '
        'Search
        '
        Me.Search.Image = CType(resources.GetObject("Search.Image"), System.Drawing.Bitmap)
        Me.Search.Location = New System.Drawing.Point(144, 0)
        Me.Search.Name = "Search"
        Me.Search.Size = New System.Drawing.Size(24, 20)
        Me.Search.TabIndex = 7
        '
        'Paste
        '
        Me.Paste.Enabled = False
        Me.Paste.Image = CType(resources.GetObject("Paste.Image"), System.Drawing.Bitmap)
        Me.Paste.Location = New System.Drawing.Point(120, 0)
        Me.Paste.Name = "Paste"
        Me.Paste.Size = New System.Drawing.Size(24, 20)
        Me.Paste.TabIndex = 6
        '
        'Copy
        '
        Me.Copy.Enabled = False
        Me.Copy.Image = CType(resources.GetObject("Copy.Image"), System.Drawing.Bitmap)
        Me.Copy.Location = New System.Drawing.Point(96, 0)
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(24, 20)
        Me.Copy.TabIndex = 5
        '
        'Cut
        '
        Me.Cut.Enabled = False
        Me.Cut.Image = CType(resources.GetObject("Cut.Image"), System.Drawing.Bitmap)
        Me.Cut.Location = New System.Drawing.Point(72, 0)
        Me.Cut.Name = "Cut"
        Me.Cut.Size = New System.Drawing.Size(24, 20)
        Me.Cut.TabIndex = 4
        '
        'Redo
        '
        Me.Redo.Enabled = False
        Me.Redo.Image = CType(resources.GetObject("Redo.Image"), System.Drawing.Bitmap)
        Me.Redo.Location = New System.Drawing.Point(192, 0)
        Me.Redo.Name = "Redo"
        Me.Redo.Size = New System.Drawing.Size(24, 20)
        Me.Redo.TabIndex = 9
        '
        'Undo
        '
        Me.Undo.Enabled = False
        Me.Undo.Image = CType(resources.GetObject("Undo.Image"), System.Drawing.Bitmap)
        Me.Undo.Location = New System.Drawing.Point(168, 0)
        Me.Undo.Name = "Undo"
        Me.Undo.Size = New System.Drawing.Size(24, 20)
        Me.Undo.TabIndex = 8
        '
        'chkComment1
        '
        Me.chkComment1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkComment1.AutoCheck = False
        Me.chkComment1.Image = CType(resources.GetObject("chkComment1.Image"), System.Drawing.Bitmap)
        Me.chkComment1.Location = New System.Drawing.Point(48, 0)
        Me.chkComment1.Name = "chkComment1"
        Me.chkComment1.Size = New System.Drawing.Size(24, 20)
        Me.chkComment1.TabIndex = 3
        '
        'chkBrackets1
        '
        Me.chkBrackets1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBrackets1.AutoCheck = False
        Me.chkBrackets1.Image = CType(resources.GetObject("chkBrackets1.Image"), System.Drawing.Bitmap)
        Me.chkBrackets1.Location = New System.Drawing.Point(24, 0)
        Me.chkBrackets1.Name = "chkBrackets1"
        Me.chkBrackets1.Size = New System.Drawing.Size(24, 20)
        Me.chkBrackets1.TabIndex = 2
        '
        'chkToken1
        '
        Me.chkToken1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkToken1.AutoCheck = False
        Me.chkToken1.Image = CType(resources.GetObject("chkToken1.Image"), System.Drawing.Bitmap)
        Me.chkToken1.Name = "chkToken1"
        Me.chkToken1.Size = New System.Drawing.Size(24, 20)
        Me.chkToken1.TabIndex = 1
        '
        'rtfScript
        '
        Me.rtfScript.AcceptsTab = True
        Me.rtfScript.ContextMenu = Me.mnuRightClick
        Me.rtfScript.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfScript.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfScript.HideSelection = False
        Me.rtfScript.Location = New System.Drawing.Point(0, 20)
        Me.rtfScript.Name = "rtfScript"
        Me.rtfScript.Size = New System.Drawing.Size(384, 296)
        Me.rtfScript.TabIndex = 1
        Me.rtfScript.Text = ""
        '
        'mnuRightClick
        '
        Me.mnuRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRightClickToken, Me.mnuRightClickBrackets, Me.mnuRightClickComment, Me.mnuRightClickCut, Me.mnuRightClickCopy, Me.mnuRightClickPaste, Me.mnuRightClickHighlight})
        '
        'mnuRightClickToken
        '
        Me.mnuRightClickToken.Index = 0
        Me.mnuRightClickToken.Text = "&Insert Token"
        '
        'mnuRightClickBrackets
        '
        Me.mnuRightClickBrackets.Index = 1
        Me.mnuRightClickBrackets.Text = "&Insert Brackets"
        '
        'mnuRightClickComment
        '
        Me.mnuRightClickComment.Index = 2
        Me.mnuRightClickComment.Text = "&Comment/Un-Comment"
        '
        'mnuRightClickCut
        '
        Me.mnuRightClickCut.Index = 3
        Me.mnuRightClickCut.Text = "Cut"
        '
        'mnuRightClickCopy
        '
        Me.mnuRightClickCopy.Index = 4
        Me.mnuRightClickCopy.Text = "Copy"
        '
        'mnuRightClickPaste
        '
        Me.mnuRightClickPaste.Index = 5
        Me.mnuRightClickPaste.Text = "Paste"
        '
        'mnuRightClickHighlight
        '
        Me.mnuRightClickHighlight.Index = 6
        Me.mnuRightClickHighlight.Text = "Highlight Block"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'ScriptEditControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtfScript, Me.pnlButtons})
        Me.Name = "ScriptEditControl"
        Me.Size = New System.Drawing.Size(384, 316)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Declared WithEvents so that handler methods in the class can subscribe to events raised by
    ''' the hosting form and by the MDI parent form.
    ''' </summary>
    Private WithEvents mfrmParent As System.Windows.Forms.Form
    Private WithEvents mfrmMDIParent As System.Windows.Forms.Form

#End Region

    ''' <summary>
    ''' The getter returns the text box font, while the setter updates both the base control and the
    ''' text box, so the two stay in step only when set through this property.
    ''' </summary>
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return rtfScript.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            MyBase.Font = Value
            rtfScript.Font = Value
        End Set
    End Property


    ''' <summary>
    ''' Selects how nodes are found and drawn: by object identity in HighlightScriptNode and through
    ''' pSetXML in the oText setter, or by Tag key and through pSetXMLwithXSL.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property MarkAllNodes() As Boolean
        Get
            MarkAllNodes = mbMarkAllNodes
        End Get
        Set(ByVal Value As Boolean)
            mbMarkAllNodes = Value
        End Set
    End Property


    ''' <summary>
    ''' Shadows the UserControl property, so the border is drawn on the inner text box and not on
    ''' the user control itself.
    ''' </summary>
    <System.ComponentModel.DefaultValue(BorderStyle.Fixed3D)> _
    Public Shadows Property BorderStyle() As BorderStyle
        Get
            BorderStyle = rtfScript.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            rtfScript.BorderStyle = Value
        End Set
    End Property


    Public Property IsReadOnly() As Boolean
        Get
            IsReadOnly = rtfScript.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ' Besides blocking edits, read-only mode lets the oText getter return the cached node
            ' instead of rebuilding XML from the text.
            rtfScript.ReadOnly = Value
            ' Removing the context menu stops cut, paste and insert commands from being offered on
            ' a read-only box; clearing the flag restores mnuRightClick.
            If Value = True Then
                rtfScript.ContextMenu = Nothing
            Else
                rtfScript.ContextMenu = mnuRightClick
            End If
        End Set
    End Property


    <System.ComponentModel.DefaultValue(True)> _
    Public Property CutCopyAllowed() As Boolean
        Get
            CutCopyAllowed = mbCutCopyAllowed
        End Get
        Set(ByVal Value As Boolean)
            ' Only stores the flag; the setter changes neither the text box nor the buttons.
            mbCutCopyAllowed = Value
        End Set
    End Property


    Public Property WordWrap() As Boolean
        Get
            WordWrap = rtfScript.WordWrap
        End Get
        Set(ByVal Value As Boolean)
            rtfScript.WordWrap = Value
        End Set
    End Property


    Public WriteOnly Property HighlightScriptNode() As Xml.XmlNode
        Set(ByVal oNode As Xml.XmlNode)
            ' With MarkAllNodes set, markers are scanned in order and the first whose node is the
            ' same object is selected; otherwise the node's Tag attribute is used as a key for
            ' HighlightScript.
            Dim oNodeMarker As NodeMarker
            Dim sKey As String

            If MarkAllNodes Then
                ' Collapsing the selection first means that a node with no marker ends with
                ' nothing highlighted.
                rtfScript.SelectionLength = 0
                For Each oNodeMarker In mcolMarkers

                    If oNodeMarker.oNode Is oNode Then
                        rtfScript.SelectionStart = oNodeMarker.nStart
                        rtfScript.SelectionLength = oNodeMarker.nLength

                        ' A zero-length marker still gets one character selected so the position
                        ' is visible.
                        If rtfScript.SelectionLength = 0 Then
                            rtfScript.SelectionLength = 1
                        End If
                        Exit For
                    End If
                Next
            Else
                sKey = modXML.GetAttribute(oNode, "Tag")
                HighlightScript = sKey

            End If
        End Set
    End Property

    Public Property HighlightScript() As String
        Get
            HighlightScript = msHighlightNode
        End Get
        Set(ByVal Value As String)
            Dim sKey As String
            Dim oNodeMarker As NodeMarker

            ' Cleared before the lookup so the getter returns an empty string whenever the key is
            ' not found.
            msHighlightNode = ""
            sKey = Value

            Try
                ' Looking up a missing string key in a Collection throws, which lands in the Catch
                ' and collapses the selection.
                oNodeMarker = mcolMarkers.Item(sKey)
                msHighlightNode = sKey

                rtfScript.SelectionStart = oNodeMarker.nStart

                rtfScript.SelectionLength = oNodeMarker.nLength

                ' For example, a marker with nStart 10 and nLength 0 selects one character at
                ' position 10.
                If rtfScript.SelectionLength = 0 Then
                    rtfScript.SelectionLength = 1
                End If
            Catch
                rtfScript.SelectionLength = 0

            End Try
        End Set
    End Property

    Public Property SingleLine() As Boolean
        Get
            SingleLine = mbSingleLine
        End Get
        Set(ByVal Value As Boolean)
            mbSingleLine = Value
            ' Single-line mode also removes both scrollbars; turning it off restores them.
            rtfScript.Multiline = Not (mbSingleLine)

            If mbSingleLine Then
                rtfScript.ScrollBars = RichTextBoxScrollBars.None
            Else
                rtfScript.ScrollBars = RichTextBoxScrollBars.Both
            End If
        End Set
    End Property

    ''' <summary>
    ''' Callers receive the inner text box itself and can change it without going through this
    ''' control's properties.
    ''' </summary>
    Public ReadOnly Property InternalControl() As System.Windows.Forms.RichTextBox
        Get
            Return rtfScript
        End Get
    End Property

    Public Property ButtonsVisible() As Boolean
        Get
            ButtonsVisible = pnlButtons.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlButtons.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the identifier that ends at vnStartPos, built by walking backwards with 1-based Mid
    ''' while characters are letters or digits; it returns an empty string unless BlockType reports
    ''' a token there.
    ''' </summary>
    Private Function sGetToken(ByVal voRTF As RichTextBox, ByVal vbStripLastKeyPressed As Boolean, ByVal vnStartPos As Integer) As String

        Dim nCounter As Long
        Dim sChar As String
        Dim sToken As String
        Dim sType As String

        sToken = ""

        sType = BlockType(vnStartPos, voRTF, False)

        If sType <> ItemType.itToken Then
            sGetToken = ""
            Exit Function
        End If

        ' Skipping back one character drops the key just typed; for text "a+bc" and position 4 the
        ' result is "bc" without skipping and "b" with it.
        If vbStripLastKeyPressed Then
            nCounter = vnStartPos - 1
        Else
            nCounter = vnStartPos
        End If

        ' Stops at position 1, the first character, or at the first character that is not a letter
        ' or digit.
        While nCounter > 0
            sChar = Mid(voRTF.Text, nCounter, 1)


            If bCharValid(sChar) = True Then

                sToken = sChar & sToken

            Else
                Exit While

            End If

            nCounter = nCounter - 1

        End While

        sGetToken = sToken

    End Function

    ''' <summary>
    ''' Checks a key code when no character is given, otherwise a character; underscores and
    ''' punctuation return False, as does a call with neither argument.
    ''' </summary>
    Private Function bCharValid(Optional ByVal vsChar As String = "", Optional ByVal nKeycode As Keys = Keys.None) As Boolean

        ' Returns whether the char or nKeycode given is a character
        ' used for building up variable or function names

        If vsChar = "" Then
            If (nKeycode >= Keys.D0 And nKeycode <= Keys.D9) Or
 (nKeycode >= Keys.A And nKeycode <= Keys.Z) Or
 (nKeycode >= Keys.NumPad0 And nKeycode <= Keys.NumPad9) Then '0-9, a-z or numeric keypad 0-9
                Return True
            End If
        Else
            ' Text comparison lets lowercase letters match the uppercase list.
            If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", vsChar, CompareMethod.Text) > 0 Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns a Collection of Range items for the block around vlPosition: one item for comment or
    ''' plain text, and for a token one item plus one per chained argument list. Empty text yields a
    ''' single range from 0 to 0.
    ''' </summary>
    Private Function GetBlock(ByVal vlPosition As Integer, ByVal voRTF As RichTextBox, Optional ByVal vbFirstBlockOnly As Boolean = False) As Collection

        Dim nOpenBracketPos As Integer
        Dim nCloseBracketPos As Integer
        Dim nOpenTokenPos As Integer
        Dim nClose As Integer
        Dim ntoken As Integer
        Dim nOpen As Integer
        Dim nOpen2 As Integer
        Dim sBlockContents As String
        Dim lBracketPos As Long
        Dim oItem As Collection
        Dim oCol As New Collection
        Dim oBlock As New Range
        Dim nType As ItemType
        Dim bDone As Boolean

        If Len(voRTF.Text) = 0 Then
            oBlock.StartPos = 0
            oBlock.EndPos = 0
            oCol.Add(oBlock)
            GetBlock = oCol
            Exit Function
        End If

        nType = BlockType(vlPosition, voRTF, False)
        oBlock.nType = nType

        If nType = ItemType.itComment Then
            ' Searches back from the position for the comment opener and forward for the closer;
            ' the range starts and ends at those delimiter positions.
            nOpenBracketPos = InStrRev(voRTF.Text, DELIM_COMMENT_OPEN, vlPosition, CompareMethod.Text)
            nCloseBracketPos = InStr(vlPosition + 1, voRTF.Text, DELIM_COMMENT_CLOSE, CompareMethod.Text)
            oBlock.StartPos = nOpenBracketPos
            oBlock.EndPos = nCloseBracketPos
            oCol.Add(oBlock)
            GetBlock = oCol

            Exit Function

        Else

            If nType = ItemType.itPlainText Then

                If vlPosition = 0 Then
                    nClose = 1
                Else
                    nCloseBracketPos = InStrRev(voRTF.Text, DELIM_COMMENT_CLOSE, vlPosition, CompareMethod.Text)
                    ntoken = InStrRev(voRTF.Text, DELIM_TOKEN_CLOSE, vlPosition, CompareMethod.Text)
                    nOpenTokenPos = InStrRev(voRTF.Text, BRACKET_OPEN, vlPosition, CompareMethod.Text)
                    ' The start is one past the latest comment close, token close or open bracket
                    ' at or before the position; for example, a delimiter at 7 gives a start of 8.
                    nClose = Math.Max(nCloseBracketPos, ntoken)
                    nClose = Math.Max(nClose, nOpenTokenPos) + 1
                End If

                If vlPosition = Len(voRTF.Text) Then
                    nOpen = Len(voRTF.Text)
                Else
                    nOpenBracketPos = InStr(vlPosition + 1, voRTF.Text, DELIM_COMMENT_OPEN, CompareMethod.Text)
                    nOpen2 = InStr(vlPosition + 1, voRTF.Text, DELIM_TOKEN_OPEN, CompareMethod.Text)
                    nCloseBracketPos = InStr(vlPosition + 1, voRTF.Text, BRACKET_CLOSE, CompareMethod.Text)
                    ' The end is one before the nearest comment open, token open or close bracket
                    ' after the position, or the text length if none is found; a delimiter at 15
                    ' gives an end of 14.
                    nOpen = MinNonZeroValue(nOpenBracketPos, nOpen2)
                    nOpen = MinNonZeroValue(nOpen, nCloseBracketPos)
                    If nOpen = 0 Then
                        nOpen = Len(voRTF.Text)
                    Else
                        nOpen = nOpen - 1
                    End If
                End If

                oBlock.StartPos = nClose
                oBlock.EndPos = nOpen
                oCol.Add(oBlock)
                GetBlock = oCol
                Exit Function


            Else


                nOpen2 = InStrRev(voRTF.Text, DELIM_TOKEN_OPEN, vlPosition, CompareMethod.Text)


                nCloseBracketPos = InStrRev(voRTF.Text, BRACKET_CLOSE, vlPosition, CompareMethod.Text)

                nOpenBracketPos = InStr(vlPosition + 1, voRTF.Text, BRACKET_OPEN, CompareMethod.Text)

                ntoken = InStr(vlPosition + 1, voRTF.Text, DELIM_TOKEN_CLOSE, CompareMethod.Text)

                ' A token spans from the later of the preceding token open or close bracket to the
                ' nearer of the following token close or open bracket.
                nClose = Math.Max(nOpen2, nCloseBracketPos)
                nOpen = MinNonZeroValue(ntoken, nOpenBracketPos)

                oBlock.StartPos = nClose
                oBlock.EndPos = nOpen
                oCol.Add(oBlock)


                ' An open bracket before the token close means the token takes arguments; for
                ' example, a bracket at 10 and a token close at 25 start the bracket walk at 10.
                If ((ntoken > nOpenBracketPos) And (nOpenBracketPos <> 0)) Then
                    lBracketPos = nOpenBracketPos
                    bDone = True
                End If

                ' Recursive calls pass vbFirstBlockOnly so each one returns only its first block
                ' and does not walk further.
                If Not vbFirstBlockOnly Then
                    Do While bDone
                        nCloseBracketPos = lCloseBracket(voRTF, nType, lBracketPos)
                        ' No matching close bracket: the argument list is unfinished, so it ends here.
                        If nCloseBracketPos > Len(voRTF.Text) Then Exit Do
                        oItem = GetBlock(nCloseBracketPos, voRTF, True)
                        oBlock = oItem(1)
                        ' EndPos is inclusive, so the length is EndPos minus StartPos plus one.
                        sBlockContents = Mid(voRTF.Text, oBlock.StartPos, (oBlock.EndPos - oBlock.StartPos + 1))

                        ' A block that ends in an open bracket begins another argument list, so
                        ' the walk continues from that bracket.
                        If Strings.Right(sBlockContents, 1) = BRACKET_OPEN Then
                            bDone = True
                        Else
                            bDone = False
                        End If

                        lBracketPos = oBlock.EndPos
                        oCol.Add(oBlock)
                    Loop

                End If

                GetBlock = oCol

            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the matching close bracket by keeping a nesting depth; a missing bracket counts as
    ''' Len+1, so an unmatched open bracket returns Len+1.
    ''' </summary>
    Private Function lCloseBracket(ByVal voRTF As System.Windows.Forms.RichTextBox, ByVal vnItemType As ItemType, ByVal vlOpenBracketPos As Long) As Long

        ' Given the position of an open bracket, returns the position of the matching close bracket
        Dim nCloseBracketPos As Integer
        Dim nOpenBracketPos As Integer
        Dim nExtraOpenBrackets As Integer

        nExtraOpenBrackets = 0
        Do
            nOpenBracketPos = vlOpenBracketPos
            nCloseBracketPos = vlOpenBracketPos

            ' The first pass starts on the open bracket itself and so raises the depth to 1.
            nOpenBracketPos = InStr(nOpenBracketPos, voRTF.Text, BRACKET_OPEN, CompareMethod.Text)
            If nOpenBracketPos = 0 Then
                nOpenBracketPos = Len(voRTF.Text) + 1
            End If

            nCloseBracketPos = InStr(nCloseBracketPos, voRTF.Text, BRACKET_CLOSE, CompareMethod.Text)
            If nCloseBracketPos = 0 Then
                nCloseBracketPos = Len(voRTF.Text) + 1
            End If

            ' With open brackets at 2 and 4 and close brackets at 6 and 8 in eight characters, the
            ' depth goes 1, 2, 1, 0 and the result is 8.
            If nOpenBracketPos >= nCloseBracketPos Then
                nExtraOpenBrackets = nExtraOpenBrackets - 1
                If nExtraOpenBrackets = 0 Then
                    vlOpenBracketPos = nCloseBracketPos
                Else
                    vlOpenBracketPos = nCloseBracketPos + 1
                End If

            Else 'then another opening bracket before close one
                nExtraOpenBrackets = nExtraOpenBrackets + 1
                vlOpenBracketPos = nOpenBracketPos + 1
            End If

        Loop While nExtraOpenBrackets > 0

        lCloseBracket = vlOpenBracketPos

    End Function

    ''' <summary>
    ''' Reuses the cached frmList whose list is the same object as voList, or else creates one,
    ''' links it to this control and caches it in mcolForms.
    ''' </summary>
    Private Function oDropDownForm(ByVal voList As DropDownItems) As frmList
        'returns the form with the list assigned to the form's control
        Dim ofrm As frmList = Nothing
        Dim oSearchList As DropDownItems = Nothing

        For Each ofrm In mcolForms
            If ofrm.DropDownList Is voList Then
                oSearchList = ofrm.DropDownList
                Exit For
            End If
        Next

        'if this list doesn't yet have a form, create one
        If oSearchList Is Nothing Then
            ofrm = New frmList
            ofrm.EditControl = Me
            ofrm.SetList(voList)
            mcolForms.Add(ofrm)
        End If

        'make sure form's parent is the editcontrol's parent
        'that way, if the token form opens, it will not close
        ofrm.Owner = Me.ParentForm

        oDropDownForm = ofrm

    End Function

    ''' <summary>
    ''' Matches the sender by reference; any other checkbox does nothing.
    ''' </summary>
    Private Sub ToolbarButtonClick(ByVal Button As CheckBox)

        If Button Is chkToken1 Then
            Token()
        ElseIf Button Is chkBrackets1 Then
            Brackets()
        ElseIf Button Is chkComment1 Then
            Comment(rtfScript)
        End If


    End Sub

    ''' <summary>
    ''' Raw text of the box, with no formatting or node information.
    ''' </summary>
    Public ReadOnly Property sPlainText() As String
        Get
            sPlainText = rtfScript.Text
        End Get
    End Property

    Public Property oText() As Xml.XmlNode
        Get
            Dim lTime As Long
            Dim oNode As Xml.XmlNode

            lTime = Now.Ticks

            'if we are "read only", we can cache the XML's display to
            'save some time
            If IsReadOnly Then
                ' Returns the node last assigned to the setter instead of parsing the text again.
                oNode = moDisplayXML
            Else
                ' Rebuilds the XML from the whole text, from position 1 through its length.
                oNode = poGetXML(rtfScript, 1, rtfScript.Text.Length, True)
            End If

            lTime = Now.Ticks

            oText = oNode
        End Get
        Set(ByVal oNode As Xml.XmlNode)


            ' In read-only mode, assigning the same node object again leaves the display as it is;
            ' a different node starts a fresh marker collection.
            If Me.IsReadOnly Then
                If moDisplayXML Is oNode Then
                    Exit Property
                Else
                    mcolMarkers = New Collection
                End If
            End If

            moDisplayXML = oNode

            ' The box stays hidden while it is cleared and refilled; a null node leaves it empty.
            rtfScript.Visible = False
            rtfScript.Text = ""

            If oNode IsNot Nothing Then
                ' pSetXMLwithXSL is used when MarkAllNodes is off, and pSetXML, starting at
                ' position 1, when it is on.
                If Not mbMarkAllNodes Then
                    pSetXMLwithXSL(rtfScript, oNode)
                Else
                    pSetXML(rtfScript, 1, oNode)
                End If

            End If

            ' The caret is moved back to the start of the new text before the box is shown again.
            rtfScript.SelectionStart = 0
            rtfScript.Visible = True
            rtfScript.Dock = DockStyle.Fill

        End Set
    End Property
End Class
