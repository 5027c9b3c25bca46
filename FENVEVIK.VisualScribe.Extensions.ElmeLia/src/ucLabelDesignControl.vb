' Edits three design-time settings of a label variable: underline, alignment and font. Init loads
' the LabelDesignTimeSettings into the check box and the three-item alignment combo while
' mbInitialising holds the change handlers off. After that, each handler writes its value into
' that same settings object, calls Save and raises DataChanged through OnDataChanged. Every
' handler and cmdFont use moInfo, so Init must run before any of them.
Option Strict On
Option Explicit On 
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Public Class ucLabelDesignControl
    Inherits System.Windows.Forms.UserControl
    Implements IDesignProperty

    Private moInfo As LabelDesignTimeSettings
    ''' <summary>
    ''' The flag starts True so that change events fired before Init, while moInfo is still Nothing,
    ''' do nothing.
    ''' </summary>
    Private mbInitialising As Boolean = True
    Public Event DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged
    Public Sub Init(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init
        mbInitialising = True
        moInfo = CType(voVarDef.DesignTimeSettings(), LabelDesignTimeSettings)
        chkUnderline.Checked = moInfo.Underline

        cmbAlign.Items.Clear()
        cmbAlign.Items.Add(New AlignListItem("Left", System.Drawing.ContentAlignment.TopLeft))
        cmbAlign.Items.Add(New AlignListItem("Centre", System.Drawing.ContentAlignment.TopCenter))
        cmbAlign.Items.Add(New AlignListItem("Right", System.Drawing.ContentAlignment.TopRight))
        Dim oItem As AlignListItem
        ' A stored alignment matching none of the three items, for example MiddleLeft, leaves the
        ' combo with no selection.
        For Each oItem In cmbAlign.Items
            If oItem.Value = moInfo.Alignment Then
                cmbAlign.SelectedItem = oItem
            End If
        Next


        mbInitialising = False
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Sub

    Private Sub chkUnderline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnderline.CheckedChanged
        Try
            If mbInitialising = False Then
                ' Setting the check box back to the stored value saves nothing and raises no
                ' event.
                If moInfo.Underline <> chkUnderline.Checked Then
                    moInfo.Underline = chkUnderline.Checked
                    moInfo.Save()
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmbAlign_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAlign.SelectedValueChanged
        Try

            Dim oAlign As AlignListItem = CType(cmbAlign.SelectedItem, AlignListItem)
            ' SelectedItem can be Nothing, for example after Items.Clear, so the cast result is
            ' checked before use.
            If mbInitialising = False AndAlso oAlign IsNot Nothing Then
                If moInfo.Alignment <> oAlign.Value Then
                    moInfo.Alignment = oAlign.Value
                    moInfo.Save()
                    OnDataChanged()
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")

        End Try
    End Sub

    Private Class AlignListItem
        Public Display As String
        Public Value As Drawing.ContentAlignment

        Public Sub New(ByVal vsDisplay As String, ByVal voValue As Drawing.ContentAlignment)
            Display = vsDisplay
            Value = voValue
        End Sub

        ''' <summary>
        ''' The combo displays each item through ToString, so the list reads Left, Centre and Right
        ''' while Value holds the ContentAlignment.
        ''' </summary>
        Public Overrides Function tostring() As String
            Return Display
        End Function
    End Class

    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        Try
            dlgFont.Font = moInfo.Font
            ' Cancelling leaves the settings unchanged. On OK the chosen font is stored and
            ' DataChanged is raised without comparing it to the old font, so picking the same font
            ' still saves and raises the event.
            If dlgFont.ShowDialog(ParentForm()) = Windows.Forms.DialogResult.OK Then
                moInfo.Font = dlgFont.Font
                moInfo.Save()
                OnDataChanged()
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucLabelDesignControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub
End Class
