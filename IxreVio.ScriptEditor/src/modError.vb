Friend Module modError

#Region "Variables"
    Private mcolStack As Collection
    Private msMsgBoxTitle As String = "Visual Scribe"
#End Region 'Variables

#Region "Public Methods"

    Public Sub SetMessageBoxTitle(ByVal vsTitle As String)
        msMsgBoxTitle = vsTitle
    End Sub

    Public Function MessageBoxTitle() As String
        Return msMsgBoxTitle
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Displays a Message Box.
    ''' </summary>
    ''' <param name="vex">Exception that we are trapping.</param>
    ''' <param name="vsTitle">Title for the messagebox.</param>
    ''' <remarks>If no title is given, uses the assembly's product name
    ''' when available, otherwise the stored message box title.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub ShowError(ByVal vex As Exception, Optional ByVal vsTitle As String = "")
        ' With no title given, the assembly's product name takes priority over the stored title.
        If vsTitle = "" Then
            vsTitle = msMsgBoxTitle
            Dim oAssemblyName As System.Reflection.AssemblyProductAttribute = Nothing
            Try
                ' Index 0 throws when the assembly has no product attribute. The Catch then leaves
                ' oAssemblyName as Nothing and the stored title is used.
                oAssemblyName = CType(GetType(modError).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)(0), System.Reflection.AssemblyProductAttribute)
            Catch ex As Exception
                'Error with determining the AssemblyProductAttribute
            End Try
            If Not (oAssemblyName Is Nothing) Then
                vsTitle = oAssemblyName.Product
            End If
        End If
        ' Only the exception's Message is shown, so vex must not be Nothing.
        MessageBox.Show(vex.Message, vsTitle, Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
    End Sub

    Public Sub LogAndThrow(ByVal vex As Exception)
        LogError(vex)
        ' This always throws, so no code after a call to it runs.
        Throw vex
    End Sub

    Public Sub LogError(ByVal vex As Exception)
    End Sub

#End Region 'Public Methods

End Module
