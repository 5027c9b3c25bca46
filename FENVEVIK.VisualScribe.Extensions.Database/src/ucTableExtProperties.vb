' Edits the extended properties of one table-column row: the identity flag, seed, step and default
' value. SetRow binds a DataRow and shows the identity panel only for integer data types;
' otherwise it resets the identity controls. The default-value panel is hidden while identity is
' allowed and checked. The change handlers write control values back into the bound row and skip
' errors, and mbAllowIdentity decides whether seed and step are written.
Imports FENVEVIK.VisualScribe.Engine

Partial Public Class ucTableExtProperties
    ''' <summary>
    ''' Set to True only when the bound row's DataType is Int64, Int32, Int16 or Byte.
    ''' </summary>
    Private mbAllowIdentity As Boolean = False
    Private moRow As DataRow

    Public Sub SetRow(ByVal voRow As DataRow)
        Dim loCols As DataColumnCollection

        ' Reset before rebinding so that a previous row's allowance does not carry over.
        mbAllowIdentity = False

        moRow = voRow
        If moRow Is Nothing Then
            pnlDefaultValue.Visible = False
            pnlIdentity.Visible = False
            Exit Sub
        End If

        loCols = voRow.Table.Columns

        If loCols.Contains("DataType") AndAlso _
            voRow.Item("DataType") IsNot DBNull.Value AndAlso _
            loCols.Contains("Identity") Then
            Select Case voRow.Item("DataType").ToString
                Case GetType(Int64).ToString, _
                    GetType(Int32).ToString, _
                    GetType(Int16).ToString, _
                    GetType(Byte).ToString

                    mbAllowIdentity = True

                    pnlIdentity.Visible = True
                    ' Changing these controls can fire the change handlers, which write the same
                    ' values back into the row because moRow and mbAllowIdentity are already set.
                    chkIdentity.Checked = CBool(voRow.Item("Identity"))
                    Me.txtIdentitySeed.Text = CStr(voRow("IdentitySeed"))
                    Me.txtIdentityStep.Text = CStr(voRow("IdentityStep"))

            End Select
        End If


        ' The seed and step handlers skip the row here because the flag is False, so only the
        ' controls change.
        If Not mbAllowIdentity Then
            chkIdentity.Checked = False
            pnlIdentity.Visible = False
            txtIdentitySeed.Text = CStr(1)
            txtIdentityStep.Text = CStr(1)
        End If

        If loCols.Contains("Default") Then
            ' Appending "" turns DBNull into an empty string before CStr.
            Me.txtDefault.Text = CStr(voRow("Default") & "")
            pnlDefaultValue.Visible = Not (mbAllowIdentity And chkIdentity.Checked)
        Else
            pnlDefaultValue.Visible = False
        End If
        loCols = Nothing
        pnlDefaultValue.BringToFront()
    End Sub

    Private Sub chkIdentity_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIdentity.CheckedChanged
        ' Any error, such as a missing column or no bound row, is skipped and the remaining lines
        ' still run.
        On Error Resume Next
        moRow.Item("Identity") = chkIdentity.Checked
        pnlDefaultValue.Visible = Not (mbAllowIdentity And chkIdentity.Checked)
        pnlIdentDetails.Visible = chkIdentity.Checked
        pnlDefaultValue.BringToFront()
    End Sub


    Private Sub txtIdentitySeed_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdentitySeed.TextChanged
        On Error Resume Next
        If mbAllowIdentity Then
            ' Val parses only the leading numeric text, so "5x" stores 5 and "abc" stores 0.
            moRow.Item("IdentitySeed") = Val(txtIdentitySeed.Text)
        End If
    End Sub

    Private Sub txtIdentityStep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdentityStep.TextChanged
        On Error Resume Next
        If mbAllowIdentity Then
            moRow.Item("IdentityStep") = Val(txtIdentityStep.Text)
        End If
    End Sub
   
    Private Sub txtDefault_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDefault.TextChanged
        On Error Resume Next
        Dim lsValue As String
        lsValue = txtDefault.Text.Trim
        ' Blank or whitespace-only text stores DBNull rather than an empty string.
        moRow("Default") = IIf(lsValue = "", DBNull.Value, lsValue)
    End Sub

End Class
