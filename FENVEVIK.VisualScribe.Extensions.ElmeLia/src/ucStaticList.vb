' A user control edits one static-list property of an element through a combo box. Init with an
' element and key finds the variable definition, loads its SelectableListInfo from the element's
' property node and fills the combo. Picking an entry stores the item's value, saves the list info
' and raises DataChanged. Init with only a definition shows the caption with a disabled combo. If
' loading fails, the error panel is shown and the exception is kept, so Items throws it again
' later. The menu-list and tree-item members read and set the same list info by display value.
Imports FENVEVIK.VisualScribe.Engine

Partial Public Class ucStaticList
    Implements Utility.IUserProperty, Utility.IMenuList, Utility.IProjectPropertyTreeItem
    Private Const HELP_OVERVIEW As String = "Parser_staticlist.htm"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Supplies the caption text and the name used to find the element's property node.
    ''' </summary>
    Private moVar As VarDefinition
    Private moElem As Element
    ''' <summary>
    ''' Assigned only in pPopulateList, so the definition-only Init leaves it as it was.
    ''' </summary>
    Private moInfo As SelectableListInfo
    Private moDesign As DesignTimeSettings
    ''' <summary>
    ''' Kept so that a failed Init also surfaces when a caller later asks for Items.
    ''' </summary>
    Private moInitError As Exception

#Region " Interface IUserProperty "

    Public Event DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements Utility.IUserProperty.DataChanged

    Public Sub Init(ByVal voVar As VarDefinition) Implements Utility.IUserProperty.Init
        ' No element is given here, so the list is not loaded and nothing can be saved from this
        ' control.
        moVar = voVar
        moDesign = moVar.DesignTimeSettings
        moElem = Nothing
        moInitError = Nothing
        lblCaption.Text = moVar.Description
        cmbItems.Enabled = False

        pnlMain.Visible = True
        pnlError.Visible = False
    End Sub

    Public Sub Init(ByVal voElement As Element, ByVal vsPropertyKey As String) Implements Utility.IUserProperty.Init
        moElem = voElement
        moInitError = Nothing
        Try
            moVar = moElem.Template.Properties.Item(vsPropertyKey)
            moDesign = moVar.DesignTimeSettings
            lblCaption.Text = moVar.Description
            pPopulateList()

            pnlMain.Visible = True
            pnlError.Visible = False
        Catch ex As Exception
            moInitError = ex
            lblError.Text = ex.Message
            pnlMain.Visible = False
            pnlError.Visible = True
        End Try
    End Sub

    'Retrieves the design time settings from the definition of the variable
    Protected Function DesignTimeSettings() As Engine.DesignTimeSettings
        ' Return the VarDefinition's design time settings
        Return moDesign
    End Function

    'Accessor to the class instance variable
    Private Function SLDesign() As StaticListDesignTimeSettings
        ' Throws an InvalidCastException if the definition carries a different kind of design-time
        ' settings.
        Return CType(DesignTimeSettings, StaticListDesignTimeSettings)
    End Function

#End Region

#Region " Interface IMenuList "
    Public Overridable Function PreferredHeight() As Integer Implements Utility.IUserProperty.PreferredHeight
        ' A hidden property asks for zero height so the host can collapse it.
        If SLDesign.HideFromUser Then
            Return 0
        Else
            Return 40
        End If
    End Function

    Public Function PreferredWidth() As Integer Implements Utility.IUserProperty.PreferredWidth
        ' lblWidth always holds a copy of the caption text, so its width tracks the caption.
        Return lblWidth.Width
    End Function


    Private Sub lblCaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCaption.TextChanged
        lblWidth.Text = lblCaption.Text
    End Sub

#End Region

#Region " Other Implementation Specific Routines "

    'Fills the list with the options
    Private Sub pPopulateList()
        ' Detached while filling so that loading the stored selection does not save it back or
        ' raise DataChanged.
        RemoveHandler cmbItems.SelectedIndexChanged, AddressOf cmbItems_SelectedIndexChanged
        moInfo = CType(moElem.PropertyNode(moVar.Name).ValueObject(""), SelectableListInfo)
        cmbItems.Items.Clear()
        Dim loItem As ListItem
        For Each loItem In moInfo.ListOfItems
            cmbItems.Items.Add(loItem)
        Next
        If moInfo.SelectedItem Is Nothing Then
            cmbItems.SelectedIndex = -1
        Else
            ' If the stored item cannot be selected, the error is ignored and the combo keeps
            ' whatever selection it has.
            Try
                cmbItems.SelectedItem = moInfo.SelectedItem
            Catch
            End Try
        End If
        AddHandler cmbItems.SelectedIndexChanged, AddressOf cmbItems_SelectedIndexChanged
    End Sub

    Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
        Dim loItem As ListItem
        Try
            loItem = CType(cmbItems.SelectedItem, ListItem)
            ' With only a definition there is no element to save into.
            If Not moElem Is Nothing Then
                Dim vsValue As String
                If loItem Is Nothing Then
                    vsValue = ""
                Else
                    vsValue = loItem.ItemValue
                End If
                ' Saves when nothing was stored, or when a real item with a different value is
                ' picked. For example, stored "A": picking "B" saves, picking "A" again does
                ' nothing, and clearing the selection saves nothing.
                If moInfo.SelectedItem Is Nothing OrElse (Not loItem Is Nothing AndAlso moInfo.SelectedItem.ItemValue <> vsValue) Then
                    moInfo.SetSelectedValue(vsValue)
                    moInfo.Save()
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user, not passed up through the event.
            ShowError(ex, "")
        End Try
    End Sub

    'Raises the DataChanged event
    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub


#End Region

#Region " Interface Utility.IMenuList "

    Public Function Items() As Microsoft.VisualBasic.Collection Implements Utility.IMenuList.Items
        Dim loColl As New Microsoft.VisualBasic.Collection
        If Not moInitError Is Nothing Then
            Throw moInitError
        End If
        Dim loItem As ListItem
        For Each loItem In moInfo.ListOfItems
            loColl.Add(loItem.DisplayValue)
        Next
        Return loColl
    End Function

    Public Function SelectedItem() As String Implements Utility.IMenuList.SelectedItem
        ' If no item is selected, the first Return fails and execution resumes at the next line,
        ' which returns an empty string.
        On Error Resume Next
        Return moInfo.SelectedItem.DisplayValue
        Return ""
    End Function

    ''' <summary>
    ''' Only the first item with a matching display value is used; an unknown value changes nothing.
    ''' </summary>
    Public Sub SelectItem(ByVal vsItem As String) Implements Utility.IMenuList.SelectItem
        Dim loItem As ListItem
        For Each loItem In moInfo.ListOfItems
            If loItem.DisplayValue = vsItem Then
                moInfo.SetSelectedValue(loItem.ItemValue)
                ' The SelectedIndexChanged this fires finds the stored value unchanged, so it does
                ' not save a second time.
                cmbItems.SelectedItem = moInfo.SelectedItem
                moInfo.Save()
                OnDataChanged()
                Exit For
            End If
        Next
    End Sub

    Private Sub ucStaticList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

    Private Sub lblError_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblError.TextChanged
        ' The tooltip shows the full message even when the label cuts it off.
        ToolTip1.SetToolTip(lblError, lblError.Text)
    End Sub

#End Region

#Region " Interface IProjectPropertyTreeItem "

    Public Sub Init3(ByVal voPropertyNode As System.Windows.Forms.TreeNode, ByVal voImageReference As Utility.ImageReference) Implements Utility.IProjectPropertyTreeItem.Init
        voPropertyNode.Text = Me.psNodeText
    End Sub

    Private Function psNodeText() As String
        ' For example "Colour" with no selection, or "Colour (Red)" once Red is selected.
        If moInfo.SelectedItem Is Nothing Then
            Return moVar.Description
        Else
            Return moVar.Description & " (" & moInfo.SelectedItem.DisplayValue & ")"
        End If
    End Function
#End Region

End Class
