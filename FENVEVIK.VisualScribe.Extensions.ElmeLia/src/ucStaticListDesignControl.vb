' Edits a list of display/value pairs stored in a variable's design-time settings, using a
' WinForms user control. Init loads the settings, wraps each ListItem in a StaticListEditItem for
' the listbox and selects the first entry; selecting copies that entry into the edit boxes and
' sets moCurItem, which the change handlers use to write edits back. Every edit sets bDirty, which
' starts tmrUpdate; its tick saves the settings and raises DataChanged, so a burst of edits is
' saved once. Option Compare Text makes the string equality tests here, such as the default-value
' match, case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

''' <summary>
''' Wraps a ListItem for display in the listbox; the setters write straight into the wrapped item,
''' so edits change the settings' list without any copy step.
''' </summary>
Friend Class StaticListEditItem

    Private moItem As ListItem
    Private moDesign As StaticListDesignTimeSettings

    Public Sub New(ByVal voItem As ListItem, ByVal voDesign As StaticListDesignTimeSettings)

        moItem = voItem
        moDesign = voDesign
    End Sub

    Public Property Display() As String
        Get
            Return moItem.DisplayValue
        End Get
        Set(ByVal value As String)
            moItem.DisplayValue = value
        End Set
    End Property

    Public Property ItemValue() As String
        Get
            Return moItem.ItemValue
        End Get
        Set(ByVal value As String)
            moItem.ItemValue = value
        End Set
    End Property

    Public ReadOnly Property ListItem() As ListItem
        Get
            Return moItem
        End Get
    End Property

    Public Overloads Overrides Function ToString() As String
        ' Example: Display "Red", ItemValue "R" and a default of "r" give "Red (R) (Default)",
        ' because the comparison ignores case; IIf returns Object, hence the ToString.
        Return Display & " (" & ItemValue & ")" & IIf(moDesign.DefaultItemValue = ItemValue, " (Default)", "").ToString
    End Function
End Class

Partial Public Class ucStaticListDesignControl
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IDesignProperty

    ' (to implement IdesignProperty
    Public Event DataChanged As FENVEVIK.VisualScribe.Utility.IDesignProperty.DataChangedEventHandler Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.DataChanged

    Private moCurItem As StaticListEditItem  ' the current item being edited.  Required for updating Display and Hide Values
    ''' <summary>
    ''' Set once per Init from ShowComboBox; it decides whether cmbValue or txtValue is the visible
    ''' value editor that the selection handler fills.
    ''' </summary>
    Private mbComboMode As Boolean
    Private moSettings As StaticListDesignTimeSettings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Overridable hooks: derived controls can supply the caption, switch to combobox mode and fill
    ''' its choices.
    ''' </summary>
    Protected Overridable Function Caption() As String
        Return lblCaption.Text
    End Function

    Protected Overridable Function ShowComboBox() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Called only while cmbValue is empty, so the choices are filled on the first Init in combobox
    ''' mode and kept on later calls.
    ''' </summary>
    Protected Overridable Sub PopulateAllowedValues(ByVal vcmbBox As System.Windows.Forms.ComboBox)

    End Sub

    Public Sub Init(ByVal voVarDef As Engine.VarDefinition) Implements Utility.IDesignProperty.Init

        ' initialize the current Item
        moCurItem = Nothing

        ' since we don't have a current selection, disable the Remove Button
        cmdRemove.Enabled = False

        ' The definition's settings must be a StaticListDesignTimeSettings; any other type makes
        ' CType throw here.
        moSettings = CType(voVarDef.DesignTimeSettings(), StaticListDesignTimeSettings)

        lstItems.BeginUpdate()

        lblCaption.Text = Caption()

        ' populate the list
        lstItems.Items.Clear()

        Dim oListItem As ListItem
        For Each oListItem In moSettings.StaticList
            ' Every wrapper shares moSettings so that its ToString can check the current default
            ' value.
            Me.lstItems.Items.Add(New StaticListEditItem(oListItem, moSettings))
        Next oListItem

        ' populate the Hide From User Checkbox
        chkHide.Checked = moSettings.HideFromUser

        ' decide if we are showing the Value combobox or textbox
        mbComboMode = ShowComboBox()

        If mbComboMode Then
            If cmbValue.Items.Count = 0 Then
                ' do we need to populate the list of choices?
                PopulateAllowedValues(cmbValue)
            End If

            cmbValue.Visible = True
            txtValue.Visible = False
        Else
            cmbValue.Visible = False
            txtValue.Visible = True
        End If

        If Me.lstItems.Items.Count > 0 Then
            ' Setting the index raises SelectedIndexChanged, which fills the edit boxes and
            ' enables Remove; with an empty list Remove stays disabled.
            Me.lstItems.SelectedIndex = 0
        End If

        lstItems.EndUpdate()

    End Sub

    Private Sub lstItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstItems.SelectedIndexChanged
        Dim oItem As StaticListEditItem

        oItem = CType(lstItems.SelectedItem, StaticListEditItem)

        On Error Resume Next

        If Not oItem Is Nothing Then
            ' Cleared before the boxes are filled, because setting their text and chkDefault
            ' raises the change handlers; with no current item they do nothing instead of copying
            ' the new item's fields into the old one or changing the default.
            moCurItem = Nothing
            txtDisplay.Text = oItem.Display
            chkDefault.Checked = (oItem.ItemValue = moSettings.DefaultItemValue)
            If mbComboMode Then
                cmbValue.Text = oItem.ItemValue
            Else
                txtValue.Text = oItem.ItemValue
            End If
            moCurItem = oItem
            txtDisplay.Focus()
        Else
            moCurItem = Nothing
        End If

        ' Remove's enabled state also drives the edit boxes through cmdRemove_EnabledChanged.
        cmdRemove.Enabled = Not (oItem Is Nothing)

    End Sub

    Private Sub cmdRemove_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.EnabledChanged
        Try
            txtDisplay.Enabled = cmdRemove.Enabled
            txtValue.Enabled = cmdRemove.Enabled
            cmbValue.Enabled = cmdRemove.Enabled

            ' The handlers are detached while the boxes are blanked so the empty text is not taken
            ' as an edit.
            If Not txtValue.Enabled Then
                RemoveHandler txtDisplay.TextChanged, AddressOf Me.txtDisplay_TextChanged
                RemoveHandler txtValue.TextChanged, AddressOf Me.txtValue_TextChanged
                RemoveHandler cmbValue.TextChanged, AddressOf Me.cmbValue_TextChanged
                txtDisplay.Text = ""
                txtValue.Text = ""
                cmbValue.Text = ""
                AddHandler txtDisplay.TextChanged, AddressOf Me.txtDisplay_TextChanged
                AddHandler txtValue.TextChanged, AddressOf Me.txtValue_TextChanged
                AddHandler cmbValue.TextChanged, AddressOf Me.cmbValue_TextChanged

            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The assigned value is ignored: any assignment starts the timer, and edits made before it
    ''' ticks share one save.
    ''' </summary>
    Private WriteOnly Property bDirty() As Boolean
        Set(ByVal Value As Boolean)
            ' set the timer going so that the data is saved 
            tmrUpdate.Enabled = True
        End Set
    End Property

    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick

        ' Stopped first so the save and DataChanged run once per burst of edits rather than on
        ' every interval.
        tmrUpdate.Enabled = False
        moSettings.Save()
        RaiseEvent DataChanged(Me, New System.EventArgs())

    End Sub

    Private Sub txtDisplay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDisplay.TextChanged

        On Error Resume Next
        If Not moCurItem Is Nothing Then
            If moCurItem.Display <> txtDisplay.Text Then
                moCurItem.Display = txtDisplay.Text
                If Not moCurItem Is Nothing Then
                    ' The listbox shows each item's ToString text, so the entry is reinserted to
                    ' show the new display text.
                    pRedrawCurrentItem(lstItems.SelectedIndex)
                End If
                bDirty = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Used when the default changes, because the "(Default)" marker can move between any two
    ''' entries.
    ''' </summary>
    Private Sub pRedrawAllItems()
        ' get the currently selected item
        Dim vnCurItemIndex As Integer = lstItems.SelectedIndex

        ' redraw all items in the listbox
        Dim nCt As Integer
        Dim aoItems As New Collection

        For nCt = 0 To lstItems.Items.Count - 1
            pRedrawCurrentItem(nCt)
        Next

        ' restore the current selection
        lstItems.SelectedIndex = vnCurItemIndex

    End Sub

    Private Sub pRedrawCurrentItem(ByVal vnIndex As Integer)
        lstItems.BeginUpdate()
        Dim oItem As Object = lstItems.Items(vnIndex)
        If Not oItem Is Nothing Then
            ' Detached so the remove, insert and reselect do not run
            ' lstItems_SelectedIndexChanged, which would refill the edit boxes and move focus
            ' while the user is typing.
            RemoveHandler lstItems.SelectedIndexChanged, AddressOf Me.lstItems_SelectedIndexChanged
            lstItems.Items.Remove(oItem)
            lstItems.Items.Insert(vnIndex, oItem)
            lstItems.SelectedIndex = vnIndex
            AddHandler lstItems.SelectedIndexChanged, AddressOf Me.lstItems_SelectedIndexChanged
        End If
        lstItems.EndUpdate()
    End Sub


    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        On Error Resume Next
        If Not moCurItem Is Nothing Then
            If moCurItem.ItemValue <> txtValue.Text Then
                moCurItem.ItemValue = txtValue.Text
                ' Keeps the default following the item: if the default is "A" and this item's
                ' value is edited to "AB", the default becomes "AB", so the marker stays on this
                ' entry.
                If chkDefault.Checked Then
                    moSettings.DefaultItemValue = txtValue.Text
                End If
                If Not moCurItem Is Nothing Then
                    pRedrawCurrentItem(lstItems.SelectedIndex)
                End If
                bDirty = True
            End If
        End If
    End Sub

    Private Sub chkDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefault.CheckedChanged

        On Error Resume Next
        If Not moCurItem Is Nothing Then
            If chkDefault.Checked Then
                ' Checking makes this item's value the default; unchecking clears the default, and
                ' all entries are redrawn because the marker may leave any of them.
                moSettings.DefaultItemValue = moCurItem.ItemValue
            Else
                moSettings.DefaultItemValue = ""
            End If
            pRedrawAllItems()
            bDirty = True
        End If

    End Sub


    ''' <summary>
    ''' Combobox counterpart of txtValue_TextChanged, used when mbComboMode is set.
    ''' </summary>
    Private Sub cmbValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValue.TextChanged
        On Error Resume Next
        If Not moCurItem Is Nothing Then
            If moCurItem.ItemValue <> cmbValue.Text Then
                moCurItem.ItemValue = cmbValue.Text
                If chkDefault.Checked Then
                    moSettings.DefaultItemValue = cmbValue.Text
                End If
                If Not moCurItem Is Nothing Then
                    pRedrawCurrentItem(lstItems.SelectedIndex)
                End If
                bDirty = True
            End If
        End If
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try

            ' A new entry starts with the same placeholder as both display and value; it is added
            ' to the settings and the listbox, and selecting it loads it into the edit boxes.
            Dim oItem As New ListItem("<New Item>", "<New Item>")
            moSettings.StaticList.Add(oItem)
            lstItems.SelectedIndex = lstItems.Items.Add(New StaticListEditItem(oItem, moSettings))

            bDirty = True

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try

            Dim oItem As StaticListEditItem
            oItem = CType(lstItems.SelectedItem, StaticListEditItem)

            ' The entry is removed from both the settings list and the listbox so the two stay in
            ' step.
            If Not oItem Is Nothing Then
                ' remove from the collection
                moSettings.StaticList.Remove(oItem.ListItem)
                ' remove from the listbox
                lstItems.Items.Remove(oItem)
                bDirty = True
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucStaticListDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = modBasic.ElmeLiaHelpFile()
    End Sub

    Private Sub chkHide_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
        Try
            ' The comparison stops Init's own assignment of chkHide.Checked from marking the
            ' settings dirty when the value is unchanged.
            If moSettings.HideFromUser <> chkHide.Checked Then
                moSettings.HideFromUser = chkHide.Checked
                bDirty = True
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

End Class
