''' <summary>
''' Static list editor that, on load, points its help provider at the shared help file and attaches
''' the editor help topic to itself.
''' </summary>
Public Class ucGenForEdit
    Inherits ElmeLia.ucStaticList

  Const HELP_EDITOR As String = "Parser_gentype_GUI.htm"
  Const HELP_OVERVIEW As String = "Parser_gentype.htm"

  Private Sub ucGenForEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.HelpProvider1.HelpNamespace = modDalnoRex.DalnoRexHelpFile()
    Me.HelpProvider1.SetHelpKeyword(Me, HELP_EDITOR)
  End Sub
End Class
