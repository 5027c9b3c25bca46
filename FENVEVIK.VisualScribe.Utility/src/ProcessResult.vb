' Abstract base for handlers run on a generation result. Subclasses supply a display name and say
' whether they handle errors and warnings. They override ExecuteResult and Configure as needed.
' Status text goes out through OnStatusMessage, which raises StatusMessage with this handler as
' the sender.
Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Public MustInherit Class ProcessResult
    Public Event StatusMessage(ByVal sender As Object, ByVal e As StatusMessageEventArgs)

    Public MustOverride ReadOnly Property DisplayName() As String
    Public MustOverride ReadOnly Property CanHandleErrors() As Boolean
    Public MustOverride ReadOnly Property CanHandleWarnings() As Boolean

    ''' <summary>
    ''' The base implementation does nothing, so a subclass that does not override it performs no
    ''' action.
    ''' </summary>
    Public Overridable Sub ExecuteResult(ByVal voGenRes As FENVEVIK.VisualScribe.Engine.GenerateResult, _
                                         ByVal voDoc As FENVEVIK.VisualScribe.Engine.Document, _
                                         ByVal voItemConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, _
                                         ByVal voGeneralConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, _
                                         ByVal vfrmMain As System.Windows.Forms.Form)

    End Sub

    Protected Sub OnStatusMessage(ByVal e As StatusMessageEventArgs)
        ' Subclasses cannot raise the event directly, so they report status through this method.
        RaiseEvent StatusMessage(Me, e)
    End Sub

    ''' <summary>
    ''' The body assigns nothing, so the base version returns False, the default Boolean value in
    ''' Visual Basic.
    ''' </summary>
    Public Overridable Function Configure(ByVal vfrmMDIParent As System.Windows.Forms.Form, _
                                          ByVal voItemConfig As FENVEVIK.VisualScribe.Engine.CustomProperty, _
                                          ByVal voGeneralConfig As FENVEVIK.VisualScribe.Engine.CustomProperty) As Boolean
    End Function
End Class
