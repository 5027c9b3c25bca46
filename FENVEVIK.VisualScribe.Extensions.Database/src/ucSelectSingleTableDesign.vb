' Offers a design-time drop-down of the template's other variables whose type can be cast to
' DataTypeToShow. The chosen variable's Key is stored under the SubKeyName sub-item of the
' configured variable. Derived selectors override SubKeyName, DataTypeToShow and DisplayCaption to
' reuse the same flow. Init must run first: it fills the list and preselects the stored key. Later
' selection changes write the new key and raise DataChanged.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucSelectSingleTableDesign
    Implements IDesignProperty

    Public Event DataChanged As IDesignProperty.DataChangedEventHandler Implements IDesignProperty.DataChanged

    Protected moVar As VarDefinition
    Protected moConf As CustomProperty

    ''' <summary>
    ''' Derived classes return other keys, so several selectors can store separate choices in one
    ''' variable's configuration.
    ''' </summary>
    Public Overridable Function SubKeyName() As String
        Return "SOURCE"
    End Function

    Public Sub New()
        MyBase.New()

        ' performs required windows forms designer initialization
        InitializeComponent()
        ' The overridable DisplayCaption runs from the constructor; the base version returns the
        ' label's own text, leaving it unchanged.
        lblCaption.Text = DisplayCaption()
    End Sub

    Public Overridable Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        moVar = voVarDef
        moConf = moVar.Configuration
        pPopulateList(moConf.SubItem(SubKeyName).Value("Key"))
    End Sub

    Protected Overridable Function DisplayCaption() As String
        Return lblCaption.Text
    End Function

    Protected Overridable Function DataTypeToShow() As String
        ' By default, only variables castable to the configured variable's own type are listed.
        Return moVar.DataType
    End Function

    Private Sub pPopulateList(ByVal vsSelectedGUID As String)
        Dim loVar As VarDefinition, lnIdx As Integer
        Dim loUtil As FENVEVIK.VisualScribe.Utility.Utility = New FENVEVIK.VisualScribe.Utility.Utility

        cmbItems.Items.Clear()
        For Each loVar In loUtil.MatchingTypesCollection(moVar.VarDefinitions.Template, DataTypeToShow(), MatchTypeMethod.AbleToCast)
            ' Excludes the variable being configured, so it cannot select itself.
            If Not loVar Is moVar Then
                lnIdx = cmbItems.Items.Add(New GenericListItem(loVar.Name, loVar))
                ' Setting SelectedIndex fires SelectedIndexChanged, but the stored key already
                ' matches, so nothing is written or raised.
                If loVar.Key = vsSelectedGUID Then cmbItems.SelectedIndex = lnIdx
            End If
        Next
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New EventArgs)
    End Sub

    Private Sub cmbItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItems.SelectedIndexChanged
        Try
            If Not cmbItems.SelectedItem Is Nothing Then
                Dim loItem As GenericListItem = cmbItems.SelectedItem
                Dim lsGuid As String = CType(loItem.Value, VarDefinition).Key
                ' Writes and raises DataChanged only on a real change, so repopulating the list
                ' does not signal an edit.
                If lsGuid <> moConf.SubItem(SubKeyName).Value("Key") Then
                    moConf.SubItem(SubKeyName).Value("Key") = lsGuid
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            ' Errors, such as Init not having run, are shown in a message box rather than passed
            ' to the caller.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
