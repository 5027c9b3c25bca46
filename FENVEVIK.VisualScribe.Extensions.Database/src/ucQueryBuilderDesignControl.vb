' Edits a query-builder variable's design-time settings. Init takes the settings from the variable
' definition, gives each of the four child editors a fixed data type and initialises it, then
' copies six stored flags into checkboxes. Each checkbox handler writes its value back to the
' shared settings object, saves it, and raises DataChanged only when the value differs from what
' is stored. The child editors' DataChanged events are passed on. Checking show or group-by hides
' and clears the auto-select-all option.
Option Strict Off

Imports FENVEVIK.VisualScribe.Utility

Imports FENVEVIK.VisualScribe.Engine

Public Class ucQueryBuilderDesignControl
    Implements IDesignProperty

    Public Event DataChanged(ByVal sender As Object, ByVal e As EventArgs) Implements IDesignProperty.DataChanged

    ''' <summary>
    ''' Stays Nothing until Init runs, so every checkbox handler tests it before writing.
    ''' </summary>
    Private moDesign As QueryBuilderDesignTimeSettings

    Public Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        moDesign = voVarDef.DesignTimeSettings

        ucTablesSource.DataType = "DBTables"
        ucGenFor.DataType = "DBSelection"
        ucDB.DataType = "OLEDBConnection"
        ucQuery.DataType = "SimpleText"

        ucTablesSource.Init(voVarDef)
        ucGenFor.Init(voVarDef)
        ucQuery.Init(voVarDef)
        ucDB.Init(voVarDef)

        ' Setting Checked fires the matching handler, but the value now equals the stored one, so
        ' nothing is saved. If AllowGroupBy or AllowShow is true, though, their handlers clear
        ' chkAssumeAllFields, which saves AutoSelectFields as False before the last assignment
        ' reads it.
        chkAllowAlias.Checked = moDesign.AllowFieldAlias
        chkAllowGroupBy.Checked = moDesign.AllowGroupBy
        chkAllowSort.Checked = moDesign.AllowSort
        chkAllowShow.Checked = moDesign.AllowShow
        chkShowDistinct.Checked = moDesign.AllowSelectDistinct
        chkAssumeAllFields.Checked = moDesign.AutoSelectFields

    End Sub

    ''' <summary>
    ''' Shared by all four child editors; their event args are forwarded with this control as
    ''' sender.
    ''' </summary>
    Private Sub ucTablesSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTablesSource.DataChanged, ucGenFor.DataChanged, ucQuery.DataChanged, ucDB.datachanged

        RaiseEvent DataChanged(Me, e)
    End Sub

    Private Sub ucQueryBuilderDesignControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Any error while resizing panels is ignored.
        On Error Resume Next
        ' With Option Strict Off the Double quotient is rounded to Integer, e.g. width 601 gives
        ' 300.5, which becomes 300.
        pnlLeft.Width = Me.Width / 2
        pnlBottomL.Width = Me.Width / 3
        pnlBottomM.Width = Me.Width / 3
    End Sub

    Private Sub chkAllowGroupBy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllowGroupBy.CheckedChanged
        Try
            ' Visibility is recalculated before the Nothing check, so the checkbox state updates
            ' even before Init.
            Call pSetEnableForAutoSelAll()
            ' The property is assigned before Save, so if Save throws, the in-memory setting
            ' already holds the new value.
            If Not moDesign Is Nothing AndAlso moDesign.AllowGroupBy <> chkAllowGroupBy.Checked Then
                moDesign.AllowGroupBy = chkAllowGroupBy.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            ' Errors are shown to the user rather than propagated out of the event.
            modError.ShowError(ex, "")
        End Try

    End Sub
    
    Private Sub chkAllowSort_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllowSort.CheckedChanged

        Try

            If Not moDesign Is Nothing AndAlso moDesign.AllowSort <> chkAllowSort.Checked Then
                moDesign.AllowSort = chkAllowSort.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub chkAllowAlias_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllowAlias.CheckedChanged

        Try

            If Not moDesign Is Nothing AndAlso moDesign.AllowFieldAlias <> chkAllowAlias.Checked Then
                moDesign.AllowFieldAlias = chkAllowAlias.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub chkAllowShow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllowShow.CheckedChanged
        Try
            Call pSetEnableForAutoSelAll()
            If Not moDesign Is Nothing AndAlso moDesign.AllowShow <> chkAllowShow.Checked Then
                moDesign.AllowShow = chkAllowShow.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub pSetEnableForAutoSelAll()
        ' Hidden when either flag is set, e.g. show on and group-by off still hides it.
        chkAssumeAllFields.Visible = Not (chkAllowShow.Checked OrElse chkAllowGroupBy.Checked)
        If Not chkAssumeAllFields.Visible Then
            ' Clearing fires chkAssumeAllFields_CheckedChanged, which saves AutoSelectFields as
            ' False.
            chkAssumeAllFields.Checked = False
        End If
    End Sub

    Private Sub chkShowDistinct_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowDistinct.CheckedChanged

        Try

            If Not moDesign Is Nothing AndAlso moDesign.AllowSelectDistinct <> chkShowDistinct.Checked Then
                moDesign.AllowSelectDistinct = chkShowDistinct.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub chkAssumeAllFields_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssumeAllFields.CheckedChanged

        Try

            If Not moDesign Is Nothing AndAlso moDesign.AutoSelectFields <> chkAssumeAllFields.Checked Then
                moDesign.AutoSelectFields = chkAssumeAllFields.Checked
                moDesign.Save()
                RaiseEvent DataChanged(Me, e)
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub ucQueryBuilderDesignControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The help file path comes from modDalnoRex.
        HelpProvider1.HelpNamespace = modDalnoRex.DalnoRexHelpFile
    End Sub
End Class
