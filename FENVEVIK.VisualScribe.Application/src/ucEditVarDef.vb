' User control that edits the name and description of a VarDefinition through two text boxes and
' raises evDataChanged whenever it writes a change back. Init loads the object with mbInitialising
' set, so the description's TextChanged handler does not push the values back while the boxes are
' being filled. The description is written on every keystroke and again on validation. The name is
' written only on validation. If that assignment throws, focus stays in the box and the error
' provider shows the message until a later successful validation clears it.
Imports FENVEVIK.VisualScribe.Engine

Friend Class ucEditVarDef
    Inherits System.Windows.Forms.UserControl

#Region "Private Memeber Objects"
    Private moVar As VarDefinition
    Private mbInitialising As Boolean
#End Region

#Region "Public Events"
    Public Event evDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Private Sub"
    ''' <summary>
    ''' Init must run before the user edits, because every handler reads and writes moVar.
    ''' </summary>
    Public Sub Init(ByVal voDef As VarDefinition)
        On Error Resume Next
        mbInitialising = True
        moVar = voDef
        txtNodeName.Text = moVar.Name
        txtDesc.Text = moVar.Description
        mbInitialising = False
    End Sub

    ''' <summary>
    ''' The getter reports only the name box, but the setter locks or unlocks both boxes together.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return txtNodeName.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            txtNodeName.ReadOnly = Value
            txtDesc.ReadOnly = Value
        End Set
    End Property

    Private Sub txtDesc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        On Error Resume Next
        ' Skipped during Init so that loading the text is not reported as a user change.
        If mbInitialising = False Then
            moVar.Description = txtDesc.Text
            RaiseEvent evDataChanged(Me, System.EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' The name is committed only when focus leaves the box. If the setter throws, e.Cancel keeps
    ''' focus here and the text is selected so the user can retype it.
    ''' </summary>
    Private Sub txtNodeName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNodeName.Validating
        Try
            If moVar.Name <> txtNodeName.Text Then
                moVar.Name = txtNodeName.Text
                RaiseEvent evDataChanged(Me, System.EventArgs.Empty)
            End If
        Catch ex As Exception
            e.Cancel = True
            txtNodeName.SelectAll()
            'Sets the error
            Me.ErrorProvider1.SetError(txtNodeName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' TextChanged has normally copied the text already, so this finds a difference and raises
    ''' evDataChanged only when the two have drifted apart.
    ''' </summary>
    Private Sub txtDesc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDesc.Validating
        On Error Resume Next
        If moVar.Description <> txtDesc.Text Then
            moVar.Description = txtDesc.Text
            RaiseEvent evDataChanged(Me, System.EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Validating did not cancel, so it removes any message left by an earlier
    ''' rejected name.
    ''' </summary>
    Private Sub txtNodeName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNodeName.Validated
        'Sets the error
        Me.ErrorProvider1.SetError(txtNodeName, "")
    End Sub
#End Region


End Class
