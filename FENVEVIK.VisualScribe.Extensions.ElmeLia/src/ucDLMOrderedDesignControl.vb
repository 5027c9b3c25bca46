' Edits the design-time settings of an ordered multi-select dynamic list variable through a
' list-source sub-control, a "select all by default" checkbox and a maximum-count box. Init must
' run first. It hands the variable definition to the list source and caches its settings object,
' which the change handlers then update and save. A handler saves and raises DataChanged only when
' the new value differs from the stored one. Changes made inside the list source are passed on
' through the same DataChanged event.
Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucDLMOrderedDesignControl : Implements IDesignProperty

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Private moDesign As DynamicListMultiOrderedDesignTimeSettings

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    <System.ComponentModel.Description("Initialises the User Control with appropriate data.")> _
    Public Sub Init( _
        <System.ComponentModel.Description("The Property Node that is to have its design time data edited.")> ByVal voVarDef As VarDefinition _
    ) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init
        Dim lngMaxAllowed As Integer

        '' Initialise the list source.
        Me.ucListSource.DataType = "List"
        ucListSource.Init(voVarDef)

        '' Intialise other design time information.
        moDesign = DirectCast(voVarDef.DesignTimeSettings, DynamicListMultiOrderedDesignTimeSettings)

        '' Default all selected.
        chkSelAll.Checked = Not moDesign.DefaultUnSelected

        '' Maximum allowed.
        lngMaxAllowed = moDesign.MaxAllowed
        ' A zero or negative maximum shows as an empty box, so 5 shows "5" and 0 shows "". Setting
        ' Text fires txtMax_TextChanged, which reads "" back as 0 and finds nothing to save.
        txtMax.Text = CStr(IIf(lngMaxAllowed > 0, lngMaxAllowed.ToString, ""))

    End Sub

    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        Try
            ' The stored flag is the inverse of the checkbox. This comparison stops the assignment
            ' made in Init from saving again or raising DataChanged.
            If moDesign.DefaultUnSelected <> (Not chkSelAll.Checked) Then
                moDesign.DefaultUnSelected = (Not chkSelAll.Checked)
                moDesign.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucListSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucListSource.DataChanged
        OnDataChanged()
    End Sub

    Private Sub ucDynamicListMultiDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        Try
            ' Val reads only the leading number, so "12abc" gives 12, while "" or "abc" gives 0,
            ' which Init displays as no maximum. CInt rounds, so "2.5" becomes 2, and a value too
            ' large for Integer throws and is reported below.
            Dim lngMaxAlow As Integer = CInt(Val(txtMax.Text))

            If moDesign.MaxAllowed <> lngMaxAlow Then
                moDesign.MaxAllowed = lngMaxAlow
                moDesign.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class
