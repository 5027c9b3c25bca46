' Provides the editing canvas on which a parent element's sub-element controls sit inside a framed
' area, with the parent's own input nodes along the frame's top edge and its output nodes along
' the bottom. Init builds those node controls from the root element's template and stores the
' element and control collections. RefreshAll then sizes the frame, lays out the nodes and
' recomputes connector lines, which OnPaintBackground draws with the margin shading. Mouse presses
' either select a connector line, offering its removal, or drag a dashed rubber band whose region
' is raised on release. Lines appear only once Init has supplied the elements, since
' pCalculateLines otherwise leaves mcolLines empty.
Imports System.Drawing.Printing
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Imports System.Drawing.Drawing2D
Imports FENVEVIK.VisualScribe.Overlay
Imports FENVEVIK.VisualScribe.Utility.Utility

Friend Class ucWorkArea
    'Purpose : Store the canvas area for interaction with user to
    '           perform the Add/Edit mode operations. Here, it is
    '           responsible for handling the node operations.
    '
    'Private vars
    Private mcolInputs As Collection
    ''' <summary>
    ''' Parent output node controls keyed by output name, laid out along the frame's bottom edge in
    ''' template order; mcolInputs holds the input nodes along the top edge the same way.
    ''' </summary>
    Private mcolOutputs As Collection
    ''' <summary>
    ''' LineCoords built by pCalculateLines, used both for painting and for hit testing in
    ''' OnMouseDown; set to Nothing when there are no elements.
    ''' </summary>
    Private mcolLines As Collection

    ''' <summary>
    ''' Element controls keyed by element key, supplied by Init; pRecalibrate sizes the frame from
    ''' them and pCalculateLines reads node positions from them.
    ''' </summary>
    Private mcolControls As Collection
    Private moElements As Elements
    Private mbKeepScollPosn As Boolean

    'Call back Events
    Public Shadows Event evNodeSelect(ByVal sender As Object, ByVal e As ElementIOEventArgs)
    Public Shadows Event evNodeLink(ByVal sender As Object, ByVal e As NodeLinkEventArgs)
    Public Shadows Event evSelectElement(ByVal sender As Object, ByVal e As ElementEventArgs)
    Public Shadows Event evSelectArea(ByVal sender As Object, ByVal e As SelectAreaArgs)
    Public Shadows Event evDelConnectorLine(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Its Scale sets the side of each parent node control in pPositionIO.
    ''' </summary>
    Private moZoom As clsZoom

    ''' <summary>
    ''' Frame origin and size in client coordinates, recomputed by pRecalibrate; moBorder is the
    ''' same rectangle, outlined in pDrawBorder.
    ''' </summary>
    Private moLoc As Point
    Private moSize As Size
    Private moBorder As Rectangle
    ''' <summary>
    ''' Display origin at the last recalibration, so OnPaintBackground can tell when the view has
    ''' scrolled.
    ''' </summary>
    Private moLastDisplayRect As Rectangle
    Private moBackColor As Color

    ''' <summary>
    ''' Set only by a left press away from every connector line; mbRubberBand becomes True once the
    ''' mouse moves with it set.
    ''' </summary>
    Private mbMouseDown As Boolean
    Private moMouseDownPt As Point
    Private mbRubberBand As Boolean
    Private moRubberBand As GraphicsPath

    ''' <summary>
    ''' Connector line chosen by the last press, or Nothing; compared by reference when painting.
    ''' </summary>
    Private moSelectedLine As LineCoords
    ''' <summary>
    ''' Label placed past the frame's far corner so AutoScroll extends to cover the whole frame plus
    ''' margin.
    ''' </summary>
    Private lblBR As Label
    Private moTopLeft As Point

    ''' <summary>
    ''' Space left round the frame, in which the parent's nodes and the margin shading sit.
    ''' </summary>
    Private Const FRAME_MARGIN As Integer = 30

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        mcolInputs = New Collection
        mcolOutputs = New Collection
        mcolLines = New Collection
        ' Starts at 100% zoom; RefreshAll can replace it.
        moZoom = New clsZoom(enumElementZoom.ezZoom100)
        ' Element positions are kept relative to the frame, which starts one margin in from the
        ' canvas origin; the elements start one more margin inside it.
        moTopLeft = New Point(-2 * FRAME_MARGIN, -2 * FRAME_MARGIN)
        moBackColor = Color.Transparent
        ' Passed ByRef, so the new label is assigned to lblBR here.
        pSetUpLabel(lblBR)
        ' These handlers run in addition to the OnMouseMove override; the MouseMove one only
        ' auto-scrolls during a rubber band.
        AddHandler Me.MouseLeave, AddressOf ucWorkArea_MouseLeave
        AddHandler Me.MouseUp, AddressOf ucWorkArea_MouseUp
        AddHandler Me.MouseMove, AddressOf ucWorkArea_MouseMove
    End Sub

    ''' <summary>
    ''' Sizes the frame round every element control (at least the visible width), puts the
    ''' parent's nodes on its edges and lblBR past its far corner, so AutoScroll reaches all of it.
    ''' </summary>
    Private Sub pRecalibrate()
        Dim loElem As clsElement
        Dim lnRight As Integer = 0
        Dim lnBottom As Integer = 0

        If Not mcolControls Is Nothing Then
            For Each loElem In mcolControls
                lnRight = Math.Max(lnRight, loElem.Location.X + loElem.Size.Width)
                lnBottom = Math.Max(lnBottom, loElem.Location.Y + loElem.Size.Height)
            Next
        End If

        ' DisplayRectangle's origin goes negative as the view scrolls, so the frame moves with the
        ' content.
        moLoc = New Point(Me.DisplayRectangle.X + FRAME_MARGIN, Me.DisplayRectangle.Y + FRAME_MARGIN)
        ' The frame covers every control plus two margins but never shrinks below the client area
        ' less two margins. Example: controls reaching x=400 in a 600-wide client give max(460,
        ' 540) = 540.
        moSize = New Size(Math.Max(lnRight + 2 * FRAME_MARGIN, Me.ClientSize.Width - 2 * FRAME_MARGIN), _
                          Math.Max(lnBottom + 2 * FRAME_MARGIN, Me.ClientSize.Height - 2 * FRAME_MARGIN))
        moBorder = New Rectangle(moLoc, moSize)
        ' Example: frame at (30,30) sized 540x360 puts the label at (600,420).
        lblBR.Location = New Point(moLoc.X + moSize.Width + FRAME_MARGIN, moLoc.Y + moSize.Height + FRAME_MARGIN)
        ' Runs after moSize is set, because node spacing depends on the new frame width.
        pPositionIO()
    End Sub

    ''' <summary>
    ''' Scrolls one step towards any edge that the screen point vnX, vnY is within a margin of.
    ''' </summary>
    Private Sub pAutoScrollAdjust(ByVal vnX As Integer, ByVal vnY As Integer)
        ' Callers pass screen coordinates, so the point is converted to client coordinates before
        ' testing the margins.
        Dim loPt As Point = Me.PointToClient(New Point(vnX, vnY))
        Dim lnDX As Integer = 0
        Dim lnDY As Integer = 0

        If loPt.X < FRAME_MARGIN Then lnDX = -FRAME_MARGIN
        If loPt.X > Me.ClientSize.Width - FRAME_MARGIN Then lnDX = FRAME_MARGIN
        If loPt.Y < FRAME_MARGIN Then lnDY = -FRAME_MARGIN
        If loPt.Y > Me.ClientSize.Height - FRAME_MARGIN Then lnDY = FRAME_MARGIN
        If lnDX <> 0 OrElse lnDY <> 0 Then
            ' AutoScrollPosition reads back negative but is set with positive values, hence the
            ' negation. Example: reading -100 with the pointer near the right edge sets X to 130.
            Me.AutoScrollPosition = New Point(-Me.AutoScrollPosition.X + lnDX, -Me.AutoScrollPosition.Y + lnDY)
        End If
    End Sub

    ''' <summary>
    ''' A press on a connector line selects it and the node it feeds (the right button then offers
    ''' its removal); a left press elsewhere starts the rubber band.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim loLine As LineCoords
        Dim loDefs As VarDefinitions

        moSelectedLine = Nothing
        ' The first line that reports a hit wins; later overlapping lines are ignored.
        For Each loLine In mcolLines
            If loLine.TestHit(New Point(e.X, e.Y), Me.DisplayRectangle.Location) Then
                moSelectedLine = loLine
                Exit For
            End If
        Next
        ' A press on a line never starts a rubber band, and neither does a non-left button.
        mbMouseDown = (moSelectedLine Is Nothing AndAlso e.Button = MouseButtons.Left)
        moMouseDownPt = New Point(e.X, e.Y)
        MyBase.OnMouseDown(e)

        If Not moSelectedLine Is Nothing Then
            With moSelectedLine
                ' FeedsInput picks the input or output definitions of the fed element's template;
                ' FeedsNode then indexes that list to get the node key raised in evNodeSelect.
                loDefs = IIf(.FeedsInput, .FeedsElement.Template.Inputs, .FeedsElement.Template.Outputs)
                RaiseEvent evNodeSelect(Me, New ElementIOEventArgs(.FeedsElement.Key, .FeedsInput, loDefs.Item(.FeedsNode).Key))
            End With
            Me.Invalidate()
            ' The menu's remove item raises evDelConnectorLine; SelectedLine still exposes the
            ' line chosen here.
            If e.Button = MouseButtons.Right Then cmnRightClickLine.Show(Me, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' ByRef lets the caller's field receive the new label, which is added to this control's
    ''' children with the current background colour.
    ''' </summary>
    Private Sub pSetUpLabel(ByRef rlblSetup As Label)
        rlblSetup = New Label()
        rlblSetup.AutoSize = True
        rlblSetup.BackColor = moBackColor
        Me.Controls.AddRange(New System.Windows.Forms.Control() {rlblSetup})
    End Sub

    Private Sub pCleanUp()
        On Error Resume Next

        mcolInputs = Nothing
        mcolOutputs = Nothing
        mcolLines = Nothing
        mcolControls = Nothing
        moElements = Nothing
        moZoom = Nothing
        moRubberBand = Nothing
        moSelectedLine = Nothing
    End Sub

    Public Sub Init(ByVal voRootElement As Element, ByVal voSubElements As Elements, ByVal vcolControlCollection As Collection)
        ' The Graphics object exists only to detect colour depth and is released at once.
        Dim lo_g As Graphics = Me.CreateGraphics
        DetectColorDepth(lo_g)
        lo_g.Dispose()

        moElements = voSubElements
        mcolControls = vcolControlCollection

        ' Removes and disposes any nodes from an earlier Init, so calling it again does not stack
        ' duplicate node controls.
        pUnloadParentNodes(mcolInputs)
        pUnloadParentNodes(mcolOutputs)

        Dim lnIdx As Integer
        Dim loElemNode As ucElementNode
        With voRootElement
            Dim voInput As VarDefinition
            ' One node control per template input, in template order; the collection is keyed by
            ' Name, so two inputs sharing a name would make Collection.Add throw.
            For lnIdx = 1 To .Template().Inputs().Count
                voInput = .Template().Inputs().Item(lnIdx)
                ' The control is initialised with the definition's Key, while pCalculateLines
                ' looks it up in mcolInputs by the source definition's Name.
                loElemNode = pAddNodeControl(voRootElement, True, voInput.Key)
                mcolInputs.Add(loElemNode, voInput.Name)
            Next

            Dim voOutput As VarDefinition
            For lnIdx = 1 To .Template().Outputs().Count
                voOutput = .Template().Outputs().Item(lnIdx)
                loElemNode = pAddNodeControl(voRootElement, False, voOutput.Key)
                mcolOutputs.Add(loElemNode, voOutput.Name)
            Next
        End With

    End Sub

    Public Sub ClearSelectedLines()
        'deselect any lines
        If Not moSelectedLine Is Nothing Then
            moSelectedLine = Nothing
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' ByRef so the caller's field is replaced by a fresh empty collection; handlers are detached
    ''' before each node is disposed.
    ''' </summary>
    Private Sub pUnloadParentNodes(ByRef rcolNodes As Collection)
        For Each loElemNode As ucElementNode In rcolNodes
            Me.Controls.Remove(loElemNode)
            RemoveHandler loElemNode.evLinkNode, AddressOf moElemNode_evLinkNode
            RemoveHandler loElemNode.evSelect, AddressOf moElemNode_evSelect
            loElemNode.Dispose()
        Next
        rcolNodes = New Collection
    End Sub

    ''' <summary>
    ''' vbInput decides which collection may hold the selection; every node in the other is
    ''' deselected. Nodes are selected only when vsElement is the parent's key, and any selected
    ''' line is cleared.
    ''' </summary>
    Public Sub SelectNode(ByVal vsElement As String, ByVal vbInput As Boolean, ByVal vsNodeKey As String)
        pSelNode(mcolInputs, vsElement, vbInput, vsNodeKey)
        pSelNode(mcolOutputs, vsElement, Not vbInput, vsNodeKey)
        ClearSelectedLines()
    End Sub

    Private Sub pSelNode(ByVal vcolNodes As Collection, ByVal vsElement As String, ByVal vbSelect As Boolean, ByVal vsNodeKey As String)
        Dim loNode As ucElementNode
        Dim lnIdx As Integer
        For lnIdx = 1 To vcolNodes.Count
            loNode = vcolNodes(lnIdx)
            loNode.Selected = vbSelect AndAlso _
                            loNode.NodeKey = vsNodeKey AndAlso _
                            vsElement = moElements.ParentElement().Key()
        Next
    End Sub

    Private Function pAddNodeControl(ByVal voElem As Element, ByVal vbInput As Boolean, ByVal vsKey As String) As ucElementNode
        Dim loElemNode As New ucElementNode
        ' Input nodes get False as the last Init argument; output nodes get True when the template
        ' reports the output as not visible externally.
        If vbInput Then
            'Possible inputs are always visible
            loElemNode.Init(voElem.Key, vbInput, vsKey, True, False)
        Else
            loElemNode.Init(voElem.Key, vbInput, vsKey, True, Not voElem.Template().OutputIsVisibleExternally(vsKey))
        End If
        loElemNode.AllowDrop = True
        Me.Controls.AddRange(New System.Windows.Forms.Control() {loElemNode})
        AddHandler loElemNode.evLinkNode, AddressOf moElemNode_evLinkNode
        AddHandler loElemNode.evSelect, AddressOf moElemNode_evSelect

        Return loElemNode
    End Function

    Private Sub moElemNode_evSelect(ByVal sender As Object, ByVal e As ElementIOEventArgs)
        ' One node click raises evSelectElement and then evNodeSelect with the same arguments.
        RaiseEvent evSelectElement(Me, e)

        RaiseEvent evNodeSelect(Me, e)
    End Sub

    Private Sub moElemNode_evLinkNode(ByVal sender As Object, ByVal e As NodeLinkEventArgs)
        RaiseEvent evNodeLink(Me, e)
    End Sub

    Private Sub pCalculateLines()
        'Calculate the lines to be drawn with each refresh
        If moElements Is Nothing Then
            mcolLines = Nothing
            Exit Sub
        End If

        Dim lnIdx As Integer
        Dim lnIdy As Integer
        Dim loElem As Element
        Dim loCtrl As clsElement
        Dim loParentElem As Element
        Dim loParentCtrl As clsElement
        Dim loLoc As Point
        Dim loEndPt As Point
        Dim loNode As Node
        Dim loStartPt As Point
        Dim loVarDef As VarDefinition

        ' Old LineCoords are discarded, so the selection pointing into them is cleared too.
        mcolLines = New Collection
        moSelectedLine = Nothing

        'Do inputs
        For lnIdx = 1 To moElements.Count()
            loElem = moElements.Item(lnIdx)
            ' Unlike the source lookups below, this lookup is not guarded; every element needs a
            ' control under its key.
            loCtrl = mcolControls.Item(loElem.Key())

            For lnIdy = 1 To loElem.Template().Inputs().Count
                ' A Nothing node means that input is unconnected and gets no line.
                loNode = loElem.InputNode(loElem.Template().Inputs().Item(lnIdy).Name)
                If Not loNode Is Nothing Then
                    loStartPt = New Point(0, 0)
                    loEndPt = New Point(0, 0)
                    loParentElem = loNode.SourceElement()
                    If Not loParentElem Is Nothing Then
                        ' Collection.Item throws for a missing key; a source with no control here
                        ' is treated as Nothing.
                        Try
                            loParentCtrl = mcolControls.Item(loParentElem.Key)
                        Catch
                            loParentCtrl = Nothing
                        End Try
                        If loParentCtrl Is Nothing Then
                            'The source is the sub-file's parent.  So draw a line from the
                            'node, not from the element
                            If loElem.ParentElements().ParentElement() Is loParentElem Then
                                With CType(mcolInputs.Item(loNode.SourceVarDef().Name), ucElementNode)
                                    loEndPt = New Point(.Location.X + (.Width / 2), .Location.Y + .Height)
                                End With
                            End If
                            loStartPt = New Point(0, 0)
                        Else
                            loVarDef = loNode.SourceVarDef()
                            ' OutputPos gives the output position within the source control; its
                            ' LocationReal is added when the line is built.
                            loEndPt = loParentCtrl.OutputPos(loVarDef)
                            loStartPt = loParentCtrl.LocationReal()
                        End If

                        ' For a Point, Nothing means (0,0), so a source that is neither a sibling
                        ' control nor the parent leaves the end point at the origin and no line is
                        ' added.
                        If Not loEndPt.Equals(Nothing) Then
                            loLoc = loCtrl.InputPos(lnIdy)
                            ' Both points are shifted by the negative display origin. Example:
                            ' scrolled 50 to the right, DisplayRectangle.X is -50, so x=100
                            ' becomes 150.
                            loEndPt.Offset(0 - Me.DisplayRectangle.X, 0 - Me.DisplayRectangle.Y)
                            loLoc.Offset(0 - Me.DisplayRectangle.X, 0 - Me.DisplayRectangle.Y)
                            ' The source position is passed first and the target input position
                            ' second; True marks the line as feeding an input at index lnIdy.
                            mcolLines.Add(New LineCoords(loElem, lnIdy, True, _
                                            loEndPt.X + loStartPt.X, _
                                            loEndPt.Y + loStartPt.Y, _
                                            loLoc.X + loCtrl.LocationReal().X, _
                                            loLoc.Y + loCtrl.LocationReal().Y))
                        End If
                    End If
                End If
            Next
        Next

        'Do outputs
        loParentElem = moElements.ParentElement()

        ' Each parent output linked to a sub-element gets one line, from that element's output to
        ' the parent's output node.
        For lnIdx = 1 To loParentElem.Template().Outputs().Count
            loNode = moElements.ElementOutputLink(loParentElem.Template().Outputs().Item(lnIdx).Name)
            If Not loNode Is Nothing Then
                loElem = loNode.SourceElement()
                loVarDef = loNode.SourceVarDef()
                Try
                    loCtrl = mcolControls.Item(loElem.Key)
                Catch
                    loCtrl = Nothing
                End Try
                If Not loCtrl Is Nothing Then
                    loEndPt = loCtrl.OutputPos(loVarDef)
                    ' mcolOutputs is indexed by position, which matches the template order Init
                    ' added them in.
                    With CType(mcolOutputs(lnIdx), ucElementNode)
                        ' Top centre of the parent's output node, which sits just below the frame.
                        loStartPt = New Point(.Location.X + (.Width / 2), .Location.Y)
                    End With
                    loEndPt.Offset(0 - Me.DisplayRectangle.X, 0 - Me.DisplayRectangle.Y)
                    loStartPt.Offset(0 - Me.DisplayRectangle.X, 0 - Me.DisplayRectangle.Y)
                    mcolLines.Add(New LineCoords(loParentElem, lnIdx, False, _
                                            loEndPt.X + loCtrl.LocationReal().X, _
                                            loEndPt.Y + loCtrl.LocationReal().Y, _
                                            loStartPt.X, loStartPt.Y))
                End If
            End If
        Next
    End Sub

    Public ReadOnly Property TopLeftCoord() As Point
        Get
            ' Fixed at (-2, -2) frame margins by the constructor.
            Return moTopLeft
        End Get
    End Property

    ''' <summary>
    ''' -1 keeps the current zoom; recalibration runs before line calculation because lines read the
    ''' node positions it sets.
    ''' </summary>
    Public Sub RefreshAll(Optional ByVal vnZoom As enumElementZoom = -1)
        If vnZoom <> -1 Then
            moZoom = New clsZoom(vnZoom)
        End If
        pRecalibrate()
        pCalculateLines()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Inverse of PointToRealPoint. Example: display X -40 and top-left X -60 map real x=100 to
    ''' 100+40-60 = 80, and PointToRealPoint maps 80 back to 100.
    ''' </summary>
    Public Function RealPointToPoint(ByVal voPt As Point) As Point
        With Me.DisplayRectangle
            Return New Point(voPt.X - .X + moTopLeft.X, voPt.Y - .Y + moTopLeft.Y)
        End With
    End Function

    Public Function PointToRealPoint(ByVal voPt As Point) As Point
        With Me.DisplayRectangle
            Return New Point(voPt.X + .X - moTopLeft.X, voPt.Y + .Y - moTopLeft.Y)
        End With
    End Function

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Any painting error is suppressed so a bad line cannot break the repaint.
        On Error Resume Next

        MyBase.OnPaintBackground(e)
        Dim loPt As Point = Me.AutoScrollPosition
        ' Recalibrates only when the scroll origin moved, keeping the frame and parent nodes
        ' aligned with scrolled content.
        If moLastDisplayRect.Location <> Me.DisplayRectangle.Location Then
            pRecalibrate()
            moLastDisplayRect = Me.DisplayRectangle
        End If
        ' Lines and frame are painted in the background pass, so child controls and the rubber
        ' band in OnPaint draw over them.
        pDrawLines(e.Graphics, e.ClipRectangle)
    End Sub

    Private Sub pDrawLines(ByVal voGraph As Graphics, ByVal voArea As Rectangle)
        ' Drawing is limited to the invalidated area.
        voGraph.SetClip(voArea, Drawing.Drawing2D.CombineMode.Replace)

        voGraph.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        voGraph.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        Dim loLine As LineCoords
        If Not mcolLines Is Nothing Then
            For Each loLine In mcolLines
                loLine.Draw(voGraph, Me.DisplayRectangle.Location, loLine Is moSelectedLine)
            Next
        End If

        pDrawBorder(voGraph, voArea)
    End Sub

    Public ReadOnly Property SelectedLine() As LineCoords
        Get
            Return moSelectedLine
        End Get
    End Property

    Private Sub pPositionIO()
        Dim lnIdx As Integer

        'Calculate the gap between the nodes on the control
        Dim lnGap As Long
        Dim lnNextPos As Long
        Dim lnLength As Integer
        ' Node side is 12 pixels times the zoom scale.
        lnLength = CSng(moZoom.Scale() * 12)
        If mcolInputs.Count > 0 Then
            ' Nodes are spread evenly with count+1 gaps. Example: width 540 with two inputs gives
            ' a gap of 180, so nodes land at 186 and 366 past the display origin.
            lnGap = CLng(moSize.Width / (mcolInputs.Count + 1))
            lnNextPos = lnGap
            For lnIdx = 1 To mcolInputs.Count
                With CType(mcolInputs(lnIdx), ucElementNode)
                    .Size = New Size(lnLength, lnLength)
                    ' Inputs sit just above the frame's top edge; outputs below sit one pixel
                    ' below its bottom edge.
                    .Location = New Point((lnNextPos + (.Width / 2)) + Me.DisplayRectangle.X, (moLoc.Y - .Height))
                    lnNextPos = lnNextPos + lnGap
                End With
            Next
        End If

        If mcolOutputs.Count > 0 Then
            lnGap = CLng(moSize.Width / (mcolOutputs.Count + 1))
            lnNextPos = lnGap
            For lnIdx = 1 To mcolOutputs.Count
                With CType(mcolOutputs(lnIdx), ucElementNode)
                    .Size = New Size(lnLength, lnLength)
                    .Location = New Point((lnNextPos + (.Width / 2)) + Me.DisplayRectangle.X, moLoc.Y + moSize.Height + 1)
                    lnNextPos = lnNextPos + lnGap
                End With
            Next
        End If
    End Sub

    Private Sub pDrawBorder(ByVal voGraph As Graphics, ByVal voArea As Rectangle)
        ' The lighter gradient fills the margins and the darker one the drop shadow; both span the
        ' whole display rectangle so shading stays continuous between repaints.
        Dim loBack As Brush = New LinearGradientBrush(Me.DisplayRectangle, Color.FromArgb(245, 245, 245), Color.FromArgb(170, 170, 170), 30)
        Dim loDS As Brush = New LinearGradientBrush(Me.DisplayRectangle, Color.FromArgb(215, 215, 215), Color.FromArgb(140, 140, 140), 30)

        Dim loLoc As New Point(voArea.X, voArea.Y)
        ' The clip area outside the frame is filled as four bands: above, below, left and right.
        ' Top and bottom bands span the full area width and cover the corners; a band with no
        ' extent inside the area is skipped.
        Dim loSize As New Size(voArea.Size.Width, moLoc.Y - voArea.Y)
        If loSize.Height > 0 Then
            voGraph.FillRectangle(loBack, New Rectangle(loLoc, loSize))
        End If

        loLoc = New Point(voArea.X, moLoc.Y + moSize.Height)
        loSize = New Size(voArea.Size().Width, (voArea.Y + voArea.Height) - (moLoc.Y + moSize.Height))
        If loSize.Height > 0 Then
            voGraph.FillRectangle(loBack, New Rectangle(loLoc, loSize))
        End If

        loLoc = New Point(voArea.X, moLoc.Y)
        loSize = New Size(moLoc.X - voArea.X, moSize.Height)
        If loSize.Width > 0 Then
            voGraph.FillRectangle(loBack, New Rectangle(loLoc, loSize))
        End If

        loLoc = New Point(moLoc.X + moSize.Width, moLoc.Y)
        loSize = New Size((voArea.X + voArea.Width) - (moLoc.X + moSize.Width), moSize.Height)
        If loSize.Width > 0 Then
            voGraph.FillRectangle(loBack, New Rectangle(loLoc, loSize))
        End If

        ' Antialiasing is turned off so the one-pixel border and shadow strips fall on whole
        ' pixels.
        voGraph.SmoothingMode = Drawing.Drawing2D.SmoothingMode.None
        voGraph.PixelOffsetMode = PixelOffsetMode.None
        Using loPen As New Pen(Color.Black, 1)
            voGraph.DrawRectangle(loPen, moBorder)
        End Using
        ' Three-pixel shadow strips sit under the bottom edge and along the right edge, each
        ' offset 4 pixels from the frame's corner.
        loLoc = New Point(moLoc.X + 4, moLoc.Y + moSize.Height + 1)
        loSize = New Size(moSize.Width, 3)
        voGraph.FillRectangle(loDS, New Rectangle(loLoc, loSize))
        loLoc = New Point(moLoc.X + moSize.Width + 1, moLoc.Y + 4)
        loSize = New Size(3, moSize.Height)
        voGraph.FillRectangle(loDS, New Rectangle(loLoc, loSize))
        loBack.Dispose()
        loDS.Dispose()


    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)

        ' Drag coordinates arrive in screen space, as pAutoScrollAdjust expects, so dragging near
        ' an edge scrolls the canvas.
        pAutoScrollAdjust(drgevent.X, drgevent.Y)
        MyBase.OnDragOver(drgevent)
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        Me.Invalidate()
        MyBase.OnResize(eventargs)
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        'this script creates rubber band and communicates with form
        'to sent to all related nodes

        If mbMouseDown Then
            ' The band is rebuilt on each move as a rectangle from the press point to the current
            ' point; the corner order p1, p2, p4, p3 traces its outline.
            Dim p1 As Point = New Point(moMouseDownPt.X, moMouseDownPt.Y)
            Dim p2 As Point = New Point(e.X, p1.Y)
            Dim p3 As Point = New Point(p1.X, e.Y)
            Dim p4 As Point = New Point(e.X, e.Y)

            ' The previous path is disposed before being replaced.
            If Not moRubberBand Is Nothing Then moRubberBand.Dispose()
            moRubberBand = New Drawing2D.GraphicsPath()
            moRubberBand.AddLines(New Point() {p1, p2, p4, p3})
            moRubberBand.CloseFigure()
            mbRubberBand = True
            Me.Invalidate()
        ElseIf mbRubberBand Then
            ' With the button no longer tracked but a band still flagged, a full repaint clears
            ' it.
            Me.Refresh()
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Private Sub ucWorkArea_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving the control cancels the band without raising evSelectArea.
        mbMouseDown = False
        mbRubberBand = False
        Me.Refresh()
    End Sub

    Private Sub ucWorkArea_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If (mbMouseDown AndAlso mbRubberBand) Then
            ' A region is raised only if a band was actually drawn; it is disposed right after the
            ' event, so handlers must not keep it.
            Dim loArea As New SelectAreaArgs(New Region(moRubberBand))
            RaiseEvent evSelectArea(Me, loArea)
            loArea.Region.Dispose()
        End If
        mbMouseDown = False
        mbRubberBand = False
        Me.Refresh()
    End Sub

    Private Sub ucWorkArea_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mbMouseDown AndAlso mbRubberBand Then
            ' Converts to screen coordinates because pAutoScrollAdjust expects them.
            Dim loPt As Point = Me.PointToScreen(New Point(e.X, e.Y))
            pAutoScrollAdjust(loPt.X, loPt.Y)
        End If
    End Sub
  
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The dashed band is drawn before the base painting runs.
        If mbRubberBand Then
            Dim loGr As Graphics = e.Graphics
            Using loPen As New Pen(Color.Gray)
                loPen.DashStyle = Drawing2D.DashStyle.Dash
                loGr.DrawPath(loPen, moRubberBand)
            End Using
        End If

        MyBase.OnPaint(e)
    End Sub


    Private Sub mnuLineRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLineRemove.Click
        ' Errors from evDelConnectorLine handlers are shown to the user instead of propagating.
        Try
            RaiseEvent evDelConnectorLine(Me, EventArgs.Empty)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class

''' <summary>
''' Carries the rubber band's region to evSelectArea handlers; ucWorkArea disposes the region once
''' the event returns.
''' </summary>
Friend Class SelectAreaArgs : Inherits EventArgs
    Public Region As Region
    Public Sub New(ByVal voRegion As Region)
        Region = voRegion
    End Sub
End Class
