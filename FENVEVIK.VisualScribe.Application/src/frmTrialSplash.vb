' Shows a modal trial splash screen whose text names the product, and lets the user register for
' the trial over the web. Registration first checks the name and email fields, then sends them as
' query-string values to a web page. It reads an optional XML RESPONSE from the reply, which can
' either replace the success message or turn it into an error. The "don't show" checkbox writes
' its inverse to the app settings and saves them at once. Registration ticks that box after a
' successful reply.
Imports FENVEVIK.VisualScribe.Overlay

Public Class frmTrialSplash
    Inherits System.Windows.Forms.Form

    Private moIdentity As IProductIdentity

    Private moSettings As clsAppSettings

    Public Sub ShowTheForm(ByVal voParent As Form, ByVal voIdentity As IProductIdentity, ByVal voSettings As clsAppSettings)

        moIdentity = voIdentity
        moSettings = voSettings

        ' Runs before ShowDialog because the modal call blocks until the form closes; covers the
        ' form caption and two labels.
        pSetLabelText(Me)
        pSetLabelText(Me.lblDownloaded)
        pSetLabelText(Me.lblThankYou)

        Me.ShowDialog(voParent)

    End Sub


    Private Sub pSetLabelText(ByVal voLabel As Control)

        ' Needs moIdentity already assigned, so ShowTheForm sets the fields before calling this.
        voLabel.Text = voLabel.Text.Replace("%P", moIdentity.ProductName)

    End Sub


    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click

        Dim oWebClient As System.Net.WebClient
        Dim aResult() As Byte
        Dim sResult As String
        Dim sMessage As String
        Dim xDoc As Xml.XmlDocument
        Dim xResponse As Xml.XmlNode
        Dim xMessage As Xml.XmlNode

        Try
            Me.Cursor = Cursors.WaitCursor


            ' Each check throws on an empty field, so only the first empty field is reported and
            ' gets focus.
            pCheckField(Me.txtFirst, "first name")
            pCheckField(Me.txtLast, "last name")
            pCheckField(Me.txtEmail, "email address")


            If Not Me.txtEmail.Text Like "*@*.*" Then
                Throw New ApplicationException("Please enter a valid email address")
            End If


            oWebClient = New System.Net.WebClient
            oWebClient.BaseAddress = "http://www.vendor.example/"
            oWebClient.QueryString.Add("Referer", "regtrial")
            oWebClient.QueryString.Add("firstname", Me.txtFirst.Text)
            oWebClient.QueryString.Add("lastname", Me.txtLast.Text)
            oWebClient.QueryString.Add("email", Me.txtEmail.Text)
            oWebClient.QueryString.Add("product", moIdentity.ProductName)
            aResult = oWebClient.DownloadData("RegTrial.asp")

            ' The reply bytes are decoded as ASCII before being parsed as XML.
            sResult = System.Text.Encoding.ASCII.GetString(aResult)

            sMessage = "Your email address has been successfully registered"

            xDoc = New Xml.XmlDocument
            xResponse = Nothing

            ' A reply that is not XML is ignored, so it counts as success with the default
            ' message.
            Try
                xDoc.LoadXml(sResult.Trim)
                xResponse = xDoc.SelectSingleNode("RESPONSE")
            Catch ex As Exception
            End Try

            ' MESSAGE is checked before ERROR; an ERROR node throws into the outer handler, which
            ' shows it as a registration error.
            If Not xResponse Is Nothing Then
                xMessage = xResponse.SelectSingleNode("MESSAGE")
                If Not xMessage Is Nothing Then
                    sMessage = xMessage.InnerText
                Else
                    xMessage = xResponse.SelectSingleNode("ERROR")
                    If Not xMessage Is Nothing Then
                        Throw New ApplicationException(xMessage.InnerText)
                    End If
                End If
            End If

            MsgBox(sMessage, MsgBoxStyle.OkOnly, "Registration Successful")

            ' Setting this fires CheckedChanged, which saves the setting so the screen is not
            ' shown again.
            chkDontShow.Checked = True

            Me.Close()

        Catch ex As Exception

            ShowError(ex, "Trial Registration Error")

        End Try

        ' Placed after Try so the cursor is reset on both success and error.
        Me.Cursor = Cursors.Default

    End Sub


    Private Sub pCheckField(ByVal txtField As TextBox, ByVal vsName As String)

        If txtField.Text = "" Then
            txtField.Focus()
            Throw New ApplicationException("Please enter your " + vsName)
        End If

    End Sub


    Private Sub chkDontShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDontShow.CheckedChanged

        ' Any failure while updating or saving the settings is skipped silently.
        On Error Resume Next

        moSettings.ShowRegTrialScreen = Not chkDontShow.Checked

        clsSettingsManager.Save(moSettings)


    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

End Class
