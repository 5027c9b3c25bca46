' Windows Forms work area that shows one Elements collection as element controls, lays them out by
' stored X position and vertical position, and turns mouse, menu and keyboard actions into changes
' to the engine objects. Init or RefreshForm calls pRedraw, which reuses or creates clsElement
' controls through pAddControl and places them with pPositionControls. pPositionControls also
' fills mcolPositions, which pnYCoordToVerPos and pGetRealPoints use to turn drop points back into
' stored positions. Edits such as linking, dropping, moving, zooming and deleting go through the
' shared moSnapShot/moUndo pair: a snapshot is taken, the change is made, and pValidateSnapShot
' commits it under a description and opens the next snapshot. The form reports changes to its host
' through the public events and rebuilds itself after an undo that touches its elements.
Option Explicit On 

Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Friend Class frmElements
    Inherits System.Windows.Forms.Form
    Implements IUndoForm

    ''' <summary>
    ''' Bit flags tested with And in pRedraw, so a caller can ask for repositioning alone or for a
    ''' full reload of the controls.
    ''' </summary>
    Private Enum RedrawType
        rtReposition = 1
        rtReloadControls = 2
    End Enum
    ''' <summary>
    ''' One laid-out element: its stored vertical position, the pixel top it was drawn at, and its
    ''' element key. pPositionControls builds these in display order so Y pixels can be mapped back
    ''' to vertical positions.
    ''' </summary>
    Private Class CoordMatch
        Public VerticalPosition As Int32
        Public YPos As Int32
        Public Key As String
    End Class

    ''' <summary>
    ''' Named by the Handles clauses of the control event handlers. Each control is actually wired
    ''' with AddHandler in pAddControl, and unwired again in pUnhookControlEvents.
    ''' </summary>
    Private WithEvents moElemEvent As clsElement

    Private moDoc As Document
    ''' <summary>
    ''' The collection this work area shows. Its ParentElement is the container element, and it is
    ''' the Nothing-parent case that makes the area the main one.
    ''' </summary>
    Private WithEvents moElements As Engine.Elements
    Private msBaseElementKey As String

    ''' <summary>
    ''' Read from the collection's WORKAREA custom property in Init and written back by pNewZoom, so
    ''' each work area keeps its own zoom.
    ''' </summary>
    Private mnZoom As enumElementZoom = 0
    Private msngXScale As Single
    ''' <summary>
    ''' Pixels per vertical position unit: the zoom scale times 20, set in pRedraw.
    ''' </summary>
    Private msngYScale As Single
    Private mnMaxPosition As Integer = 0
    Private mnMinPosition As Integer = 0

    ''' <summary>
    ''' CoordMatch entries keyed by element key, in the order of moElements, rebuilt on every
    ''' pPositionControls call.
    ''' </summary>
    Private mcolPositions As Collection
    ''' <summary>
    ''' clsElement controls keyed by element key; every element of moElements has exactly one entry
    ''' after pRedraw with reload.
    ''' </summary>
    Private mcolControls As New Collection

    Private mbIsRoot As Boolean

    Private mcolLines As Collection
    Private moSelection As ElemSelection
    ''' <summary>
    ''' Non-Nothing while a node rather than a whole element is selected. ProcessKey then deletes
    ''' the node's links instead of the elements.
    ''' </summary>
    Private moElemVarDefSingleSelect As VarDefinition 'The VarDefinition of the node that is selected for linking up

    Private mbShiftDown As Boolean = False
    Private mbCtrlDown As Boolean = False

    Private mbIgnoreEvents As Boolean = False

    Private moWorkAreaScrollPos As Point

    Private mbHasFocus As Boolean = False
    Private mbNeedToSetScrollPosition As Boolean = False
    ''' <summary>
    ''' True while this form itself initialises or moves controls, so size-change events from those
    ''' controls do not trigger an extra full redraw of the work area.
    ''' </summary>
    Private mbAddingControl As Boolean = False

    ''' <summary>
    ''' Sub-element list items of the last right-click menu, keyed by their menu text, so
    ''' cmnuEditSubElements_Click can find the item from the clicked MenuItem.
    ''' </summary>
    Private mcolCurSubItems As Collection

    Private msRenameOldValue As String

    ''' <summary>
    ''' Set by the undo handlers when a rollback affected this form; UndoComplete then
    ''' re-initialises or closes the form.
    ''' </summary>
    Private mbInitRequired As Boolean = False

    Private mimlIcons As ImageList
    ''' <summary>
    ''' Guide line index while dragging; -1 stands for none, and DragLeave repaints only when a line
    ''' was set.
    ''' </summary>
    Private mnLastGuideLine As Int32 = -1
    Private msHelpFile As String = ""

    Public Event evNodeSelected(ByVal sender As Object, ByVal e As ElementNodeEventArgs)
    Public Event evElementsSelected(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
    Public Event evElementNameChanged(ByVal sender As Object, ByVal e As Engine.ElementEventArgs)
    Public Event evShowElements(ByVal sender As Object, ByVal e As SubElementEventArgs)
    Public Event evGenerateElement(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
    Public Event evMessage(ByVal sender As Object, ByVal e As Engine.StatusMessageEventArgs)
    Public Event evElementAdded(ByVal sender As Object, ByVal e As Engine.ElementEventArgs)
    Public Event evElementsDeleted(ByVal sender As Object, ByVal e As Utility.ElementsEventArgs)
    Public Event evZoomChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Base element key joined with the sub-element info key of the shown collection.
    ''' </summary>
    Public ReadOnly Property ContainerKey() As String
        Get
            Return msBaseElementKey & moElements.SubElementInfo.Key
        End Get
    End Property

    Public ReadOnly Property ElementKey() As String
        Get
            Return msBaseElementKey
        End Get
    End Property

    ''' <summary>
    ''' May be called again on a live form: RefreshForm, a tree drop and undo all re-enter here, and
    ''' pRedraw then reuses the existing controls by key instead of recreating them.
    ''' </summary>
    Public Sub Init(ByVal voBaseElement As Engine.Element, ByVal voElements As Engine.Elements, ByVal vimlIcons As ImageList)

        mbIsRoot = voBaseElement.ParentElements Is Nothing


        SetFormIcon(Me, vimlIcons, 10)

        moSelection = New ElemSelection
        moDoc = voElements.Document
        moElements = voElements

        msBaseElementKey = voBaseElement.Key
        mimlIcons = vimlIcons

        ' Val of a missing or empty setting yields 0, which is converted into the enum as the zoom
        ' value.
        mnZoom = CType(Val(voElements.CustomProperties.SubItem("WORKAREA").SubItem("Zoom").Value("Value")), enumElementZoom)

        pRedraw(RedrawType.rtReloadControls)

        Text = psTitle()

    End Sub

    ''' <summary>
    ''' Reloads the whole form from the same collection; other forms call this after a drag or paste
    ''' has changed their elements.
    ''' </summary>
    Public Sub RefreshForm()

        Init(moElements.ParentElement, moElements, mimlIcons)

    End Sub

    Private Function psTitle() As String

        ' The main area shows "WorkArea (Main)"; others show the container name in quotes followed
        ' by the sub-element description. tmrName_Tick recomputes this so a rename of the
        ' container reaches the caption.
        psTitle = "WorkArea (" & IIf(mbIsRoot, "Main", "'" & moElements.ParentElement.Name & "' " & moElements.SubElementInfo.Description) & ")"

    End Function

    ''' <summary>
    ''' Walks mcolPositions in display order to the first element drawn below the point, then counts
    ''' back whole scaled units from it. Example: YScale 20, element at YPos 200 with vertical
    ''' position 10, Y 150: Fix((200-150)/20) = 2, giving 8.
    ''' </summary>
    Private Function pnYCoordToVerPos(ByVal vnYCoord As Int32) As Int32
        'Given the absolute Y-coordinate, returns the respective vertical position
        Dim loPos As CoordMatch = Nothing
        Dim bPositions As Boolean
        Dim loCurPos As CoordMatch
        Dim lnOff As Int32

        ' With no layout yet, or an empty area, every point maps to vertical position 1.
        If mcolPositions Is Nothing Then
            pnYCoordToVerPos = 1
        Else
            If mcolPositions.Count = 0 Then
                pnYCoordToVerPos = 1
            Else
                ' If no element lies below the point, the loop runs to its end and loPos keeps the
                ' last element, so the offset becomes negative and the result lies beyond that
                ' element's position.
                For Each loPos In mcolPositions
                    If loPos.YPos > vnYCoord Then
                        bPositions = True
                        Exit For
                    Else
                        loCurPos = loPos
                    End If
                Next
                lnOff = CInt(Fix((loPos.YPos - vnYCoord) / msngYScale))
                pnYCoordToVerPos = loPos.VerticalPosition - lnOff
            End If
        End If
    End Function

    ''' <summary>
    ''' vnZoom is passed on unchanged to the work area's line refresh; -1 is the default used by
    ''' callers that are not changing zoom.
    ''' </summary>
    Private Sub pRedraw(ByVal vnRedrawType As RedrawType, Optional ByVal vnZoom As enumElementZoom = -1)

        Dim lnIdx As Int16
        Dim loElem As Engine.Element
        Dim loCol As Collection
        Dim loClsElem As clsElement

        ' The menu ticks are reset and then only the one matching mnZoom is set, so exactly one
        ' zoom item is checked for the four known values.
        Dim loZoom As New clsZoom(mnZoom)

        mnuViewZoom100.Checked = False
        mnuViewZoom150.Checked = False
        mnuViewZoom50.Checked = False
        mnuViewZoom75.Checked = False

        msngXScale = loZoom.Scale
        msngYScale = loZoom.Scale * 20

        Select Case mnZoom
            Case enumElementZoom.ezZoom50
                mnuViewZoom50.Checked = True
            Case enumElementZoom.ezZoom75
                mnuViewZoom75.Checked = True
            Case enumElementZoom.ezZoom100
                mnuViewZoom100.Checked = True
            Case enumElementZoom.ezZoom150
                mnuViewZoom150.Checked = True
        End Select
        '- Do we need to reload controls?
        If (vnRedrawType And RedrawType.rtReloadControls) Then
            '- Before anything else we try to find controls to delete/move about
            loCol = mcolControls
            mcolControls = New Collection
            
            For Each loClsElem In loCol
                loClsElem.Tag = 0
            Next loClsElem

            For lnIdx = 1 To moElements.Count
                loElem = moElements.Item(lnIdx)
                loClsElem = pAddControl(loElem, loCol)
            Next lnIdx

            '- Unhook controls left in collection
            For lnIdx = loCol.Count To 1 Step -1
                loClsElem = CType(loCol.Item(lnIdx), clsElement)
                If loClsElem.Tag = 0 Then
                    pUnhookControlEvents(loClsElem)
                    loClsElem.Remove()
                End If
            Next lnIdx

        End If

        ' Any redraw repositions; the work area is re-initialised with the new control collection
        ' only on a reload, before positioning needs its coordinate mapping.
        If vnRedrawType And (RedrawType.rtReloadControls Or RedrawType.rtReposition) Then
            If (vnRedrawType And RedrawType.rtReloadControls) Then uWorkArea.Init(moElements.ParentElement, moElements, mcolControls)

            pPositionControls(vnZoom)
            For Each loClsElem In mcolControls
                loClsElem.Visible = True
            Next loClsElem
        End If

    End Sub

    Private Sub pDrawLines(Optional ByVal vnZoom As enumElementZoom = -1)

        uWorkArea.RefreshAll(vnZoom)

    End Sub

    ''' <summary>
    ''' Without vcolExisting, or when the key is not in it, the lookup throws and the Catch branch
    ''' builds a new control, so the Try doubles as the "reuse or create" decision.
    ''' </summary>
    Private Function pAddControl(ByVal voElem As Engine.Element, Optional ByVal vcolExisting As Collection = Nothing) As clsElement

        Dim loClsElem As clsElement
        Dim bIsNew As Boolean = False

        Try
            loClsElem = CType(vcolExisting.Item(voElem.Key), clsElement)

            ' Taken out of the old collection so the sweep in pRedraw does not remove it.
            vcolExisting.Remove(voElem.Key)

            mcolControls.Add(loClsElem, voElem.Key)


            ' ReInit can raise size events; the flag keeps those from redrawing the whole area
            ' mid-reload.
            mbAddingControl = True

            loClsElem.ReInit(voElem)

            mbAddingControl = False
        Catch
            mbAddingControl = False
            loClsElem = New clsElement
            bIsNew = True

            ' Every handler added here must be removed in pUnhookControlEvents, which is called
            ' before a control is dropped.
            AddHandler loClsElem.evDrag, AddressOf moElemDisplay_evDrag
            AddHandler loClsElem.evIOPositionChange, AddressOf moElemDisplay_evIOPositionChange
            AddHandler loClsElem.evRequestSizeChange, AddressOf moElemDisplay_evRequestSizeChange
            AddHandler loClsElem.evRightClick, AddressOf moElemDisplay_evRightClick
            AddHandler loClsElem.evSelectElement, AddressOf moElemDisplay_evSelectElement
            AddHandler loClsElem.evNodeLink, AddressOf moElemEvent_evNodeLink
            AddHandler loClsElem.evNodeClick, AddressOf moElemEvent_evNodeClick
            AddHandler loClsElem.evEditProperty, AddressOf moElemEvent_evEditProperty

            AddHandler loClsElem.evKeyEvent, AddressOf moElemEvent_evKeyEvent
            mcolControls.Add(loClsElem, voElem.Key)

        End Try

        ' Marks the control as still in use for the sweep in pRedraw.
        loClsElem.Tag = 1

        If bIsNew Then

            '- Adding the new data is creating events for which we're
            '- ignoring them since we are the ones creating this control!
            mbAddingControl = True

            loClsElem.Init(uWorkArea, voElem, mnZoom)
            mbAddingControl = False
        End If

        pAddControl = loClsElem

    End Function

    ''' <summary>
    ''' Removes exactly the handlers added in pAddControl, so a removed control no longer calls back
    ''' into this form.
    ''' </summary>
    Private Sub pUnhookControlEvents(ByVal voControl As clsElement)

        RemoveHandler voControl.evDrag, AddressOf moElemDisplay_evDrag
        RemoveHandler voControl.evIOPositionChange, AddressOf moElemDisplay_evIOPositionChange
        RemoveHandler voControl.evRequestSizeChange, AddressOf moElemDisplay_evRequestSizeChange
        RemoveHandler voControl.evRightClick, AddressOf moElemDisplay_evRightClick
        RemoveHandler voControl.evSelectElement, AddressOf moElemDisplay_evSelectElement
        RemoveHandler voControl.evNodeLink, AddressOf moElemEvent_evNodeLink
        RemoveHandler voControl.evNodeClick, AddressOf moElemEvent_evNodeClick
        RemoveHandler voControl.evEditProperty, AddressOf moElemEvent_evEditProperty

        RemoveHandler voControl.evKeyEvent, AddressOf moElemEvent_evKeyEvent

    End Sub

    ''' <summary>
    ''' The key must be present in mcolControls; the Item call throws otherwise.
    ''' </summary>
    Private Sub pRemoveControl(ByVal vsElemKey As String)

        Dim loClsElem As clsElement

        loClsElem = CType(mcolControls.Item(vsElemKey), clsElement)

        pUnhookControlEvents(loClsElem)

        loClsElem.Remove()

        mcolControls.Remove(vsElemKey)
    End Sub


    ''' <summary>
    ''' Builds pixel tops cumulatively in the order of moElements: each element starts below the
    ''' previous one's preferred height plus the gap in vertical position units times the Y scale.
    ''' Example, YScale 20: first element at position 3 gets top 60; with height 40 the running top
    ''' is 100, and a next element at position 5 gets 100 + 20*2 = 140.
    ''' </summary>
    Private Sub pPositionControls(Optional ByVal vnZoom As enumElementZoom = -1)
        'Dumb method that only restores the controls to their object correct position
        Dim lnIdx As Int32
        Dim loMatch As CoordMatch
        Dim loElem As Element
        Dim loCont As clsElement
        Dim loNewPos As Point

        Dim lnTop As Int32 = 0
        Dim lnLastOffset As Int32 = 0

        mcolPositions = New Collection
        ' Size events raised while controls are moved and rezoomed are ignored here; pDrawLines at
        ' the end refreshes the work area once.
        mbAddingControl = True

        For lnIdx = 1 To moElements.Count
            loElem = moElements.Item(lnIdx)
            loCont = CType(mcolControls.Item(loElem.Key), clsElement)
            loCont.Zoom = mnZoom

            lnTop = CInt(lnTop + msngYScale * (loElem.VerticalPosition - lnLastOffset))

            ' The stored Xpos is in unscaled units; multiplying by the X scale gives the pixel
            ' left edge.
            loNewPos = New Point(CInt(Val(loElem.Properties.SubItem("GUI").Value("Xpos")) * msngXScale), lnTop)
            loCont.Location = loNewPos
            ' LocationReal keeps the position in the work area's unscrolled coordinates, which
            ' pSizeRename uses to place the rename box.
            loCont.LocationReal = uWorkArea.PointToRealPoint(loNewPos)

            loMatch = New CoordMatch
            loMatch.Key = loElem.Key
            loMatch.VerticalPosition = loElem.VerticalPosition
            lnLastOffset = loElem.VerticalPosition

            loMatch.YPos = lnTop

            mcolPositions.Add(loMatch, loElem.Key)

            lnTop = lnTop + loCont.PreferHeight
        Next

        mbAddingControl = False
        pDrawLines(vnZoom)

    End Sub

    Private Sub moElemDisplay_evIOPositionChange(ByVal sender As Object, ByVal e As ElementIOEventArgs) Handles moElemEvent.evIOPositionChange
    End Sub

    ''' <summary>
    ''' Keyed by the element in the event; the control must be in mcolControls or the lookup throws
    ''' and the error is shown.
    ''' </summary>
    Private Sub moElemDisplay_evRequestSizeChange(ByVal sender As Object, ByVal e As Engine.ElementEventArgs) Handles moElemEvent.evRequestSizeChange
        Dim loElem As clsElement
        Dim loNewSize As Size

        '--- changing the size of an event can cause some RARE re-entrant behavior
        '--- to be triggered.  To avoid this we check if anything has actually
        '--- changed ... if not, we can skip the rest of this routine
        Try
            loElem = CType(mcolControls.Item(e.ElementKey), clsElement)

            loNewSize = New Size(loElem.PreferWidth, loElem.PreferHeight)
            If Not loNewSize.Equals(loElem.Size) Then

                ' The real location is taken again before resizing, so it matches the current
                ' scroll state of the work area.
                loElem.LocationReal = uWorkArea.PointToRealPoint(loElem.Location)
                loElem.Size = loNewSize
                If Not mbAddingControl Then

                    uWorkArea.RefreshAll(-1)

                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Builds a fresh context menu on each right click, only when something is selected. For a
    ''' single selection it adds one "Edit ..." item per sub-element list of the element's template
    ''' type, any custom items, and a help item enabled only when the template's help file exists;
    ''' the designer menu is then merged in.
    ''' </summary>
    Private Sub moElemDisplay_evRightClick(ByVal sender As Object, ByVal e As ElementPositionEventArgs) Handles moElemEvent.evRightClick
        Dim loInMenu As New ContextMenu
        Dim loCol As Collection = Nothing
        Dim loItem As SubElementsItem
        Dim loNewMenu As MenuItem
        Dim loParentMenu As MenuItem
        Dim loTemplateType As TemplateTypeBaseClass

        Try
            If moSelection.Count Then

                '- add any of the old menu item for showing all elements

                If moSelection.IsSingleSelect Then
                    ' The template type comes from the document's finder; a Nothing result or a
                    ' throwing SubElementsList leaves loCol Nothing and no sub-element items are
                    ' added.
                    loTemplateType = CType(moDoc.Finder.Item(FindObjectType.fotScriptTemplateType, moSelection.SingleElem.Template.TemplateType), TemplateTypeBaseClass)
                    If Not (loTemplateType Is Nothing) Then
                        Try
                            loCol = Nothing
                            loCol = loTemplateType.SubElementsList(moSelection.SingleElem)
                        Catch
                            'do nothing
                        End Try
                        If Not loCol Is Nothing Then
                            If loCol.Count > 0 Then
                                With loInMenu.MenuItems
                                    loParentMenu = .Add("-")
                                    ' MergeOrder 200 places the separator and the sub-element
                                    ' items after the merged designer items with lower orders.
                                    loParentMenu.MergeOrder = 200
                                    mcolCurSubItems = New Collection
                                    For Each loItem In loCol
                                        loNewMenu = New MenuItem("Edit " & loItem.Description, New EventHandler(AddressOf cmnuEditSubElements_Click))
                                        loNewMenu.MergeOrder = 200
                                        .Add(loNewMenu)
                                        ' Keyed by menu text, so two sub-element lists with the
                                        ' same description would collide here and the Add would
                                        ' throw.
                                        mcolCurSubItems.Add(loItem, loNewMenu.Text)
                                    Next loItem
                                End With
                            End If
                        End If
                    End If
                    'CustomMenuItems
                    pShowCustomMenuItems(loInMenu, moSelection.SingleElem)
                    mnuElemHelp.Text = "Help on '" & moSelection.SingleElem.Template.Name & "'"
                    ' Kept in a field because mnuElemHelp_Click opens it later; an empty string
                    ' there means no help.
                    msHelpFile = TemplateHelpFile(moSelection.SingleElem.Template)
                    If System.IO.File.Exists(msHelpFile) Then
                        mnuElemHelp.Enabled = True
                    Else
                        msHelpFile = ""
                        mnuElemHelp.Enabled = False
                    End If
                    mnuElemHelp.Visible = True
                    mnuElemProperties.Enabled = True
                    mnuElemRename.Enabled = True
                    mnuElemHelpBar.Visible = True
                Else
                    mnuElemProperties.Enabled = False
                    mnuElemHelp.Visible = False
                    mnuElemRename.Enabled = False
                    mnuElemHelpBar.Visible = False
                End If
                '- Merge the context menu stated in this file to the selection menu. Under Mono the merged
                '- items are copies, so they are made once the items above are set.
                loInMenu.MergeMenu(cmnuElemRightClick)
                loInMenu.Show(CType(mcolControls.Item(e.ElementKey), clsElement).DisplayControl(), e.Point)

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' clsCustomMenu.GetMenu fills loParentMenu through ByRef and returns how many items it made;
    ''' only a positive count adds a separator at MergeOrder 51 and merges the items into the menu.
    ''' </summary>
    Private Sub pShowCustomMenuItems(ByVal voInMenu As ContextMenu, ByVal voElement As Element)
        Dim loParentMenu As MenuItem = Nothing
        Dim loSep As MenuItem

        Dim loCustom As New clsCustomMenu
        loCustom.ClickHandler = New EventHandler(AddressOf mnuCustomItem_Click)
        loCustom.ListClickHandler = New EventHandler(AddressOf mnuCustomItem_Check)
        loCustom.ForMenu = voInMenu
        If loCustom.GetMenu(voElement, loParentMenu, "") > 0 Then
            loSep = loParentMenu.MenuItems.Add("-")
            loSep.MergeOrder = 51
            voInMenu.MergeMenu(loParentMenu)
        End If
    End Sub

    ''' <summary>
    ''' Click handler for entries of a list-type custom menu. It shows the list control, snapshots
    ''' the element's properties, selects the clicked entry in the control, ticks only that entry
    ''' among its siblings and tells the element its property data changed.
    ''' </summary>
    Private Sub mnuCustomItem_Check(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim loListMenu As IMenuList
        Dim loRoot As clsCustomMenu.IdentifierItem
        Dim loMi As MenuItem
        Dim loListItem As MenuItem
        Dim loParmenu As Menu
        Dim loSnapShot As ProjectSnapShot
        Dim lsDesc As String

        Try
            loMi = CType(sender, MenuItem)

            If TypeOf loMi Is CustomMenuItem Then
                ' The identifier of the clicked item carries the element, its property definition
                ' and the control that edits it.
                loRoot = CType(CType(loMi, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)
                loListMenu = CType(loRoot.Control, IMenuList)
                poLoadPropertyControl(CType(loListMenu, Control))
                Try

                    loSnapShot = moUndo.GetSnapShot(loRoot.Element, ProjectUndo.ElementSnapShotType.Properties)
                    If loRoot.Element Is moDoc.DocumentElement Then
                        ' The project's own element gets the "Project Property" wording; any other
                        ' element is named in the undo text.
                        lsDesc = "Editing of Project Property '" & loRoot.VarDef.Name & "'"
                    Else
                        lsDesc = "Editing of Property '" & loRoot.VarDef.Name & "' of " & "Element '" & loRoot.Element.Name & "'"
                    End If
                    loSnapShot.Validate(lsDesc, False)

                    loListMenu.SelectItem(loMi.Text)
                    loParmenu = loMi.Parent
                    For Each loListItem In loParmenu.MenuItems
                        loListItem.Checked = CBool(loListItem Is loMi)
                    Next loListItem

                    loRoot.Element.PropertyDataChanged()

                Catch ex As System.Exception
                    ' The property control is taken off the hidden panel before the error is
                    ' passed on to the outer handler.
                    Call pUnloadPropertyControl()
                    Throw ex
                End Try
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Forwards messages from a custom menu entry as this form's own evMessage, so the host shows
    ''' them.
    ''' </summary>
    Private Sub MenuClick_StatusMessage(ByVal sender As Object, ByVal e As Engine.StatusMessageEventArgs)
        RaiseEvent evMessage(Me, e)
    End Sub

    ''' <summary>
    ''' Runs a custom menu action: its control is parked on the hidden panel, the element's
    ''' properties are snapshotted, the control's MenuClick runs with its status messages forwarded,
    ''' then the panel is cleared, the element is told its data changed and the snapshot is
    ''' validated with a readable description.
    ''' </summary>
    Private Sub mnuCustomItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim loItem As IMenuEntry
        Dim loRoot As clsCustomMenu.IdentifierItem = Nothing
        Dim loCont As Control = Nothing
        Dim loSnapShot As ProjectSnapShot
        Dim lsDesc As String

        If TypeOf sender Is CustomMenuItem Then
            Try
                ' A sender without a usable identifier leaves loCont Nothing and the click does
                ' nothing.
                Try
                    loRoot = CType(CType(sender, CustomMenuItem).Identifier, clsCustomMenu.IdentifierItem)
                    loCont = loRoot.Control
                Catch ex1 As Exception
                    'Do nothing
                End Try
                If Not loCont Is Nothing Then
                    poLoadPropertyControl(loCont)
                    Try
                        If TypeOf loCont Is IMenuEntry Then
                            loItem = CType(loCont, IMenuEntry)
                            AddHandler loItem.StatusMessage, AddressOf MenuClick_StatusMessage
                            loSnapShot = moUndo.GetSnapShot(loRoot.Element, ProjectUndo.ElementSnapShotType.Properties)
                            Try
                                loItem.MenuClick()
                            Finally
                                ' The message handler is removed even when MenuClick throws, so
                                ' repeated clicks never stack handlers.
                                RemoveHandler loItem.StatusMessage, AddressOf MenuClick_StatusMessage
                            End Try

                            pUnloadPropertyControl()
                            loRoot.Element.PropertyDataChanged()
                            'Determine the text to use
                            If loRoot.Element Is moDoc.DocumentElement Then
                                lsDesc = "Editing of Project Property '" & loRoot.VarDef.Name & "'"
                            Else
                                lsDesc = "Editing of Property '" & loRoot.VarDef.Name & "' of " & "Element '" & loRoot.Element.Name & "'"
                            End If
                            loSnapShot.Validate(lsDesc, False)
                        Else
                            ' Controls that do not implement IMenuEntry cannot be clicked; the
                            ' error goes through the cleanup below.
                            Throw New System.ApplicationException("Unable to Perform click operation for this item")
                        End If
                    Catch ex As System.Exception
                        Try
                            pUnloadPropertyControl()
                        Catch
                            'do nothing
                        End Try
                        LogAndThrow(ex)
                    End Try
                End If
            Catch ex As Exception
                ShowError(ex, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds the control to pnlMenuClick only when its Container is Nothing; on failure the panel is
    ''' cleared.
    ''' </summary>
    Private Function poLoadPropertyControl(ByVal voCont As Control) As Control

        Dim loReturn As Control = Nothing

        Try

            If voCont.Container Is Nothing Then
                Me.pnlMenuClick.Controls.AddRange(New Control() {voCont})
            End If

        Catch ex As Exception
            Try
                loReturn = Nothing
                pUnloadPropertyControl()
            Catch ex2 As Exception
                Throw ex2
            End Try
        End Try

        poLoadPropertyControl = loReturn

    End Function

    ''' <summary>
    ''' Removes index 0 until the panel is empty, as removal shifts the remaining controls down.
    ''' </summary>
    Private Sub pUnloadPropertyControl()

        Do While pnlMenuClick.Controls.Count > 0
            pnlMenuClick.Controls.Remove(pnlMenuClick.Controls.Item(0))
        Loop

    End Sub

    ''' <summary>
    ''' The clicked item's text finds the sub-element list stored by the right-click handler; the
    ''' host is asked to show that list of the selected element.
    ''' </summary>
    Private Sub cmnuEditSubElements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim loItem As MenuItem
        Dim loSubElem As SubElementsItem
        Try
            loItem = CType(sender, MenuItem)
            loSubElem = CType(mcolCurSubItems.Item(loItem.Text), SubElementsItem)

            RaiseEvent evShowElements(Me, New SubElementEventArgs(moSelection.SingleElem.Key, moSelection.SingleElem.SubElements(loSubElem.Key)))

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Clicking an element that is already part of a multi-selection keeps the whole selection, so
    ''' a group can be dragged; otherwise it becomes the only selected element and any rename in
    ''' progress is closed.
    ''' </summary>
    Private Sub moElemDisplay_evSelectElement(ByVal sender As Object, ByVal e As Engine.ElementEventArgs) Handles moElemEvent.evSelectElement, uWorkArea.evSelectElement
        Dim loElemCont As clsElement

        Try
            moElemVarDefSingleSelect = Nothing
            ' Passing an empty node key selects the element in the work area without choosing a
            ' node.
            uWorkArea.SelectNode(e.ElementKey, True, "")

            If moSelection.IsSelected(moElements.Item(e.ElementKey)) AndAlso moSelection.Count() > 1 Then
                'do nothing, leave the selection as is
            Else
                moSelection.SingleElem = Nothing
                pHideRenamePanel()
                pSelectCorrectElement(e.ElementKey)
                Try
                    ' The control lookup can fail for keys not in this area, which is ignored.
                    loElemCont = CType(mcolControls.Item(e.ElementKey), clsElement)
                    loElemCont.Selection = enumElementSelection.esSelected
                Catch
                End Try
            End If

            ' A Nothing SingleElem here means no control matched the key, and then no selection
            ' event is raised.
            If Not (moSelection.SingleElem Is Nothing) Then
                RaiseEvent evElementsSelected(Me, New Utility.ElementsEventArgs(moSelection.ElementKeys))
            End If

            pGetFocus()

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pGetFocus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Sets SingleElem to the element with the given key and marks every other control as not
    ''' selected; the matching control's own state is left to the caller. An empty key matches none,
    ''' which deselects all.
    ''' </summary>
    Private Sub pSelectCorrectElement(ByVal vsSelectElemKey As String)

        Dim loPos As CoordMatch
        Dim lnIndex As Int32
        Dim loControl As clsElement

        For lnIndex = 1 To mcolPositions.Count
            loPos = CType(mcolPositions.Item(lnIndex), CoordMatch)
            '- Unselect any previously selected item
            loControl = CType(mcolControls.Item(loPos.Key), clsElement)

            If vsSelectElemKey = loPos.Key Then
                moSelection.SingleElem = moElements.Item(vsSelectElemKey)
            Else
                loControl.Selection = enumElementSelection.esNotSelected
            End If
        Next lnIndex
    End Sub

    ''' <summary>
    ''' Ctrl held at the last key event makes the drag a copy, otherwise a move. ElementsDrag
    ''' carries the selection, the grab point, the dragged element and this form, which DragDrop
    ''' needs.
    ''' </summary>
    Private Sub moElemDisplay_evDrag(ByVal sender As Object, ByVal e As ElementPositionEventArgs) Handles moElemEvent.evDrag
        Dim loElem As clsElement

        Try
            loElem = CType(mcolControls.Item(e.ElementKey), clsElement)
            loElem.DoDragDrop(New ElementsDrag(moSelection, e.Point, moElements.Item(e.ElementKey), Me), CType(IIf(mbCtrlDown, DragDropEffects.Copy, DragDropEffects.Move), DragDropEffects))
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Selects one input or output node of an element and reports it with evNodeSelected. The
    ''' element is found document-wide, so it can belong to another area; the node's definition is
    ''' kept in moElemVarDefSingleSelect so Delete removes its links.
    ''' </summary>
    Private Sub pSelectNode(ByVal vsElementKey As String, ByVal vbInput As Boolean, ByVal vsNodeKey As String)
        Dim loElem As Element
        Dim loVarDef As VarDefinition

        loElem = CType(moElements.Document.Finder().Item(FindObjectType.fotElement, vsElementKey), Element)
        moElemVarDefSingleSelect = Nothing

        uWorkArea.SelectNode(vsElementKey, vbInput, vsNodeKey)
        pSelectCorrectElement(vsElementKey)

        Try
            ' Fails when the element has no control in this form, which is expected when the node
            ' belongs to another graph.
            CType(mcolControls.Item(vsElementKey), clsElement).SelectNode(vbInput, vsNodeKey)

        Catch
            'do nothing: getting focus to another graph!
        End Try


        With loElem
            If vbInput Then
                loVarDef = .Template.Inputs.ItemFromKey(vsNodeKey)
            Else
                loVarDef = .Template.Outputs.ItemFromKey(vsNodeKey)
            End If
            RaiseEvent evNodeSelected(Me, New ElementNodeEventArgs(.Key, loVarDef))
        End With

        ' Only fills SingleElem when nothing matched in this form, so the selection still names
        ' the element that owns the node.
        If moSelection.SingleElem Is Nothing Then moSelection.SingleElem = loElem

        moElemVarDefSingleSelect = loVarDef

        pGetFocus()

    End Sub

    ''' <summary>
    ''' Any existing element selection is cleared before the node becomes the selection.
    ''' </summary>
    Private Sub moElemEvent_evNodeClick(ByVal sender As Object, ByVal e As ElementIOEventArgs) Handles moElemEvent.evNodeClick, uWorkArea.evNodeSelect
        Try
            moSelection.Clear()
            pSelectNode(e.ElementKey, e.Input, e.NodeKey)

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts three kinds of link, checked top to bottom with Select Case True so the first true
    ''' case wins: output to input between two elements of this area; a child's output to the
    ''' container's output; and the container's input to a child's input. Each accepted link redraws
    ''' the lines and commits an undo step; other directions are ignored.
    ''' </summary>
    Private Sub moElemEvent_evNodeLink(ByVal sender As Object, ByVal e As NodeLinkEventArgs) Handles moElemEvent.evNodeLink, uWorkArea.evNodeLink
        Dim loElem As Element
        Dim loElemTarget As Element

        Try
            loElem = CType(moElements.Document.Finder.Item(FindObjectType.fotElement, e.FromElementKey), Element)
            loElemTarget = CType(moElements.Document.Finder.Item(FindObjectType.fotElement, e.ElementKey), Element)

            If Not (loElem Is Nothing) And Not (loElemTarget Is Nothing) Then

                Dim bCaseFound As Boolean = True

                Select Case bCaseFound
                    ' Both ends are children of this collection; only a drag from an output onto
                    ' an input is linked.
                    Case (loElem.ParentElements Is moElements) And (loElemTarget.ParentElements Is moElements)
                        If (e.Input And Not (e.FromElementInput)) Then
                            loElemTarget.InputNode(loElemTarget.Template.Inputs.ItemFromKey(e.NodeKey).Name) = loElem.OutputNode(loElem.Template.Outputs.ItemFromKey(e.FromNodeKey).Name)
                            uWorkArea.RefreshAll(-1)
                            pValidateSnapShot(UNDO_LINK_NODE, True)
                        Else
                            'Do nothing: not allowed
                        End If
                    ' The target is the container element of this area, so the link becomes one of
                    ' the collection's outputs; both ends must be outputs.
                    Case (loElem.ParentElements Is moElements) AndAlso (loElemTarget Is loElem.ParentElements.ParentElement)
                        If Not (e.Input) And Not (e.FromElementInput) Then
                            moElements.ElementOutputLink(loElemTarget.Template.Outputs.ItemFromKey(e.NodeKey).Name) = loElem.OutputNode(loElem.Template.Outputs.ItemFromKey(e.FromNodeKey).Name)
                            uWorkArea.RefreshAll(-1)
                            pValidateSnapShot(UNDO_LINK_NODE, True)
                        Else
                            'Do nothing: not allowed
                        End If

                    ' The source is the container, so the child's input is tied to the container's
                    ' input; both ends must be inputs.
                    Case (loElemTarget.ParentElements Is moElements) And (loElem Is loElemTarget.ParentElements.ParentElement)
                        If (e.Input) And e.FromElementInput Then
                            loElemTarget.LinkInputToParent(loElemTarget.Template.Inputs.ItemFromKey(e.NodeKey).Name, loElem.Template.Inputs.ItemFromKey(e.FromNodeKey).Name)
                            uWorkArea.RefreshAll(-1)
                            pValidateSnapShot(UNDO_LINK_NODE, True)
                        Else
                            'Do nothing: not allowed
                        End If
                    Case Else
                        'Do nothing

                End Select

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts three payloads: text starting with "NEW_ELEM:" as a copy, tree tags whose action can
    ''' drop into a work area as a copy, and dragged elements as copy or move. Anything else leaves
    ''' the drop effect unset, so it is refused.
    ''' </summary>
    Private Sub uWorkArea_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles uWorkArea.DragEnter
        Dim lsData As String
        Dim loTag As TreeNodeTag
        If e.Data.GetDataPresent(DataFormats.Text) Then
            lsData = e.Data.GetData(DataFormats.Text).ToString
            Select Case Mid$(lsData, 1, 9)
                Case "NEW_ELEM:"
                    e.Effect = DragDropEffects.Copy
            End Select
        ElseIf e.Data.GetDataPresent(GetType(TreeNodeTag)) Then
            'Dragging tags on the workarea
            loTag = CType(e.Data.GetData(GetType(TreeNodeTag)), TreeNodeTag)
            If TypeOf loTag.Action Is Utility.ITreeAction Then
                e.Effect = DragDropEffects.Copy
            End If
        ElseIf e.Data.GetDataPresent(GetType(ElementsDrag)) Then
            e.Effect = DragDropEffects.Copy Or DragDropEffects.Move
        End If
    End Sub

    Private Sub uWorkArea_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles uWorkArea.DragLeave
        If Not mnLastGuideLine = -1 Then
            mnLastGuideLine = -1
            uWorkArea.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Handles the same three payloads as DragEnter. An IllegalPositionException from any of them
    ''' is shown as a warning message instead of an error box.
    ''' </summary>
    Private Sub uWorkArea_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles uWorkArea.DragDrop
        Dim lnNewX As Int32
        Dim lnNewY As Int32
        Try

            Dim loElem As Element
            Dim lsData As String
            Dim loCont As clsElement
            Dim loTag As TreeNodeTag
            Dim loAction As Utility.ITreeAction
            Dim loDragDropData As ElementsDrag
            Dim loDraggedElement As Element
            Dim loSelection As ElemSelection
            Dim loSnapShot As ProjectSnapShot

            If e.Data.GetDataPresent(DataFormats.Text) Then
                lsData = e.Data.GetData(DataFormats.Text).ToString
                ' The text after the nine-character prefix is passed to moElements.Add to create
                ' the element.
                Select Case lsData.Substring(0, 9)
                    Case "NEW_ELEM:"
                        lsData = Mid$(lsData, 10)
                        '-Get the point information
                        pGetRealPoints(e.X, e.Y, lnNewX, lnNewY)
                        '-------
                        mbIgnoreEvents = True
                        loElem = moElements.Add(lsData)
                        mbIgnoreEvents = False
                        ' The drop point becomes the element's stored X and vertical position
                        ' before its control is created and positioned.
                        loElem.Properties.SubItem("GUI").Value("Xpos") = CStr(lnNewX)
                        loElem.VerticalPosition = lnNewY
                        loCont = pAddControl(loElem)
                        pPositionControls()
                        loCont.Visible = True
                        RaiseEvent evElementAdded(Me, New Engine.ElementEventArgs(loElem.Key))
                        pValidateSnapShot(UNDO_NEW_ELEM, False)
                End Select
            ElseIf e.Data.GetDataPresent(GetType(TreeNodeTag)) Then
                'Dragging stuff from tree into the workarea
                loTag = CType(e.Data.GetData(GetType(TreeNodeTag)), TreeNodeTag)
                If TypeOf loTag.Action Is Utility.ITreeAction Then

                    loAction = CType(loTag.Action, Utility.ITreeAction)
                    Dim lbResult As Boolean = False
                    Dim loCursor As Cursor


                    loCursor = Cursor
                    Cursor = Cursors.AppStarting
                    pGetRealPoints(e.X, e.Y, lnNewX, lnNewY)
                    Try
                        lbResult = loAction.DropToWorkArea(moElements, New Point(lnNewX, lnNewY))
                    Catch ex As System.Exception
                        '- When we throw, we rollback the snapshots and undos and sort the code down
                        '- Then we re-throw
                        '- This is because dropTo often involves multiple calls to adding new elements
                        '- We want it all to be one undo, or None
                        loSnapShot = moSnapShot
                        pValidateSnapShot(UNDO_NEW_ELEM, True)
                        moUndo.Undo(loSnapShot)
                        moSnapShot = moUndo.GetSnapShot(moElements)
                        moSnapshotInfo = moSnapShot.Info
                        Throw ex
                    Finally
                        Cursor = loCursor
                    End Try
                    If lbResult Then
                        pValidateSnapShot(UNDO_NEW_ELEM, False)
                        ' A successful tree drop can add several elements, so the whole form is
                        ' reloaded rather than one control added.
                        Init(moElements.ParentElement, moElements, mimlIcons)
                    End If
                End If
            ElseIf e.Data.GetDataPresent(GetType(ElementsDrag)) Then

                Try
                    loDragDropData = CType(e.Data.GetData(GetType(ElementsDrag)), ElementsDrag)
                Catch ex As System.InvalidCastException
                    Throw New System.ApplicationException("Dragging from another application is not yet supported.", ex)
                End Try

                loSelection = loDragDropData.ElemSelection

                ' The grab offset inside the dragged control is subtracted, so the dragged element
                ' lands where its corner was drawn, not where the mouse is.
                pGetRealPoints(e.X - loDragDropData.Offset.X, e.Y - loDragDropData.Offset.Y, lnNewX, lnNewY)
                loDraggedElement = loDragDropData.DraggedElement
                If (loSelection.Count > 0) Then

                    Dim loLoadOriginal As Collection

                    '   Workflow: Create Snapshots, handle the operation on the collection
                    '   Reload screens if they are NOT the source screen of the drag
                    '   Then make sure the selection contains ONLY the dragged elements

                    loElem = CType(loSelection.Item(0), Element)

                    ' The collection snapshot only provides the info used to find this form after
                    ' an undo; the document-wide snapshot that follows is the one validated,
                    ' because a move or copy can change other work areas too.
                    moSnapShot = moUndo.GetSnapShot(moElements)
                    moSnapshotInfo = moSnapShot.Info
                    moSnapShot = moUndo.GetSnapShot(moDoc.DocumentElement, ProjectUndo.ElementSnapShotType.WholeElement)

                    Try
                        ' Only a source that allows just Move moves; a source that allows Copy,
                        ' with or without Move, is treated as a copy.
                        If e.AllowedEffect = DragDropEffects.Move Then


                            loLoadOriginal = moElements.MoveTo(loSelection)
                            ' MoveTo and CopyTo return the resulting elements keyed by the source
                            ' keys, so the dragged element's new counterpart is found by its old
                            ' key.
                            loElem = CType(loLoadOriginal.Item(loDraggedElement.Key), Element)
                            pMoveElements(lnNewX, lnNewY, loLoadOriginal, loElem)

                            RefreshForm()

                            ' The source area is reloaded too when it is a different form, since
                            ' elements left or were linked from it.
                            If Not Me Is loDragDropData.DraggedFromForm Then
                                loDragDropData.DraggedFromForm.RefreshForm()
                            End If

                            ' The new selection is rebuilt from the keys of the dragged selection,
                            ' keeping only those present in this collection.
                            moSelection.Clear()
                            For Each loElem In loSelection
                                loElem = moElements.Item(loElem.Key)
                                If Not loElem Is Nothing Then moSelection.Add(loElem)
                            Next loElem
                            pShowSelection(moSelection)

                            pValidateSnapShot(UNDO_MOVE, True)

                        Else
                            '-------
                            loLoadOriginal = moElements.CopyTo(loSelection)
                            loElem = CType(loLoadOriginal.Item(loDraggedElement.Key), Element)
                            pMoveElements(lnNewX, lnNewY, loLoadOriginal, loElem)

                            RefreshForm()
                            If Not Me Is loDragDropData.DraggedFromForm Then
                                loDragDropData.DraggedFromForm.RefreshForm()
                            End If
                            moSelection.Clear()
                            For Each loElem In loSelection
                                loElem = moElements.Item(loElem.Key)
                                If Not loElem Is Nothing Then moSelection.Add(loElem)
                            Next loElem
                            pShowSelection(moSelection)
                            pValidateSnapShot("Copying of Elements", True)
                        End If

                    Catch ex As System.Exception
                        loSnapShot = moSnapShot
                        pValidateSnapShot(UNDO_MOVE, True)
                        moUndo.Undo(loSnapShot)
                        moSnapShot = moUndo.GetSnapShot(moElements)
                        moSnapshotInfo = moSnapShot.Info
                        Throw ex
                    End Try
                End If
            End If
        Catch ex As IllegalPositionException
            RaiseEvent evMessage(Me, New Engine.StatusMessageEventArgs(ex.Message, Document.DocMessageType.dmtWarning))
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Shifts all given elements by the dragged element's change in vertical position and X.
    ''' Example: dragged element at Xpos 100 and position 4 dropped at 130 and 6 moves every element
    ''' by +30 X and +2 positions. A downward move processes the elements from last to first, any
    ''' other from first to last.
    ''' </summary>
    Private Sub pMoveElements(ByVal vnNewX As Int32, ByVal vnNewY As Int32, ByVal vcolElems As Collection, ByVal voDragElement As Element)
        Dim lnPosDiff As Int32
        Dim lnXposDiff As Int32
        Dim lnIdx As Int32
        Dim lnXpos As Int32
        Dim lnStep As Int32
        Dim lnStop As Int32
        Dim lnStart As Int32

        lnXposDiff = CInt(vnNewX - Val(voDragElement.Properties.SubItem("GUI").Value("Xpos")))
        lnPosDiff = vnNewY - voDragElement.VerticalPosition

        'Determine correct move direction
        If lnPosDiff > 0 Then
            lnStep = -1
            lnStop = vcolElems.Count - 1
            lnStart = 0
        Else
            lnStep = 1
            lnStop = 0
            lnStart = vcolElems.Count - 1
        End If

        For lnIdx = lnStop To lnStart Step lnStep
            ' The collection is 1-based while the loop index runs from 0, hence the +1.
            voDragElement = CType(vcolElems.Item(lnIdx + 1), Element)
            voDragElement.VerticalPosition += lnPosDiff
            lnXpos = CInt(Val(voDragElement.Properties.SubItem("GUI").Value("Xpos")))
            lnXpos = lnXpos + lnXposDiff
            voDragElement.Properties.SubItem("GUI").Value("Xpos") = CStr(lnXpos)
        Next lnIdx

    End Sub


    ''' <summary>
    ''' Copies the selection into this collection in two passes: first every element is added with
    ''' its control, keyed by the original element's key; then input links are recreated, but only
    ''' those whose source was copied too. Links to elements outside the selection are not carried
    ''' over.
    ''' </summary>
    Private Function pcolCopyElements(ByVal voSel As ElemSelection) As Collection
        'Copies a selection of elements
        Dim loElem As Engine.Element
        Dim loCont As clsElement
        Dim loNewElement As Engine.Element
        Dim lnIdx As Int32
        Dim loNode As Node
        Dim lsConnectingInput As String
        Dim loConnectingElem As Element
        Dim lsConnectingOutput As String
        Dim loConnected As Element

        Dim loCol As New Collection

        mbIgnoreEvents = True
        For Each loElem In voSel
            loNewElement = moElements.Add(loElem)
            loCont = pAddControl(loNewElement)
            loCont.Visible = True
            RaiseEvent evElementAdded(Me, New Engine.ElementEventArgs(loNewElement.Key))
            loCol.Add(loNewElement, loElem.Key)
        Next loElem
        mbIgnoreEvents = False
        For Each loElem In voSel
            For lnIdx = 1 To loElem.Template.Inputs.Count
                lsConnectingInput = loElem.Template.Inputs.Item(lnIdx).Name
                loNode = loElem.InputNode(lsConnectingInput)
                If Not loNode.SourceElement Is Nothing Then
                    lsConnectingOutput = loNode.SourceElement.Key
                    loConnectingElem = Nothing
                    Try
                        ' A source that was not copied makes this lookup throw, leaving
                        ' loConnectingElem Nothing and the input unlinked.
                        loConnectingElem = CType(loCol.Item(lsConnectingOutput), Element)
                    Catch
                        'Do nothing
                    End Try
                    If Not loConnectingElem Is Nothing Then
                        lsConnectingOutput = loNode.SourceVarDef.Name
                        loConnected = CType(loCol.Item(loElem.Key), Element)
                        loConnected.InputNode(lsConnectingInput) = loConnectingElem.OutputNode(lsConnectingOutput)
                    End If
                End If
            Next lnIdx
        Next loElem
        pcolCopyElements = loCol
    End Function

    ''' <summary>
    ''' Maps screen coordinates from a drag event to stored units: screen to work-area client,
    ''' client to unscrolled real coordinates, then X divided by the X scale and Y through the
    ''' layout in mcolPositions. Example: real X 300 at scale 1.5 gives Xpos 200.
    ''' </summary>
    Private Sub pGetRealPoints(ByVal X As Int32, ByVal y As Int32, ByRef rnNewX As Int32, ByRef rnNewY As Int32)
        Dim loP As Point

        loP = uWorkArea.PointToClient(New Point(X, y))

        loP = uWorkArea.RealPointToPoint(loP)

        rnNewX = CInt(loP.X / msngXScale)
        rnNewY = pnYCoordToVerPos(loP.Y)
    End Sub

    Private Sub mnuElemProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuElemProperties.Click
        Try
            pEditProperties()

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the last shift and control state reported by a control; evDrag reads the control state
    ''' to choose copy or move.
    ''' </summary>
    Private Sub moElemEvent_evKeyEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles moElemEvent.evKeyEvent
        mbShiftDown = e.Shift
        mbCtrlDown = e.Control
    End Sub

    Private Sub moElemEvent_evEditProperty(ByVal sender As Object, ByVal e As Engine.ElementEventArgs) Handles moElemEvent.evEditProperty
        Try
            ' Double-clicking an element that is not the single selection selects it first, so the
            ' editor opens on the clicked element.
            If moSelection.SingleElem Is Nothing OrElse Not moSelection.SingleElem.Key = e.ElementKey Then
                moElemDisplay_evSelectElement(Me, e)
            End If
            pEditProperties()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub pEditProperties()
        If Not (moSelection.SingleElem Is Nothing) Then
            Try
                Dim lfrmProp As New frmEditProperty
                ' The editor gets moUndo so its property changes land in the same undo history.
                lfrmProp.EditProperties(moSelection.SingleElem, Me, False, moUndo, mimlIcons)
            Catch ex As Exception
                ShowError(ex, "")
            End Try
        End If
    End Sub

    Private Sub MenuItem8_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Popup
        ' Under Mono the Zoom menu shown is a merged copy: it takes the ticks that pRedraw sets here.
        For Each loItem As MenuItem In CType(sender, MenuItem).MenuItems
            loItem.Checked = MenuItem8.MenuItems(loItem.Index).Checked
        Next
    End Sub

    ''' <summary>
    ''' The Select Case True form takes the first case whose condition holds; any item other than
    ''' 150, 75 or 50 gives 100.
    ''' </summary>
    Private Sub mnuViewZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuViewZoom150.Click, mnuViewZoom50.Click, mnuViewZoom75.Click, mnuViewZoom100.Click
        Dim lnNewZoom As enumElementZoom
        Try
            ' Under Mono a click on the merged menu comes from a copy; the item at its place here
            ' stands for it.
            sender = MenuItem8.MenuItems(CType(sender, MenuItem).Index)
            Dim lbCaseFound As Boolean = True
            Select Case lbCaseFound
                Case sender Is mnuViewZoom150
                    lnNewZoom = enumElementZoom.ezZoom150
                Case sender Is mnuViewZoom75
                    lnNewZoom = enumElementZoom.ezZoom75
                Case sender Is mnuViewZoom50
                    lnNewZoom = enumElementZoom.ezZoom50
                Case Else
                    lnNewZoom = enumElementZoom.ezZoom100
            End Select
            pNewZoom(lnNewZoom)

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ZoomIn and ZoomOut step from the current zoom; CanZoomIn and CanZoomOut let the host enable
    ''' its commands.
    ''' </summary>
    Public Sub ZoomOut()
        pNewZoom(clsZoom.ZoomOut(mnZoom))
    End Sub
    Public Sub ZoomIn()
        pNewZoom(clsZoom.ZoomIn(mnZoom))
    End Sub
    Public Function CanZoomIn() As Boolean
        Return clsZoom.CanZoomIn(mnZoom)
    End Function
    Public Function CanZoomOut() As Boolean
        Return clsZoom.CanZoomOut(mnZoom)
    End Function

    Private Sub pNewZoom(ByVal vnNewZoom As enumElementZoom)
        Try
            ''we have to make the work area invisible for this, as the scroll bars often will rear up and cause
            ''long pauses that look bad.
            uWorkArea.Visible = False
            ' Choosing the current zoom changes nothing and adds no undo step; otherwise the new
            ' value is stored in the collection's custom properties so Init restores it later.
            If vnNewZoom <> mnZoom Then
                mnZoom = vnNewZoom
                moElements.CustomProperties.SubItem("WORKAREA").SubItem("Zoom").Value("Value") = CStr(mnZoom)
                pRedraw(RedrawType.rtReposition, vnNewZoom)
                pValidateSnapShot(UNDO_ZOOM)
                RaiseEvent evZoomChanged(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            ' The work area is shown again even when the redraw failed.
            uWorkArea.Visible = True
        End Try
    End Sub


    ''' <summary>
    ''' The host does the generation; this only checks that something is selected and passes the
    ''' keys on.
    ''' </summary>
    Private Sub mnuElemGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuElemGenerate.Click
        Dim loCursor As Cursor = Nothing

        Try
            HourGlassCursor(loCursor, Me)

            If moSelection.Count() = 0 Then
                Throw New System.ApplicationException("Select one or more elements before attempting to Generate Script")
            Else
                RaiseEvent evGenerateElement(Me, New Utility.ElementsEventArgs(moSelection.ElementKeys))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

        ' Runs after the Try, so the cursor is restored whether or not generation failed.
        RestoreCursor(loCursor, Me)

    End Sub

    Private Sub mnuElemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuElemDelete.Click
        Try
            pDeleteSelectedElements()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks first, with wording for one or many elements. Each selected element's control is
    ''' removed before the element leaves its parent collection. The delete event is raised while
    ''' the selection still holds the deleted keys, and it is cleared only at the end; a
    ''' multi-element delete is committed with enforcement.
    ''' </summary>
    Private Sub pDeleteSelectedElements()
        Dim lsKey As String
        Dim lsMessage As String
        Dim lsDesc As String
        Dim loElem As Element

        If moSelection.IsSingleSelect() Then
            lsMessage = "Are you sure you wish to delete the Element '" & moSelection.SingleElem.Name & "' ?"
            lsDesc = "Deleting of Element '" & moSelection.SingleElem.Name & "'"
        Else
            lsMessage = "Are you sure you wish to delete the " & moSelection.Count & " selected Elements ?"
            lsDesc = "Deleting of " & moSelection.Count & " Elements"
        End If
        If MsgBox(lsMessage, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, Nothing) = MsgBoxResult.Ok Then
            mbIgnoreEvents = True
            For Each loElem In moSelection
                lsKey = loElem.Key
                pRemoveControl(loElem.Key)
                loElem.ParentElements.Remove(loElem.Key)
            Next loElem
            mbIgnoreEvents = False
            RaiseEvent evElementsDeleted(Me, New Utility.ElementsEventArgs(moSelection.ElementKeys()))
            pPositionControls()
            pValidateSnapShot(lsDesc, Not moSelection.IsSingleSelect)
            moSelection.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Cut and Copy keep the selected elements (of any work area) for Paste, which moves or copies
    ''' them into this one, as dragging them here without or with Ctrl does.
    ''' </summary>
    Private Shared moClipboard As ElemSelection
    ''' <summary>
    ''' Shared by all work area forms so elements cut or copied in one area can be pasted in
    ''' another. Nothing means the last action was a copy.
    ''' </summary>
    Private Shared mfrmCutFrom As frmElements

    Private Sub mnuEditCutCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click, mnuEditCopy.Click
        moClipboard = New ElemSelection
        For Each loElem As Element In moSelection
            moClipboard.Add(loElem)
        Next
        ' Cut remembers this form as the source; Copy clears the source, which makes Paste copy.
        mfrmCutFrom = CType(IIf(sender Is mnuEditCut, Me, Nothing), frmElements)
    End Sub

    ''' <summary>
    ''' A copy clipboard can be pasted any number of times. A cut is pasted by moving the elements
    ''' once and then clearing the clipboard, and the source form is refreshed when it differs from
    ''' this one.
    ''' </summary>
    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Try
            If moClipboard Is Nothing OrElse moClipboard.Count = 0 Then Exit Sub
            ' The snapshot covers the whole document, since a cut-paste removes elements from
            ' another collection.
            moSnapShot = moUndo.GetSnapShot(moDoc.DocumentElement, ProjectUndo.ElementSnapShotType.WholeElement)
            If mfrmCutFrom Is Nothing Then
                pcolCopyElements(moClipboard)
            Else
                moElements.MoveTo(moClipboard)
                If Not mfrmCutFrom Is Me Then mfrmCutFrom.RefreshForm()
                moClipboard = Nothing
            End If
            RefreshForm()
            pValidateSnapShot("Pasting of Elements", True)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub frmElements_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The menu merge removes this form's Edit menu; where its shortcuts then do not reach it
        ' (Mono), they are passed on here.
        For Each loItem As MenuItem In MenuItem7.MenuItems
            If CInt(loItem.Shortcut) = CInt(e.KeyData) Then loItem.PerformClick()
        Next
        ProcessKey(e.KeyCode)
    End Sub

    ''' <summary>
    ''' Only Delete is handled, and not while the rename box is open, so Delete then edits the name
    ''' text. A selected node deletes its links; otherwise the selected elements are deleted.
    ''' </summary>
    Public Sub ProcessKey(ByVal vnKey As System.Windows.Forms.Keys)
        Try
            If Not pnlRename.Visible Then
                If vnKey = Keys.Delete Then
                    If moElemVarDefSingleSelect Is Nothing Then
                        pDeleteSelectedElements()
                    Else
                        pDeleteConnectorLine()
                    End If
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the links of the selected node. An input is unlinked directly; an output of the
    ''' container clears the collection's output link; any other output is searched for in the
    ''' inputs of every element reached through NextElement after the selected one, and matching
    ''' inputs are cleared. Each case redraws, commits an undo step and reselects the node.
    ''' </summary>
    Private Sub pDeleteConnectorLine()
        Dim lnCount As Int32
        Dim loTargetElement As Element
        Dim loWorkElem As Element
        Dim loTargetVarDef As VarDefinition
        Dim loOutput As Node

        loWorkElem = moSelection.SingleElem

        Select Case moElemVarDefSingleSelect.DefType
            Case enumVarDefType.vdtInput
                loWorkElem.InputNode(moElemVarDefSingleSelect.Name) = Nothing
                pDrawLines()
                pValidateSnapShot(UNDO_REM_LINK, True)
                pSelectNode(loWorkElem.Key, (moElemVarDefSingleSelect.DefType = enumVarDefType.vdtInput), moElemVarDefSingleSelect.Key)
            Case enumVarDefType.vdtOutput
                If moSelection.SingleElem Is moElements.ParentElement Then
                    moElements.ElementOutputLink(moElemVarDefSingleSelect.Name) = Nothing
                    pDrawLines()
                    pValidateSnapShot(UNDO_REM_LINK, True)
                    pSelectNode(loWorkElem.Key, (moElemVarDefSingleSelect.DefType = enumVarDefType.vdtInput), moElemVarDefSingleSelect.Key)
                Else

                    loTargetElement = moSelection.SingleElem.NextElement
                    loOutput = loWorkElem.OutputNode(moElemVarDefSingleSelect.Name)

                    Do While Not (loTargetElement Is Nothing)
                        For lnCount = 1 To loTargetElement.Template.Inputs.Count
                            loTargetVarDef = loTargetElement.Template.Inputs.Item(lnCount)
                            With loTargetElement.InputNode(loTargetVarDef.Name)
                                ' An input is cleared only when both its source element and its
                                ' source definition are this output.
                                If (Not (.SourceElement Is loOutput.NodeOfElement)) OrElse (Not (.SourceVarDef Is loOutput.NodeOfVarDef)) Then
                                    'Do nothing
                                Else
                                    loTargetElement.InputNode(loTargetVarDef.Name) = Nothing
                                End If
                            End With
                        Next lnCount

                        loTargetElement = loTargetElement.NextElement
                    Loop
                    pDrawLines()
                    pValidateSnapShot(UNDO_REM_LINK, True)
                    pSelectNode(loWorkElem.Key, (moElemVarDefSingleSelect.DefType = enumVarDefType.vdtInput), moElemVarDefSingleSelect.Key)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Polls the caption so that renaming the container element, which this form gets no event for,
    ''' still updates the title.
    ''' </summary>
    Private Sub tmrName_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrName.Tick
        On Error Resume Next
        Dim lsTitle As String

        lsTitle = psTitle

        If lsTitle = Me.Text Then
            '- Nothing to do
        Else
            Me.Text = lsTitle
        End If

    End Sub

    ''' <summary>
    ''' Opens an in-place rename box over the selected element. Tag is cleared before the text is
    ''' set, so filling the box does not rename anything; once Tag holds the element, every
    ''' keystroke renames it live through TextChanged.
    ''' </summary>
    Private Sub mnuElemRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuElemRename.Click
        Try
            If Not (moSelection.SingleElem Is Nothing) Then
                Dim loElem As clsElement
                loElem = CType(mcolControls.Item(moSelection.SingleElem.Key), clsElement)
                txtRename.Font = CType(loElem.DisplayControl, Control).Font
                txtRename.Tag = Nothing
                txtRename.Text = moSelection.SingleElem.Name
                msRenameOldValue = moSelection.SingleElem.Name
                txtRename.SelectionStart = 0
                txtRename.SelectionLength = Len(txtRename.Text)
                txtRename.Tag = moSelection.SingleElem
                pSizeRename(loElem)
                pnlRename.Visible = True
                txtRename.Focus()
                ' The element's control resizes as its name changes, and this handler keeps the
                ' box aligned with it until the panel is hidden.
                AddHandler loElem.evRequestSizeChange, AddressOf ElemControl_evRequestSizeChange
                pnlRename.BringToFront()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The panel sits 4 pixels outside the control on each side and is centred vertically on it.
    ''' Example: control height 40 and box height 20 give a panel top 6 pixels below the control's
    ''' top, 8 pixels wider than the control.
    ''' </summary>
    Private Sub pSizeRename(ByVal voElemControl As clsElement)
        With voElemControl
            Dim i As Integer = voElemControl.Size.Height
            pnlRename.Location = New Point(.LocationReal.X - 4, CInt(.LocationReal.Y + (i / 2) - (txtRename.Height / 2) - 4))
            pnlRename.Size = New Size(.Size.Width + 8, txtRename.Height + 8)
        End With
    End Sub

    Private Sub ElemControl_evRequestSizeChange(ByVal sender As Object, ByVal e As Engine.ElementEventArgs)
        Try
            ' Only size changes of the element being renamed move the panel.
            If Not txtRename.Tag Is Nothing AndAlso CType(txtRename.Tag, Element).Key = e.ElementKey Then
                pSizeRename(CType(mcolControls.Item(e.ElementKey), clsElement))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub txtRename_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRename.Leave, MyBase.Leave
        pHideRenamePanel()
    End Sub

    ''' <summary>
    ''' Removes the size handler added when renaming started and clears Tag, so later text changes
    ''' no longer rename.
    ''' </summary>
    Private Sub pHideRenamePanel()
        On Error Resume Next
        pnlRename.Visible = False
        If Not txtRename.Tag Is Nothing Then
            RemoveHandler CType(mcolControls.Item(CType(txtRename.Tag, Element).Key), clsElement).evRequestSizeChange, AddressOf ElemControl_evRequestSizeChange
            txtRename.Tag = Nothing
        End If
    End Sub

    Private Sub txtRename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRename.TextChanged
        Dim loElem As Element
        Try
            If Not txtRename.Tag Is Nothing Then
                loElem = CType(txtRename.Tag, Element)
                loElem.Name = txtRename.Text
                RaiseEvent evElementNameChanged(Me, New Engine.ElementEventArgs(loElem.Key))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' A click on empty work area space clears the selection and deselects every control.
    ''' </summary>
    Private Sub uWorkArea_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles uWorkArea.MouseDown
        'Get rid of the rename panel if it is visible
        On Error Resume Next
        pHideRenamePanel()
        moSelection.Clear()
        pSelectCorrectElement("")
    End Sub

    Private Sub txtRename_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRename.KeyPress

        Try
            ' Enter and Tab keep the typed name; Escape writes the old name back, which renames
            ' the element back through TextChanged before the box closes.
            If CStr(e.KeyChar) = vbCr Or CStr(e.KeyChar) = vbTab Then
                e.Handled = True
                pHideRenamePanel()
            ElseIf e.KeyChar = ChrW(27) Then
                txtRename.Text = msRenameOldValue
                e.Handled = True
                pHideRenamePanel()
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a snapshot of this collection; its info identifies this form when undo events arrive
    ''' later.
    ''' </summary>
    Public Sub CreateSnapshot(ByVal voUndo As ProjectUndo) Implements IUndoForm.CreateSnapshot

        moSnapShot = voUndo.GetSnapShot(moElements)
        moSnapshotInfo = moSnapShot.Info
        moUndo = voUndo

    End Sub

    Public ReadOnly Property Snapshot() As ProjectSnapShot Implements IUndoForm.Snapshot
        Get
            Return moSnapShot
        End Get
    End Property

    Private WithEvents moSnapShot As ProjectSnapShot
    Private moSnapshotInfo As SnapShotInfo
    Private WithEvents moUndo As ProjectUndo

    ''' <summary>
    ''' Decides whether a rollback affects this form. If it undoes past the point this form's
    ''' snapshot was taken, or it rolled back the properties or name of an element inside this
    ''' collection at any depth, the form is marked for re-initialisation. Any failure also marks
    ''' it.
    ''' </summary>
    Private Sub moUndo_SnapShotRolledBack(ByVal sender As Object, ByVal e As UndoEventArgs) Handles moUndo.SnapShotRolledBack
        Try
            If mbInitRequired Then Exit Sub
            If moSnapshotInfo Is Nothing Then Exit Sub
            'Test if the snapshot we just rolled back also rolled back this form (i.e. was the snapshot before this form came into existence, then we should close the form
            If e.SnapShot.Info.WillAlsoUndo(moSnapshotInfo, moDoc) Then
                mbInitRequired = True
                Exit Sub
            End If
            Dim o As Object = moSnapshotInfo.FindItem(moDoc)
            If o Is Nothing Then Exit Sub  'The undo has no effect w.r.t. this form.
            Select Case e.SnapShot.Info.Type

                Case SnapShotType.ElementProperties, SnapShotType.ElementName
                    'Do nothing
                Case Else
                    Exit Sub 'We do not care about these types.
            End Select
            Dim loElem As Element = CType(e.SnapShot.Info.FindItem(moDoc), Element)
            If loElem Is Nothing Then Exit Sub
            ' Walks up from the rolled-back element through its parent collections; meeting this
            ' form's collection means the change lies inside this area.
            Do While Not loElem.ParentElements Is Nothing
                'register all entries between the undo catch object and the item that was rolled back, and if we find our selves
                If loElem.ParentElements Is o Then
                    mbInitRequired = True
                    Exit Sub
                End If
                loElem = loElem.ParentElements.ParentElement
            Loop
        Catch
            mbInitRequired = True
        End Try
    End Sub

    Private Sub moUndo_UndoComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.UndoComplete
        'This intercepts the address of the form if it has changed due to an undo
        'and allows us to refresh.
        Try
            ' Runs once after the undo finishes. A collection that can no longer be found makes
            ' the lookup throw, and the form closes; otherwise the form reloads from the
            ' collection found.
            If mbInitRequired Then
                mbInitRequired = False
                Dim loElem As Elements
                Try
                    loElem = CType(moSnapshotInfo.FindItem(moDoc), Elements)
                Catch ex As Exception
                    'Elements no longer exists!
                    Me.Close()
                    Exit Sub
                End Try
                Init(loElem.ParentElement, loElem, mimlIcons)
            End If
            ' A fresh snapshot is taken after every undo, so the next edit starts from the
            ' restored state.
            CreateSnapshot(moUndo)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ' consts for Undotext.
    Private Const UNDO_LINK_NODE As String = "Linking of Nodes"
    Private Const UNDO_MOVE As String = "Moving of Elements"
    Private Const UNDO_NEW_ELEM As String = "Adding new Elements"
    Private Const UNDO_ZOOM As String = "Changing Zoom factor"
    Private Const UNDO_REM_LINK As String = "Removal of Node Links"

    ''' <summary>
    ''' Commits the open snapshot with a readable description, then opens the next one. The main
    ''' area names the document file, or "(Untitled)" with no file name; a sub area names the
    ''' sub-element description and container, e.g. "Linking of Nodes in (Untitled)". Nothing
    ''' happens before CreateSnapshot has run.
    ''' </summary>
    Private Sub pValidateSnapShot(Optional ByVal vsDesc As String = "", Optional ByVal vbEnforce As Boolean = False)
        Dim lsDesc As String
        If moSnapShot Is Nothing Then Exit Sub
        If vsDesc = "" Then
            lsDesc = "Editing of "
        Else
            lsDesc = vsDesc & " in "
        End If
        If moElements.ParentElement Is moElements.Document.DocumentElement Then
            lsDesc = lsDesc & CStr(IIf(moDoc.FileName = "", "(Untitled)", System.IO.Path.GetFileName(moDoc.FileName)))
        Else
            lsDesc = lsDesc & "'" & moElements.SubElementInfo.Description & "' of '" & moElements.ParentElement.Name & "'"
        End If
        moSnapShot.Validate(lsDesc, vbEnforce)
        moSnapShot = moUndo.GetSnapShot(moElements) 'Having deleted reset snapshot membership
        moSnapshotInfo = moSnapShot.Info
    End Sub

    ''' <summary>
    ''' A new snapshot is opened whenever the current one is about to be removed automatically, so
    ''' the form always has one to validate.
    ''' </summary>
    Private Sub moSnapShotElem_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShot.BeforeAutoRemove
        Try

            CreateSnapshot(moUndo)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The first paint after activation restores the saved scroll position; later paints while
    ''' active record the current one. The position is stored negated because AutoScrollPosition
    ''' reads negative but is set with positive values.
    ''' </summary>
    Private Sub uWorkArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles uWorkArea.Paint
        If mbNeedToSetScrollPosition Then
            mbNeedToSetScrollPosition = False
            uWorkArea.AutoScrollPosition = New Point(-moWorkAreaScrollPos.X, -moWorkAreaScrollPos.Y)
        Else
            If mbHasFocus Then
                moWorkAreaScrollPos = uWorkArea.AutoScrollPosition
            Else
                'Do nothing
            End If
        End If
    End Sub

    Private Sub frmElements_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        mbHasFocus = True
        mbNeedToSetScrollPosition = True
    End Sub

    Private Sub frmElements_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        mbHasFocus = False
    End Sub

    ''' <summary>
    ''' Keeps the saved scroll position when the work area changes size.
    ''' </summary>
    Private Sub uWorkArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles uWorkArea.Resize
        On Error Resume Next
        uWorkArea.AutoScrollPosition = New Point(-moWorkAreaScrollPos.X, -moWorkAreaScrollPos.Y)
    End Sub

    ''' <summary>
    ''' Dropping the WithEvents fields also detaches their handlers, so the closed form no longer
    ''' reacts to undo or snapshot events.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnClosed(e)
        moSnapShot = Nothing
        moUndo = Nothing
        moElemEvent = Nothing
        moElements = Nothing
        mcolPositions = Nothing
        mcolControls = Nothing
        mcolLines = Nothing
        moSelection = Nothing
        moElemVarDefSingleSelect = Nothing
        mimlIcons = Nothing
        moSnapshotInfo = Nothing
    End Sub
    Private Sub frmElements_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = VsGUIHelpFile()
    End Sub

    Private Sub mnuElemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuElemHelp.Click
        Try
            If msHelpFile <> "" Then
                Dim mySIO As New System.Diagnostics.ProcessStartInfo(msHelpFile)
                ' Opened through the shell from the root directory, as a document rather than as a
                ' program in the application's folder.
                mySIO.WorkingDirectory = "\"
                System.Diagnostics.Process.Start(mySIO)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Also the handler of the line context menu's remove item, so both paths delete the selected
    ''' node's links.
    ''' </summary>
    Private Sub uWorkArea_evDelConnectorLine(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uWorkArea.evDelConnectorLine, mnuLineRemove.Click
        Try
            pDeleteConnectorLine()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selection with every element whose control rectangle overlaps the dragged area
    ''' at all. The region is moved by the real-to-client offset of the origin so it lines up with
    ''' the controls' client locations.
    ''' </summary>
    Private Sub uWorkArea_evSelectArea(ByVal sender As System.Object, ByVal e As SelectAreaArgs) Handles uWorkArea.evSelectArea
        Dim loPos As CoordMatch
        Dim loElement As clsElement
        Dim loOffset As Point
        Dim loAreaRgn As Region

        Try
            moSelection.Clear()

            'Get the correct offset
            loOffset = uWorkArea.RealPointToPoint(New System.Drawing.Point(0, 0))
            loAreaRgn = e.Region.Clone

            loAreaRgn.Translate(loOffset.X, loOffset.Y)

            For Each loPos In mcolPositions
                loElement = CType(mcolControls.Item(loPos.Key), clsElement)
                With loElement
                    If loAreaRgn.IsVisible(New Rectangle(.Location, .Size)) Then
                        moSelection.Add(moElements.Item(loElement.Key))
                    End If
                End With
            Next
            ' The cloned region is disposed here; the event's own region is left to its owner.
            loAreaRgn.Dispose()

            pShowSelection(moSelection)

            RaiseEvent evElementsSelected(Me, New Utility.ElementsEventArgs(moSelection.ElementKeys))
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every control's look from the selection; controls whose key is not in the collection
    ''' are shown as not selected.
    ''' </summary>
    Private Sub pShowSelection(ByVal voSelection As ElemSelection)

        Dim loCtrl As clsElement
        Dim loElem As Element

        For Each loCtrl In mcolControls
            loElem = moElements.Item(loCtrl.Key)
            If Not loElem Is Nothing AndAlso voSelection.Contains(loElem) Then
                loCtrl.Selection = enumElementSelection.esSelected
            Else
                loCtrl.Selection = enumElementSelection.esNotSelected
            End If
        Next
    End Sub

End Class
