' Presents one script element, or a bare template, on a parent control as a display control plus
' one small node control per input and per shown output, and relays their events with this object
' as sender. The display control's type is read from the template and created by reflection; nodes
' are placed around it in the parent's coordinates. Init or InitFromTemplate must run first: pInit
' builds the controls, sets the zoom, which fixes the node size, and then measures the top and
' bottom margins that pReposition uses. Positioning goes through LocationReal and Size, which move
' the display and every node together.
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Friend Class clsElement
    Private WithEvents moElem As Element
    Private moTemplate As ScriptTemplate

    Private WithEvents moElemNode As ucElementNode
    ''' <summary>
    ''' Holds the same object as moElemDisplay, seen as a Control for layout, visibility and mouse
    ''' or key events.
    ''' </summary>
    Private WithEvents moElemCont As Control
    Private WithEvents moElemDisplay As IElementDisplay


    ''' <summary>
    ''' Node collections are 1-based, and their order matches the indexes passed to the display's
    ''' InputPos and OutputPos.
    ''' </summary>
    Private mcolInputs As Collection
    Private mcolOutputs As Collection

    ''' <summary>
    ''' Node edge length in pixels, set by the Zoom setter; pCalcTopBottomGap and pReposition both
    ''' depend on it.
    ''' </summary>
    Private mnNodeSize As Short
    ''' <summary>
    ''' Extra space above the display control so that input nodes, drawn above their input points,
    ''' stay inside the element's area.
    ''' </summary>
    Private mnTop As Integer
    ''' <summary>
    ''' Extra space below the display control so that output nodes, drawn below their output points,
    ''' stay inside the element's area.
    ''' </summary>
    Private mnBottomGap As Integer
    Private mbNodeMouseDown As Boolean

    Private msKey As String

    Private moParentControl As Control
    Private moLocation As Point
    ''' <summary>
    ''' Top-left of the whole element area, margins included; the display control sits mnTop pixels
    ''' below it.
    ''' </summary>
    Private moRealLocation As Point = New Point
    ''' <summary>
    ''' Total element size including mnTop and mnBottomGap; the display control gets what is left.
    ''' </summary>
    Private moSize As Size
    ''' <summary>
    ''' When True, outputs not visible externally still get nodes; InitFromTemplate sets it before
    ''' the controls are built.
    ''' </summary>
    Private mbShowHiddenOutputs As Boolean = False

    Private mcolInputToReal As Collection    'Collection pointing the real index to the hidden index
    Private mcolOutputToReal As Collection   'Collection pointing the real index to the hidden index

    Public Tag As Object

    Event evSelectElement(ByVal sender As Object, ByVal e As ElementEventArgs)
    Event evRightClick(ByVal sender As Object, ByVal e As ElementPositionEventArgs)
    Event evIOPositionChange(ByVal sender As Object, ByVal e As ElementIOEventArgs)
    Event evRequestSizeChange(ByVal sender As Object, ByVal e As ElementEventArgs)
    Event evDrag(ByVal sender As Object, ByVal e As ElementPositionEventArgs)
    Event evNodeClick(ByVal sender As Object, ByVal e As ElementIOEventArgs)
    Event evNodeLink(ByVal sender As Object, ByVal e As NodeLinkEventArgs)

    Public Event evEditProperty(ByVal sender As Object, ByVal e As ElementEventArgs)
    Public Event evKeyEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Public ReadOnly Property Key() As String
        Get
            Return msKey
        End Get
    End Property

    ''' <summary>
    ''' Only stores the value; controls are moved through LocationReal.
    ''' </summary>
    Public Property Location() As Point
        Get
            Location = moLocation
        End Get
        Set(ByVal Value As Point)
            pWriteLocation("old pos ")
            moLocation = Value
            pWriteLocation("new  pos ")
        End Set
    End Property

    ''' <summary>
    ''' Reverses the mnTop shift that pReposition applies, so the returned point is the element's
    ''' top-left rather than the display control's.
    ''' </summary>
    Public Property LocationReal() As Point
        Get
            Dim moControlLoc As Point = moElemCont.Location
            Return New Point(moControlLoc.X, moControlLoc.Y - mnTop)
        End Get
        Set(ByVal Value As Point)
            pReposition(Value, True)
        End Set
    End Property

    Private Sub pWriteLocation(ByVal vsMessage As String)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Re-marks each existing output node as hidden or not from the template, without adding or
    ''' removing nodes.
    ''' </summary>
    Public Sub UpdateNodeVisibility()
        Dim loNode As ucElementNode
        Dim loVarDef As VarDefinition

        For Each loNode In mcolOutputs
            loVarDef = moTemplate.Outputs.ItemFromKey(loNode.NodeKey)
            loNode.HiddenNode = Not moTemplate.OutputIsVisibleExternally(loNode.NodeKey)

        Next
    End Sub

    Public Property Size() As Size
        Get
            Size = moSize
        End Get
        Set(ByVal Value As Size)
            moSize = Value

            ' Passes False so the stored location is kept and only sizes and node positions are
            ' recomputed.
            pReposition(moRealLocation, False)
        End Set
    End Property

    Public Sub DoDragDrop(ByVal voObject As Object, ByVal voEffects As DragDropEffects)
        moElemCont.DoDragDrop(voObject, voEffects)
    End Sub

    ''' <summary>
    ''' Takes the display and every node off the parent and empties both node collections; the
    ''' display control field keeps its reference.
    ''' </summary>
    Public Sub Remove()
        Dim lnCount As Integer
        Dim loElemNode As ucElementNode

        moParentControl.Controls.Remove(moElemCont)

        For lnCount = 1 To mcolInputs.Count
            loElemNode = mcolInputs.Item(lnCount)
            moParentControl.Controls.Remove(loElemNode)
        Next

        mcolInputs = New Collection

        For lnCount = 1 To mcolOutputs.Count
            loElemNode = mcolOutputs.Item(lnCount)
            moParentControl.Controls.Remove(loElemNode)
        Next

        mcolOutputs = New Collection
    End Sub

    ''' <summary>
    ''' Builds the display control and all node controls and adds them hidden to the parent;
    ''' pReposition later gives them real positions.
    ''' </summary>
    Private Function pAddControl() As Control
        Dim loTemplate As FENVEVIK.VisualScribe.Engine.TemplateTypeBaseClass

        Dim lnIndex As Short
        Dim loElemNode As ucElementNode

        Dim loVarDef As VarDefinition
        Dim lbVisible As Boolean
        Dim loNewVarDef As VarDefinition

        loTemplate = moTemplate.Templates.Library.Document.Finder.Item(FindObjectType.fotScriptTemplateType, moTemplate.TemplateType)
        ' The template type names the display class; the created object must be a Control that
        ' also implements IElementDisplay, since it is assigned to both fields.
        moElemCont = CType(Activator.CreateInstance(Type.GetType(loTemplate.DisplayTypeName)), Control)
        moElemDisplay = moElemCont

        moElemCont.Visible = False

        moParentControl.Controls.AddRange(New System.Windows.Forms.Control() {moElemCont})

        If moElem Is Nothing Then
            ' The output count passed here must equal the number of output nodes built below, so
            ' display indexes and node indexes line up.
            moElemDisplay.Init(moTemplate, moTemplate.Inputs.Count, pnVisibleOutputs(moTemplate))
        Else
            moElemDisplay.Init(moElem, moElem.Template.Inputs.Count, pnVisibleOutputs(moElem.Template))
        End If

        mcolInputs = New Collection
        mcolOutputs = New Collection
        mcolOutputToReal = New Collection

        ' Every input gets a node, with no filtering by visibility.
        For lnIndex = 1 To moTemplate.Inputs.Count
            loVarDef = moTemplate.Inputs.Item(lnIndex)
            loElemNode = New ucElementNode
            loElemNode.Visible = False
            moParentControl.Controls.AddRange(New System.Windows.Forms.Control() {loElemNode})

            loElemNode.Init(msKey, True, loVarDef.Key, False, False)
            ' Placeholder position and size until pReposition lays the node out.
            loElemNode.Location = New Point(0, 0)
            loElemNode.Size = New Size(1, 1)
            loElemNode.AllowDrop = True

            mcolInputs.Add(loElemNode)

            AddHandler loElemNode.evLinkNode, AddressOf moElemNode_evLinkNode
            AddHandler loElemNode.evSelect, AddressOf moElemNode_evSelect
        Next

        For lnIndex = 1 To moTemplate.Outputs.Count
            loNewVarDef = moTemplate.Outputs.Item(lnIndex)
            lbVisible = moTemplate.OutputIsVisibleExternally(loNewVarDef.Key)
            ' With hidden outputs not shown, an output not visible externally gets no node and no
            ' entry in mcolOutputToReal.
            If mbShowHiddenOutputs OrElse lbVisible Then
                loElemNode = New ucElementNode
                loElemNode.Visible = False
                ' The tag carries the template's output index, which can differ from the node's
                ' position in mcolOutputs once outputs are skipped.
                loElemNode.Tag = "O" & CInt(lnIndex)
                moParentControl.Controls.AddRange(New System.Windows.Forms.Control() {loElemNode})

                loElemNode.Init(msKey, False, loNewVarDef.Key, False, Not lbVisible)
                loElemNode.Location = New Point(0, 0)
                loElemNode.Size = New Size(1, 1)
                loElemNode.AllowDrop = True

                mcolOutputs.Add(loElemNode)

                AddHandler loElemNode.evLinkNode, AddressOf moElemNode_evLinkNode
                AddHandler loElemNode.evSelect, AddressOf moElemNode_evSelect

                ' Maps the output key to its 1-based position among the shown nodes, for example 3
                ' when two earlier outputs were shown; OutputPos reads it back.
                mcolOutputToReal.Add(mcolOutputs.Count, loNewVarDef.Key)
            End If
        Next

        pAddControl = moElemCont
    End Function

    ''' <summary>
    ''' mnTop becomes the largest shortfall of any input's Y below the node size: with a 12-pixel
    ''' node and an input at Y = 5, mnTop is 7. mnBottomGap is the largest overhang of any output
    ''' node past the display's bottom edge, never below zero.
    ''' </summary>
    Private Sub pCalcTopBottomGap()

        Dim lnIndex As Short
        Dim loIOPos As Point


        If mcolInputs Is Nothing Then Exit Sub

        mnTop = 0
        For lnIndex = 1 To mcolInputs.Count
            loIOPos = moElemDisplay.InputPos(lnIndex)

            If loIOPos.Y + mnTop < mnNodeSize Then
                mnTop = mnNodeSize - loIOPos.Y
            End If
        Next

        mnBottomGap = 0
        For lnIndex = 1 To mcolOutputs.Count
            loIOPos = moElemDisplay.OutputPos(lnIndex)

            ' Uses the display control's height at the moment of the call, so the result depends
            ' on the size it has then; with height 100, node size 12 and an output at Y = 96, the
            ' gap is 8.
            If loIOPos.Y - moElemCont.Height + mnNodeSize > mnBottomGap Then
                mnBottomGap = loIOPos.Y - moElemCont.Height + mnNodeSize
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lays out the display control and every node from the stored real location, the current
    ''' margins and the display's reported IO positions.
    ''' </summary>
    Private Sub pReposition(ByVal voLocation As Point, Optional ByVal vbUpdateLocation As Boolean = True)
        Dim lnIndex As Short
        Dim loIOPos As Point
        Dim loNode As ucElementNode

        ' Before pAddControl has run there are no collections and nothing to place.
        If mcolInputs Is Nothing Or voLocation.Equals(Nothing) Then Exit Sub

        If vbUpdateLocation Then
            moRealLocation = voLocation
        End If

        If vbUpdateLocation Then
            ' The display control starts mnTop below the element's top so the input nodes fit
            ' above it.
            moElemCont.Location = New Point(moRealLocation.X + 0, mnTop + moRealLocation.Y)
        End If

        ' For example, a total height of 120 with mnTop 7 and mnBottomGap 8 leaves the display
        ' control 105 pixels high.
        moElemCont.Size = New Size(moSize.Width, moSize.Height - mnTop - mnBottomGap)


        For lnIndex = 1 To mcolInputs.Count
            loNode = mcolInputs.Item(lnIndex)

            loIOPos = moElemDisplay.InputPos(lnIndex)

            ' Input nodes are centred horizontally on the input point and sit directly above it;
            ' with mnTop 7, node size 12 and input Y 5, the node's top equals the element's top.
            loNode.Location = New Point(moRealLocation.X + loIOPos.X - mnNodeSize / 2, moRealLocation.Y + mnTop + loIOPos.Y - mnNodeSize)

            loNode.Size = New Size(mnNodeSize, mnNodeSize)
        Next
        For lnIndex = 1 To mcolOutputs.Count
            loNode = mcolOutputs.Item(lnIndex)

            loIOPos = moElemDisplay.OutputPos(lnIndex)

            ' As with inputs, outputs are shifted by mnTop, the same shift applied to the control.
            loNode.Location = New Point(moRealLocation.X + loIOPos.X - mnNodeSize / 2, moRealLocation.Y + mnTop + loIOPos.Y)

            loNode.Size = New Size(mnNodeSize, mnNodeSize)
        Next

    End Sub

    ''' <summary>
    ''' The nodes always follow the display control's visibility; an unchanged value returns early.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return moElemCont.Visible
        End Get
        Set(ByVal Value As Boolean)
            Dim loNode As ucElementNode

            If Value = moElemCont.Visible Then Exit Property
            moElemCont.Visible = Value
            For Each loNode In mcolInputs
                loNode.Visible = Value
            Next
            For Each loNode In mcolOutputs
                loNode.Visible = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns the centre of the input node relative to the element's top-left: the node spans node
    ''' size pixels above the shifted input point, so half of that is subtracted.
    ''' </summary>
    Public Function InputPos(ByVal vnInputIndex As Integer) As Point
        Dim loTempPos As Point

        loTempPos = moElemDisplay.InputPos(vnInputIndex)

        InputPos = New Point(loTempPos.X, loTempPos.Y + mnTop - mnNodeSize / 2)
    End Function

    ''' <summary>
    ''' The key is turned into the shown-node index through mcolOutputToReal; the result is the
    ''' centre of the output node, half a node below the shifted output point.
    ''' </summary>
    Public Function OutputPos(ByVal voVarDef As VarDefinition) As Point
        Dim loTempPos As Point

        loTempPos = moElemDisplay.OutputPos(Val(mcolOutputToReal.Item(voVarDef.Key)))

        Return New Point(loTempPos.X, loTempPos.Y + mnTop + mnNodeSize / 2)
    End Function

    ''' <summary>
    ''' Binds to another element and reinitialises the display only; the node controls and the
    ''' output index map stay as they were built.
    ''' </summary>
    Public Sub ReInit(ByRef voElement As Element)

        moElem = voElement

        msKey = moElem.Key
        moTemplate = moElem.Template

        'Refresh the element, loading it's text properties and values for the new step
        moElemDisplay.Init(voElement, voElement.Template.Inputs.Count, pnVisibleOutputs(voElement.Template))
        moElemCont.Refresh()
    End Sub

    ''' <summary>
    ''' Counts outputs the same way pAddControl filters them, so both agree on how many output nodes
    ''' exist.
    ''' </summary>
    Private Function pnVisibleOutputs(ByVal voTemplate As ScriptTemplate) As Integer
        Dim lnIndex As Integer
        Dim lnVisible As Integer

        If mbShowHiddenOutputs Then
            lnVisible = voTemplate.Outputs.Count
        Else
            With voTemplate
                For lnIndex = 1 To .Outputs.Count
                    If .OutputIsVisibleExternally(.Outputs.Item(lnIndex).Key) Then
                        lnVisible += 1
                    End If
                Next
            End With
        End If

        Return lnVisible
    End Function

    Public Sub Init(ByVal voParentControl As Control, ByRef voElement As Element, ByVal vnZoom As enumElementZoom)
        moElem = voElement

        moParentControl = voParentControl

        msKey = moElem.Key
        moTemplate = moElem.Template

        pInit(vnZoom)
    End Sub

    ''' <summary>
    ''' No element exists in this mode, so the template's own key identifies the nodes and all
    ''' outputs are shown.
    ''' </summary>
    Public Sub InitFromTemplate(ByVal voParentControl As Control, ByRef voTemplate As ScriptTemplate, ByVal vnZoom As enumElementZoom)
        moElem = Nothing

        mbShowHiddenOutputs = True

        moParentControl = voParentControl

        moTemplate = voTemplate
        msKey = moTemplate.Key

        pInit(vnZoom)
    End Sub

    ''' <summary>
    ''' Order matters: the zoom must set the node size before the margins are measured, and the
    ''' margins must exist before any reposition.
    ''' </summary>
    Private Sub pInit(ByVal vnZoom As enumElementZoom)
        pAddControl()

        Me.Zoom = vnZoom

        pCalcTopBottomGap()

        moElemCont.Refresh()

        ' Wired by hand rather than through a Handles clause, and added on every call to pInit.
        AddHandler moElemDisplay.evRequestSizeChange, AddressOf moElemEvent_evRequestSizeChange
    End Sub

    Public Function DisplayControl() As IElementDisplay
        Return moElemDisplay
    End Function

    Public Property Zoom() As enumElementZoom
        Get
            Return moElemDisplay.Zoom
        End Get
        Set(ByVal Value As enumElementZoom)
            moElemDisplay.Zoom = Value
            ' Nodes are 12 pixels at 100%, as the work area's own nodes.
            mnNodeSize = CShort(New clsZoom(Value).Scale * 12)
        End Set
    End Property

    Public Function PreferHeight() As Integer
        ' Adds the margins back so that a Size built from this height leaves the display at its
        ' preferred height after pReposition subtracts them.
        Return moElemDisplay.PreferHeight + mnTop + mnBottomGap
    End Function

    Public Function PreferWidth() As Integer
        Return moElemDisplay.PreferWidth
    End Function

    Public Property Selection() As enumElementSelection
        Get
            Return moElemDisplay.Selection
        End Get
        Set(ByVal Value As enumElementSelection)
            moElemDisplay.Selection = Value
            ' Deselecting the element also clears the selection of every node.
            If Value = enumElementSelection.esNotSelected Then
                pSelectNodes(True, -1, True)
            End If
        End Set
    End Property

    Public Sub RefreshDisplay()
        moElemDisplay.Refresh()
        ' Passing True also repaints the display's child controls.
        CType(moElemDisplay, Control).Invalidate(True)
    End Sub

    Private Sub moElemEvent_evDrag(ByVal sender As Object, ByVal e As ElementPositionEventArgs) Handles moElemDisplay.evDrag
        RaiseEvent evDrag(Me, e)
    End Sub

    Private Sub moElemEvent_evIOPositionChange(ByVal sender As Object, ByVal e As ElementIOEventArgs) Handles moElemDisplay.evIOPositionChange
        RaiseEvent evIOPositionChange(Me, e)
    End Sub

    Private Sub moElemEvent_evRequestSizeChange(ByVal sender As Object, ByVal e As ElementEventArgs)
        RaiseEvent evRequestSizeChange(Me, e)
    End Sub

    Private Sub moElemEvent_evRightClick(ByVal sender As Object, ByVal e As ElementPositionEventArgs) Handles moElemDisplay.evRightClick
        RaiseEvent evRightClick(Me, e)
    End Sub

    ''' <summary>
    ''' Selecting the element clears all node selections before the event is relayed.
    ''' </summary>
    Private Sub moElemEvent_evSelectElement(ByVal sender As Object, ByVal e As ElementEventArgs) Handles moElemDisplay.evSelectElement
        pSelectNodes(True, -1, True)

        RaiseEvent evSelectElement(Me, e)
    End Sub

    Private Sub moElemNode_evLinkNode(ByVal sender As Object, ByVal e As NodeLinkEventArgs) Handles moElemNode.evLinkNode
        RaiseEvent evNodeLink(Me, e)
    End Sub

    ''' <summary>
    ''' The element itself is deselected, and only the node with the given key on the given side
    ''' stays selected; every other node is cleared.
    ''' </summary>
    Public Sub SelectNode(ByVal vbInput As Boolean, ByVal vsNodeKey As String)
        moElemDisplay.Selection = enumElementSelection.esNotSelected
        pSelectNodes(vbInput, vsNodeKey, False)
    End Sub

    ''' <summary>
    ''' A node click deselects the element but does not mark the node selected; that happens only
    ''' through SelectNode.
    ''' </summary>
    Private Sub moElemNode_evSelect(ByVal sender As Object, ByVal e As ElementIOEventArgs) Handles moElemNode.evSelect
        moElemDisplay.Selection = enumElementSelection.esNotSelected
        RaiseEvent evNodeClick(Me, e)
    End Sub

    ''' <summary>
    ''' Inputs can match only when vbInput is True and outputs only when it is False; with
    ''' vbClearAll every node is cleared whatever key is passed.
    ''' </summary>
    Private Sub pSelectNodes(ByVal vbInput As Boolean, ByVal vsNodeKey As String, ByVal vbClearAll As Boolean)
        Dim lnIndex As Integer
        Dim loNode As ucElementNode

        For lnIndex = 1 To mcolInputs.Count
            loNode = mcolInputs.Item(lnIndex)

            'Compare key, but if clear all then clear everything
            If loNode.NodeKey = vsNodeKey AndAlso _
                vbInput AndAlso _
                Not vbClearAll Then

                loNode.Selected = True
            Else
                loNode.Selected = False
            End If
        Next

        For lnIndex = 1 To mcolOutputs.Count
            loNode = mcolOutputs.Item(lnIndex)
            'Compare key
            If loNode.NodeKey = vsNodeKey AndAlso _
                Not vbInput AndAlso _
                Not vbClearAll Then

                loNode.Selected = True
            Else
                loNode.Selected = False
            End If
        Next

    End Sub

    Private Sub moElem_NameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moElem.NameChanged
        On Error Resume Next

        moElemDisplay.Refresh()
        CType(moElemDisplay, Control).Invalidate()
    End Sub

    Private Sub moElemCont_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles moElemCont.DoubleClick
        ' A double-click on the display asks listeners to edit this element's properties,
        ' identified by its key.
        RaiseEvent evEditProperty(Me, New ElementEventArgs(msKey))
    End Sub

    ''' <summary>
    ''' Key presses and key releases are both relayed through the same event, with this object as
    ''' sender.
    ''' </summary>
    Private Sub moElemCont_KeyDownUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles moElemCont.KeyDown, moElemCont.KeyUp
        RaiseEvent evKeyEvent(Me, e)
    End Sub

End Class
