''' <summary>
''' Displays licence text from an embedded RTF resource in a modal dialog and reports whether the
''' agree option was checked when it closed. GetAccept loads the text, blocks on ShowDialog, then
''' returns mbAccept, which the Closing handler copies from optAgree.
''' </summary>
Public Class frmLA

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mbAccept As Boolean = False

    Public Function GetAccept() As Boolean

        Try
            Dim oAsm As Reflection.Assembly

            Dim oStrm As IO.Stream
            Dim oRdr As IO.StreamReader

            Dim sRTF As String
            ' Reset first so that a failure before the dialog opens returns false.
            mbAccept = False
            oAsm = Me.GetType.Assembly

            oStrm = oAsm.GetManifestResourceStream(Me.GetType.Namespace() & ".FENVEVIK Software Licence Agreement.rtf")

            oRdr = New IO.StreamReader(oStrm)
            sRTF = oRdr.ReadToEnd()
            rtfLicence.Rtf = sRTF

            oRdr.Close()

            oAsm = Nothing

            Me.ShowDialog()

            GetAccept = mbAccept
        Catch ex As Exception
            MsgBox(ex.ToString())
            GetAccept = mbAccept
        End Try

    End Function

    ''' <summary>
    ''' Runs however the form closes, not only through cmdClose.
    ''' </summary>
    Private Sub frmLA_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        mbAccept = optAgree.Checked

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub
End Class
