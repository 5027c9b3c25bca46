' Shows a script's source XML in an editor control with its buttons hidden, and can highlight one
' script node within it.
Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility
Imports IxreVio.ScriptEditor

Friend Class frmShowSource
    Inherits System.Windows.Forms.Form

    Public WriteOnly Property oHighlight() As XmlNode
        Set(ByVal Value As XmlNode)

            seSource.HighlightScriptNode = Value

        End Set
    End Property

    Public Property oText() As XmlNode
        Get
            oText = seSource.oText
        End Get
        Set(ByVal Value As XmlNode)

            ' Load the built-in list only once, when the editor has none, and before the text is
            ' set.
            If seSource.BuiltIns.Count = 0 Then
                seSource.BuiltIns = Intellisense.colBuiltIns(Nothing)
            End If
            seSource.oText = Value

        End Set
    End Property

    
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        seSource.ButtonsVisible = False
    End Sub

End Class
