' Builds WinForms menus and edit controls for an element's template properties, creating a control
' from each property's resolved type and using that control's IMenuEntry, IMenuList or
' IUserProperty interface. GetMenu and GetMenuFromType store the element and property definition
' in shared fields, then hand off to pAddToMenu and pLoadListMenu, which read those fields, so
' those fields must be set first. Each created menu item is a CustomMenuItem whose Identifier
' bundles control, definition and element, so the ClickHandler or ListClickHandler delegates can
' tell what was clicked. Option Strict Off lets Object values pass as Control or IMenuList with
' run-time conversion.
Option Strict Off

Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.Security
Imports System.Security.Permissions

Friend Class clsCustomMenu
    ''' <summary>
    ''' Attached to the leaf items of IMenuEntry properties; callers must assign it before building
    ''' menus, because AddHandler copies the delegate at that moment.
    ''' </summary>
    Public ClickHandler As System.EventHandler
    ''' <summary>
    ''' Attached to every value item built by pLoadListMenu.
    ''' </summary>
    Public ListClickHandler As System.EventHandler
    ''' <summary>
    ''' Shared with pAddToMenu, which reads moVar.Name when it calls Init, so it is set before each
    ''' call.
    ''' </summary>
    Private moVar As VarDefinition
    Private moElement As FENVEVIK.VisualScribe.Engine.Element
    ''' <summary>
    ''' Optional; its top-level items supply text, merge type and merge order for matching top-level
    ''' entries.
    ''' </summary>
    Public ForMenu As System.Windows.Forms.Menu

    ''' <summary>
    ''' Returns how many OnMenu properties produced a menu entry; an empty vsForPropertyNameOnly
    ''' takes every property, otherwise only the property with that name.
    ''' </summary>
    Public Function GetMenu(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByRef roMenu As System.Windows.Forms.MenuItem, Optional ByVal vsForPropertyNameOnly As String = "") As Integer
        Dim i As Integer, viEntries As Integer = 0, voControl As Object
        moElement = voElement
        roMenu = New MenuItem
        roMenu.MergeType = MenuMerge.MergeItems
        ' Properties is indexed from 1.
        For i = 1 To voElement.Template.Properties.Count
            moVar = voElement.Template.Properties.Item(i)
            If vsForPropertyNameOnly = "" OrElse vsForPropertyNameOnly = moVar.Name Then
                If moVar.OnMenu Then
                    Dim roType As Type
                    Try
                        ' A failed type lookup is treated like having no type, so that property is
                        ' skipped.
                        roType = oGetUserPropType(moVar)
                    Catch
                        roType = Nothing
                    End Try

                    If Not roType Is Nothing Then
                        voControl = System.Activator.CreateInstance(roType)
                        ' Under Option Strict Off, Or evaluates both TypeOf tests without
                        ' short-circuiting.
                        If TypeOf voControl Is  _
                                IMenuEntry Or TypeOf voControl Is  _
                                IMenuList Then
                            pAddToMenu(voControl, moVar, moVar.OnMenuItem, roMenu)
                            viEntries += 1
                        End If
                    End If
                End If
            End If
        Next

        Return viEntries
    End Function

    ''' <summary>
    ''' Returns a control only when it is both a Control and an IUserProperty, already initialised
    ''' for voElement and this property; otherwise returns Nothing.
    ''' </summary>
    Public Function GetEditControlFromType(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal voVar As FENVEVIK.VisualScribe.Engine.VarDefinition) As Windows.Forms.Control
        Dim roType As Type, roControl As Object


        If Not voVar Is Nothing Then
            moVar = voVar

            Try
                roType = oGetUserPropType(moVar)
            Catch
                roType = Nothing
            End Try

            If Not roType Is Nothing Then
                roControl = System.Activator.CreateInstance(roType)
                If TypeOf roControl Is System.Windows.Forms.Control AndAlso TypeOf roControl Is IUserProperty Then
                    CType(roControl, IUserProperty).Init(voElement, moVar.Name)


                    Return roControl
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills voMenu for one named property: an IMenuEntry gives a single "Edit / Set ..." item, and
    ''' an IMenuList puts its values directly into voMenu.
    ''' </summary>
    Public Sub GetMenuFromType(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal voMenu As System.Windows.Forms.Menu, ByVal vsPropertyName As String)
        moElement = voElement
        moVar = voElement.Template.Properties.Item(vsPropertyName)
        If Not moVar Is Nothing Then


            Dim voControl As Object, roItem As CustomMenuItem


            voControl = GetEditControlFromType(voElement, moVar)
            If Not voControl Is Nothing Then
                Select Case True
                    Case TypeOf voControl Is IMenuEntry
                        roItem = New CustomMenuItem
                        roItem.Text = "Edit / Set ..."
                        Try
                            roItem.Identifier =  _
                                    New IdentifierItem(voControl,  _
                                        moVar, moElement)
                        Catch ex As Exception
                        End Try
                        voMenu.MenuItems.Add(roItem)
                        AddHandler roItem.Click, ClickHandler
                    Case TypeOf voControl Is IMenuList
                        Try

                        Catch ex As System.Exception
                        End Try


                        Dim voIden As IdentifierItem
                        voIden = New IdentifierItem(voControl, moVar, moElement)
                        pLoadListMenu(voIden, voMenu, voControl)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the MenuPosition chain recursively, reusing an existing item with the same text or
    ''' creating one, so a position "Format" with sub-menu "Color" yields Format &gt; Color. Only
    ''' the last position becomes an action item or a list of values.
    ''' </summary>
    Private Sub pAddToMenu(ByVal voControl As System.Windows.Forms.Control, ByVal voVar As FENVEVIK.VisualScribe.Engine.VarDefinition, ByVal voMenu As FENVEVIK.VisualScribe.Engine.MenuPosition, ByVal voItem As MenuItem)


        Dim voSubItemFound As MenuItem = Nothing, voNewSubItem As CustomMenuItem = Nothing, vbFound As Boolean = False
        For Each voSubItemFound In voItem.MenuItems
            If voSubItemFound.Text = voMenu.MenuText Then
                vbFound = True
                Exit For
            End If
        Next voSubItemFound

        If vbFound = False Then
            voNewSubItem = New CustomMenuItem
            voNewSubItem.Text = voMenu.MenuText


            voNewSubItem.Identifier = New IdentifierItem(voControl, voVar, moElement)


            voSubItemFound = voNewSubItem
            ' Default merge order, kept unless a ForMenu item matches.
            voSubItemFound.MergeOrder = 50


            ' A parentless voItem is the root item built by GetMenu, so only top-level entries
            ' take ForMenu's settings. Example: a ForMenu item "&Edit" with MergeItems and order 2
            ' matches MenuText "Edit", giving the new item text "&Edit" and merge order 2 instead
            ' of 50.
            If voItem.Parent Is Nothing Then
                If Not ForMenu Is Nothing Then
                    Dim roFrom As MenuItem
                    For Each roFrom In ForMenu.MenuItems
                        If Replace(roFrom.Text, "&", "") = voMenu.MenuText AndAlso roFrom.MergeType = MenuMerge.MergeItems Then
                            voSubItemFound.Text = roFrom.Text
                            voSubItemFound.MergeType = MenuMerge.MergeItems
                            voSubItemFound.MergeOrder = roFrom.MergeOrder
                        End If
                    Next roFrom
                End If
            End If


            voItem.MenuItems.Add(voSubItemFound)
        End If

        If Not voMenu.SubMenu Is Nothing Then

            pAddToMenu(voControl, voVar, voMenu.SubMenu, voSubItemFound)


        Else


            Dim voCast As IUserProperty
            Try

            Catch ex As Exception
            End Try

            voCast = voControl
            Dim voErr As Exception = Nothing


            Try
                ' Init errors are kept rather than thrown, so one faulty property changes only its
                ' own entry.
                voCast.Init(moElement, moVar.Name)
            Catch ex As Exception
                voErr = ex

            End Try


            If TypeOf voControl Is IMenuEntry Then
                If voErr Is Nothing Then
                    AddHandler voSubItemFound.Click, ClickHandler
                Else
                    ' A failed action entry is taken off the menu.
                    voSubItemFound.Parent.MenuItems.Remove(voSubItemFound)
                End If
            Else
                If voErr Is Nothing Then


                    pLoadListMenu(New IdentifierItem(voControl, moVar, moElement), voSubItemFound, voControl)
                Else
                    ' A failed list shows the error message as a disabled child.
                    pAddErrorSubItem(voSubItemFound, voErr)
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one item per value, all sharing one IdentifierItem; the item equal to SelectedItem is
    ''' checked.
    ''' </summary>
    Private Sub pLoadListMenu(ByVal voIdentifierItem As IdentifierItem, ByVal voMenu As System.Windows.Forms.Menu, ByVal voList As FENVEVIK.VisualScribe.Utility.IMenuList)
        Dim vbNone As Boolean = False
        If voMenu Is Nothing Then Exit Sub
        Try
            Dim voValues As Collection = voList.Items()
            Dim vsSelectedItem As String = voList.SelectedItem

            If voValues Is Nothing Then
                vbNone = True
            ElseIf voValues.Count = 0 Then
                vbNone = True
            Else
                Dim i As Integer
                Dim voMenuAdd As CustomMenuItem
                Dim vsThisString, vsThisValue As String
                ' The Collection is indexed from 1.
                For i = 1 To voValues.Count
                    vsThisValue = voValues(i)
                    voMenuAdd = New CustomMenuItem
                    voMenuAdd.Identifier = voIdentifierItem
                    vsThisString = vsThisValue
                    voMenuAdd.Text = vsThisString

                    AddHandler voMenuAdd.Click, Me.ListClickHandler


                    voMenuAdd.Checked = vsThisValue = vsSelectedItem


                    voMenu.MenuItems.Add(voMenuAdd)
                    voMenuAdd.Visible = True
                Next i
            End If
            If vbNone Then
                ' When there are no values, existing children of voMenu are cleared as well,
                ' leaving only the disabled placeholder.
                voMenu.MenuItems.Clear()
                Dim voNoneMenu As CustomMenuItem
                voNoneMenu = New CustomMenuItem
                voNoneMenu.Text = "(No items available)"
                voNoneMenu.Visible = True
                voNoneMenu.Enabled = False
                voMenu.MenuItems.Add(voNoneMenu)
            End If
        Catch ex As System.Exception
            ' Any exception while reading or adding values becomes a disabled item showing its
            ' message.
            pAddErrorSubItem(voMenu, ex)
        End Try
    End Sub

    Private Sub pAddErrorSubItem(ByVal voToItem As Menu, ByVal voEx As Exception)
        Dim roSub As System.Windows.Forms.MenuItem
        roSub = New MenuItem(voEx.Message)
        roSub.Enabled = False
        voToItem.MenuItems.Add(roSub)
    End Sub

    ''' <summary>
    ''' Carried in CustomMenuItem.Identifier so click handlers reach the control, the property
    ''' definition and the element.
    ''' </summary>
    Friend Class IdentifierItem

        Public Control As System.Windows.Forms.Control
        Public VarDef As FENVEVIK.VisualScribe.Engine.VarDefinition
        Public Element As FENVEVIK.VisualScribe.Engine.Element

        Public Sub New(ByVal voControl As System.Windows.Forms.Control, ByVal voVar As FENVEVIK.VisualScribe.Engine.VarDefinition, ByVal voElement As FENVEVIK.VisualScribe.Engine.Element)
            Control = voControl
            VarDef = voVar
            Element = voElement
        End Sub
    End Class
End Class

Friend Class CustomMenuItem
    Inherits Windows.Forms.MenuItem

    ''' <summary>
    ''' Untyped; set to an IdentifierItem here, and left Nothing on placeholder items.
    ''' </summary>
    Public Identifier As Object = Nothing


    Public Sub New()

    End Sub

    Public Sub New(ByVal voIdentifier As Object)
        Identifier = voIdentifier
    End Sub

    ''' <summary>
    ''' Menus merge copies of their items; a copy stays a CustomMenuItem with the same Identifier,
    ''' so its click still finds what it acts on.
    ''' </summary>
    Public Overrides Function CloneMenu() As MenuItem
        ' The base CloneMenu(MenuItem) copies this item's settings and child items onto the new
        ' copy.
        Dim loCopy As New CustomMenuItem(Identifier)
        loCopy.CloneMenu(Me)
        Return loCopy
    End Function
End Class
