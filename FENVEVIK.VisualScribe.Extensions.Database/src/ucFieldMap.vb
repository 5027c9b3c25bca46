' Provides a run-time button editor and a design-time settings panel for a field map property,
' plus a drag payload class and a tree view that reports when its top node changes. ucFieldMap
' reads the element's stored map and the design-time single-selection flag, passes both to an edit
' dialog, and raises a data change only when the dialog reports an edit. ucFieldMapDesignControl
' fills two combo boxes with other definitions that can cast to "DBTables". It writes each user
' change back to the shared FieldMapDesignTimeSettings, saving and raising DataChanged only when a
' value really differs. Init must run before any handler fires, because the handlers read the
' fields it sets.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
''' <summary>
''' Holds the source display table and a collection of dragged columns; DragColumns returns that
''' same collection, so callers fill it through the property.
''' </summary>
Friend Class clsDisplayTableDragData
    Private moDisplayTable As ucDisplayTable
    Private mcolDragColumn As Collection

    Public Sub New(ByVal sender As ucDisplayTable)
        mcolDragColumn = New Collection
        moDisplayTable = sender
    End Sub

    Public ReadOnly Property DragColumns() As Collection
        Get
            DragColumns = mcolDragColumn
        End Get
    End Property

    Public ReadOnly Property Sender() As ucDisplayTable
        Get
            Sender = moDisplayTable
        End Get
    End Property
End Class
Friend Class ucTreeView
	Inherits Windows.Forms.TreeView
    '------------------------------------------------------------------------
    ' This overridden treeview fires the TopNodeChanged event after any scrolling
    ' This is helpful in drawing the control.
    '------------------------------------------------------------------------
    Public Event TopNodeChanged(ByVal sender As Object)
    ''' <summary>
    ''' Top node remembered at the last paint; the comparison is by reference, so the event fires
    ''' once for each change of top node, detected when the control repaints.
    ''' </summary>
    Private moTopNode As TreeNode = Nothing
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not (moTopNode Is Me.TopNode) Then
            RaiseEvent TopNodeChanged(Me)
            moTopNode = Me.TopNode
        End If
        MyBase.OnPaint(e)
    End Sub
    Protected Overrides Sub OnNotifyMessage(ByVal m As Message)
        MyBase.OnNotifyMessage(m)
    End Sub
End Class
Public Class ucFieldMap
	Inherits ucButtonAndText

	Public Overrides Sub TEOnButtonClick()
        Dim ofrm As New frmEditFieldMap
        Dim obList As FieldMapInfo
        Dim bSingle As Boolean
        Dim oDesign As FieldMapDesignTimeSettings
        ' The dialog gets the element's current map value for this variable, and only a True
        ' result from bEditMap raises the change notification.
        obList = moElem.PropertyNode(moVar.Name).ValueObject
        ' CType throws InvalidCastException if the variable's design settings are not
        ' FieldMapDesignTimeSettings.
        oDesign = CType(moVar.DesignTimeSettings, FieldMapDesignTimeSettings)
        bSingle = oDesign.SingleSelection
        If ofrm.bEditMap(ParentForm, obList, bSingle, moVar.Description) Then
            OnDataChanged()
        End If
    End Sub
End Class
Partial Public Class ucFieldMapDesignControl
    Inherits System.Windows.Forms.UserControl
    Implements Utility.IDesignProperty

    Private moVarDef As VarDefinition
    ''' <summary>
    ''' These references are keyed "LeftTable" and "RightTable" in the design settings, and each
    ''' combo writes its selected definition's key into one of them.
    ''' </summary>
    Private moLeft As VarDefinitionReference
    Private moRight As VarDefinitionReference
    ''' <summary>
    ''' Candidate list built on the first pPopulateList call and reused for the second combo, so the
    ''' template is searched once per control instance.
    ''' </summary>
    Private mcolTypes As Collection

    Private moDesign As FieldMapDesignTimeSettings
    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Sub OnDataChanged(ByVal e As System.EventArgs)
        RaiseEvent DataChanged(Me, e)
    End Sub

    Public Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        moVarDef = voVarDef
        moDesign = CType(moVarDef.DesignTimeSettings, FieldMapDesignTimeSettings)
        moLeft = moDesign.References.Item("LeftTable")
        moRight = moDesign.References.Item("RightTable")
        ' The handlers are detached while the combos are filled, so setting SelectedIndex during
        ' population does not write the key back, save and raise DataChanged.
        RemoveHandler cmbLeft.SelectedIndexChanged, AddressOf Combos_SelectedIndexChanged
        RemoveHandler cmbRight.SelectedIndexChanged, AddressOf Combos_SelectedIndexChanged
        pPopulateList(cmbLeft, moLeft.ReferenceKey)
        pPopulateList(cmbRight, moRight.ReferenceKey)
        ' The check boxes are set while their handlers stay attached; each handler compares with
        ' moDesign first, so restoring stored values causes no save.
        chkSingleSelection.Checked = moDesign.SingleSelection
        chkMultiLeft.Checked = moDesign.AllowMultipleJoinsOnLeft
        chkMultiRight.Checked = moDesign.AllowMultipleJoinsOnRight
        AddHandler cmbLeft.SelectedIndexChanged, AddressOf Combos_SelectedIndexChanged
        AddHandler cmbRight.SelectedIndexChanged, AddressOf Combos_SelectedIndexChanged
    End Sub
    Private Sub pPopulateList(ByVal vcmbList As ComboBox, ByVal vsCurSelected As String)
        Dim i As Integer
        Dim oVar As VarDefinition
        Dim ofunc As New Utility.Utility
        vcmbList.Items.Clear()
        If mcolTypes Is Nothing Then
            mcolTypes = ofunc.MatchingTypesCollection(moVarDef.VarDefinitions.Template, "DBTables", MatchTypeMethod.AbleToCast)
        End If
        For Each oVar In mcolTypes
            ' The variable being edited is left out, so a map cannot name itself as one of its
            ' tables.
            If oVar Is moVarDef Then
                '    Do nothing
            Else
                i = vcmbList.Items.Add(New Utility.GenericListItem(oVar.Name, oVar))
                ' If no key matches, the combo keeps no selection; if several match, the last one
                ' found stays selected.
                If oVar.Key = vsCurSelected Then
                    vcmbList.SelectedIndex = i
                End If
            End If
        Next
    End Sub
    Private Sub Combos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLeft.SelectedIndexChanged, cmbRight.SelectedIndexChanged
        ' IIf evaluates both arguments; cmbLeft maps to the left reference and any other sender
        ' maps to the right one.
        Dim ref As VarDefinitionReference = IIf(sender Is cmbLeft, moLeft, moRight)
        Dim ocmb As ComboBox
        Dim oListItem As GenericListItem
        Dim oVar As VarDefinition
        Dim sNewKey As String

        ocmb = CType(sender, ComboBox)

        Try
            oListItem = CType(ocmb.SelectedItem, GenericListItem)
            ' An empty selection becomes the empty key, so clearing a combo clears the reference.
            If oListItem Is Nothing Then
                sNewKey = ""
            Else
                oVar = CType(oListItem.Value, VarDefinition)
                sNewKey = oVar.Key
            End If
            ' Reselecting the table already stored leaves the keys equal, so nothing is saved or
            ' raised.
            If ref.ReferenceKey <> sNewKey Then
                ref.ReferenceKey = sNewKey
                ref.Save()
                OnDataChanged(EventArgs.Empty)
            End If

        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub
    Private Sub chkSingleSelection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSingleSelection.CheckedChanged

        Try
            ' Xor is True only when the box and the stored flag differ: Checked True against
            ' stored False saves, while True against True does nothing.
            If (chkSingleSelection.Checked Xor moDesign.SingleSelection) Then
                moDesign.SingleSelection = chkSingleSelection.Checked
                moDesign.Save()
                OnDataChanged(EventArgs.Empty)
            End If
            ' Runs even when nothing changed, so pnlLR is disabled whenever single selection is
            ' on, including when Init restores the flag.
            pnlLR.Enabled = Not chkSingleSelection.Checked
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucFieldMapDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = modDalnoRex.DalnoRexHelpFile()
    End Sub

    Private Sub chkMultiLeft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiLeft.CheckedChanged
        Try
            ' Same compare-then-save pattern as single selection, so repeated events with an
            ' unchanged value do not save again.
            If moDesign.AllowMultipleJoinsOnLeft <> chkMultiLeft.Checked Then
                moDesign.AllowMultipleJoinsOnLeft = chkMultiLeft.Checked
                moDesign.Save()
                Me.OnDataChanged(EventArgs.Empty)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub chkMultiRight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiRight.CheckedChanged
        Try
            If moDesign.AllowMultipleJoinsOnRight <> chkMultiRight.Checked Then
                moDesign.AllowMultipleJoinsOnRight = chkMultiRight.Checked
                moDesign.Save()
                Me.OnDataChanged(EventArgs.Empty)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub
End Class
