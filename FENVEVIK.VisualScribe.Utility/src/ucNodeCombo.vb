' A design-time editor that fills a combo box with the same template's other variables whose type
' can be cast to DataTypeToShow. It stores the chosen variable's Key in a sub-item of the edited
' variable's configuration. SubKeyName and DataTypeToShow must be set before Init, because Init
' reads both to build the list and to preselect the stored key. Picking an entry writes the key
' back, and DataChanged is raised only when the key actually changes.
Imports FENVEVIK.VisualScribe.Engine

Public Class ucNodeCombo
    Implements IDesignProperty

    Public Event DataChanged As IDesignProperty.DataChangedEventHandler Implements IDesignProperty.DataChanged

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lblCaption.Text = Me.DisplayCaption

    End Sub

    Protected moVar As Engine.VarDefinition
    Protected moConf As Engine.CustomProperty

    Private msShowDatatype As String
    Private msSubKeyName As String = String.Empty
    Public Property SubKeyName() As String
        Get
            Return msSubKeyName
        End Get
        Set(ByVal Value As String)
            msSubKeyName = Value
        End Set
    End Property

    Public Overridable Sub Init(ByVal voVarDef As Engine.VarDefinition) Implements IDesignProperty.Init
        moVar = voVarDef
        moConf = moVar.Configuration

        ' The stored Key picks the initial selection; SubKeyName defaults to an empty string.
        pPopulateList(moConf.SubItem(SubKeyName).Value("Key"))
    End Sub

    Public Property DisplayCaption() As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal Value As String)
            lblCaption.Text = Value
        End Set
    End Property

    Public Property DataTypeToShow() As String
        Get
            Return msShowDatatype
        End Get
        Set(ByVal Value As String)
            msShowDatatype = Value
        End Set
    End Property

    Private Sub pPopulateList(ByVal vsSelectedGUID As String)
        Dim col As Collection
        Dim x As Integer
        Dim u As New Utility
        ' Clearing first means a repeated Init does not add duplicate entries.
        cmbItems.Items.Clear()
        ' The cast route gives variables whose declared type is registered by a parser that can
        ' cast to DataTypeToShow, keyed by name.
        col = u.MatchingTypesCollection(moVar.VarDefinitions.Template, DataTypeToShow, MatchTypeMethod.AbleToCast)
        Dim oVar As VarDefinition
        For Each oVar In col
            ' Leaves out the variable being edited, so it cannot point at itself.
            If Not oVar Is moVar Then
                x = cmbItems.Items.Add(New GenericListItem(oVar.Name, oVar))
                If oVar.Key = vsSelectedGUID Then
                    ' Setting the index raises SelectedIndexChanged. The key already matches the
                    ' stored one, so nothing is written and DataChanged is not raised.
                    cmbItems.SelectedIndex = x
                End If
            End If
        Next
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs)
    End Sub

    Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
        'Set the chosen item as the default
        Try
            If cmbItems.SelectedItem Is Nothing = False Then
                Dim gli As GenericListItem = CType(cmbItems.SelectedItem, GenericListItem)
                Dim oSelVar As VarDefinition = CType(gli.Value, VarDefinition)
                Dim sNewVar As String = oSelVar.Key
                ' The comparison keeps a reselection of the current variable from raising
                ' DataChanged.
                If sNewVar <> moConf.SubItem(SubKeyName).Value("Key") Then
                    moConf.SubItem(SubKeyName).Value("Key") = sNewVar
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user instead of leaving the event handler.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
