' A user control that shows an ElementNodeException in three labels: the element's name, the kind
' and name of the failing variable definition, and the inner exception's message. Setting
' Exception fills the labels; both Init overloads are empty, so the exception must be assigned
' directly.
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucElementNodeErrorDisplay
    Implements IUserProperty

#Region "  Properties  "

    Private moEx As ElementNodeException

    Public Property Exception() As ElementNodeException
        Get
            Return moEx
        End Get
        Set(ByVal value As ElementNodeException)
            moEx = value

            ' Assigning Nothing stores it but leaves the labels showing the previous error.
            If moEx Is Nothing = False Then
                Me.lblElement.Text = moEx.Element.Name
                Dim lsType As String
                Select Case moEx.VarDef.DefType
                    Case enumVarDefType.vdtInput : lsType = "Input"
                    Case enumVarDefType.vdtOutput
                        ' Outputs the template does not expose externally show as "Internal"; any
                        ' definition type other than input or output shows as "Property".
                        If moEx.VarDef.VarDefinitions.Template.OutputIsVisibleExternally(moEx.VarDef.Key) Then
                            lsType = "Output"
                        Else
                            lsType = "Internal"
                        End If
                    Case Else : lsType = "Property"
                End Select
                ' For example, an input named Total reads Input 'Total'.
                Me.lblNode.Text = lsType & " '" & moEx.VarDef.Name & "'"
                Me.lblError.Text = moEx.InnerException.Message
            End If
        End Set
    End Property

#End Region

#Region "  IUserProperty Interface  "

    Public Event DataChanged(ByVal sender As Object, ByVal e As EventArgs) Implements Utility.IUserProperty.DataChanged


    Public Sub Init(ByVal voVar As Engine.VarDefinition) Implements Utility.IUserProperty.Init

    End Sub

    Public Sub Init(ByVal voElement As Engine.Element, ByVal vsPropertyKey As String) Implements Utility.IUserProperty.Init

    End Sub
#End Region

#Region "  UserControl Sizing  "

    Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
        ' Height follows the pnlShow panel, while width is fixed at 160.
        Return Me.pnlShow.Height
    End Function

    Public Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
        Return 160
    End Function
#End Region

End Class
