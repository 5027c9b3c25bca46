Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Design-time picker for one reference of a property's design settings: the entry VarReferenceKey
''' of VarDefinition.DesignTimeSettings.References. It lists the Node definitions in the template's
''' scope of data type DataType (or castable to it with CastingAllowed); a choice is saved to the
''' reference at once and raises DataChanged. ShowScriptBuildingTimeOption adds an entry whose key
''' "_SBT" leaves the choice to script building time.
''' </summary>
Public Class ucNodeSelector
    Inherits System.Windows.Forms.UserControl

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Const SBT_KEY As String = "_SBT"
    Private lblCaption As System.Windows.Forms.Label
    Private WithEvents cmbItems As System.Windows.Forms.ComboBox
    Protected moVar As VarDefinition
    Private moRef As VarDefinitionReference
    Private mbLoading As Boolean

    Public Property DataType As String = ""
    Public Property CastingAllowed As Boolean
    Public Property ShowScriptBuildingTimeOption As Boolean
    Public Property VarReferenceKey As String = ""

    Public Sub New()
        MyBase.New()
        lblCaption = New System.Windows.Forms.Label
        lblCaption.AutoSize = True
        lblCaption.Font = New Font("Microsoft Sans Serif", 6.75!)
        cmbItems = New System.Windows.Forms.ComboBox
        cmbItems.DropDownStyle = ComboBoxStyle.DropDownList
        cmbItems.Location = New Point(0, 12)
        cmbItems.Size = New Size(256, 21)
        cmbItems.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {cmbItems, lblCaption})
        Me.Size = New Size(256, 40)
    End Sub

    Public Property Caption() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal Value As String)
            lblCaption.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' DataType (or SupportsInterface) and VarReferenceKey must be set first.
    ''' </summary>
    Public Sub Init(ByVal voVarDef As VarDefinition)
        moVar = voVarDef
        moRef = moVar.DesignTimeSettings.References.Item(VarReferenceKey)
        mbLoading = True
        cmbItems.Items.Clear()
        If ShowScriptBuildingTimeOption Then pAddItem("(Chosen at Script Building Time)", SBT_KEY)
        Dim oVar As VarDefinition
        For Each oVar In pcolCandidates()
            If oVar IsNot moVar Then pAddItem(oVar.Name, oVar.Key)
        Next
        mbLoading = False
    End Sub

    Private Sub pAddItem(ByVal vsDisplay As String, ByVal vsKey As String)
        Dim x As Integer = cmbItems.Items.Add(New GenericListItem(vsDisplay, vsKey))
        If vsKey = moRef.ReferenceKey Then cmbItems.SelectedIndex = x
    End Sub

    ''' <summary>
    ''' The definitions offered; moVar itself is skipped by the caller.
    ''' </summary>
    Protected Overridable Function pcolCandidates() As Collection
        Dim oTemplate As ScriptTemplate = moVar.VarDefinitions.Template
        If CastingAllowed Then Return New Utility().MatchingTypesCollection(oTemplate, DataType, MatchTypeMethod.AbleToCast)
        Dim col As New Collection
        Dim oVar As VarDefinition
        For Each oVar In Utility.VarDefsInTemplateScope(oTemplate, moVar, True)
            If oVar.DataType = DataType Then col.Add(oVar)
        Next
        Return col
    End Function

    Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
        If mbLoading OrElse cmbItems.SelectedItem Is Nothing Then Exit Sub
        Try
            moRef.ReferenceKey = CStr(CType(cmbItems.SelectedItem, GenericListItem).Value)
            moRef.Save()
            RaiseEvent DataChanged(Me, System.EventArgs.Empty)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class

''' <summary>
''' Node picker that offers the definitions whose data type's parser is a SupportsInterface (a
''' parser class or an interface it implements).
''' </summary>
Public Class ucInterfaceNodeSelector
    Inherits ucNodeSelector

    Public Property SupportsInterface As System.Type

    Protected Overrides Function pcolCandidates() As Collection
        Dim col As New Collection
        Dim oVar As VarDefinition
        Dim oFinder As FindObject = moVar.VarDefinitions.Template.Templates.Library.Document.Finder
        For Each oVar In Utility.VarDefsInTemplateScope(moVar.VarDefinitions.Template, moVar, True)
            If SupportsInterface IsNot Nothing AndAlso SupportsInterface.IsInstanceOfType(oFinder.Item(FindObjectType.fotParser, oVar.DataType)) Then col.Add(oVar)
        Next
        Return col
    End Function
End Class
