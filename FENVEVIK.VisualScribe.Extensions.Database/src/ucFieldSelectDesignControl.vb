' Design-time editor for a field-select variable, built from a table list, a generate-for list and
' two option checkboxes. Init must run before any handler fires, because every handler uses the
' design settings it casts from the variable definition. Init also hands the definition to both
' child lists and loads the checkboxes from the settings. After that, a checkbox change or a
' child's DataChanged event updates the settings, saves them and raises this control's own
' DataChanged.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucFieldSelectDesignControl
  Inherits System.Windows.Forms.UserControl
  Implements IDesignProperty

  Protected moVar As VarDefinition
  Private moDesign As FieldSelectDesignTimeSettings

  Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Public Overridable Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
    moVar = voVarDef
    moDesign = CType(moVar.DesignTimeSettings, FieldSelectDesignTimeSettings)
    ucTableList.Init(voVarDef)
    ucGenFor.DataType = "DBSelection"
    ucGenFor.Init(voVarDef)

    ' Setting Checked here raises CheckedChanged, but the value then equals the setting, so the
    ' handlers neither save nor raise DataChanged while loading.
    chkQualified.Checked = moDesign.ShowFullNames
    chkSingleSelection.Checked = moDesign.SingleSelection
  End Sub

  Protected Sub OnDataChanged()
    RaiseEvent DataChanged(Me, New System.EventArgs)
  End Sub

  Private Sub chkQualified_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkQualified.CheckedChanged
    Try
      ' Saving and notifying only on a real difference keeps repeated or programmatic assignments
      ' from writing the settings again.
      If chkQualified.Checked <> moDesign.ShowFullNames Then
        moDesign.ShowFullNames = chkQualified.Checked
        moDesign.Save()
        OnDataChanged()
      End If
    Catch ex As Exception
      ' Errors are shown to the user rather than allowed to escape the event handler.
      modError.ShowError(ex, "")
    End Try
  End Sub
  Private Sub chkSingleSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSingleSelection.CheckedChanged
    Try
      If chkSingleSelection.Checked <> moDesign.SingleSelection Then
        moDesign.SingleSelection = chkSingleSelection.Checked
        moDesign.Save()
        OnDataChanged()
      End If
    Catch ex As Exception
      modError.ShowError(ex, "")
    End Try
  End Sub

  ''' <summary>
  ''' Changes from either child list are saved and forwarded without any comparison, so every child
  ''' notification causes a save.
  ''' </summary>
  Private Sub ucTableList_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTableList.DataChanged, ucGenFor.DataChanged
    moDesign.Save()
    OnDataChanged()
  End Sub

  Private Sub ucFieldSelectDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.HelpProvider1.HelpNamespace = modDalnoRex.DalnoRexHelpFile()
  End Sub
End Class
