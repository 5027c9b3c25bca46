Option Strict On
Option Explicit On 
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
''' <summary>
''' Caption built from the variable's description and its label settings, able to report a size that
''' fits its text.
''' </summary>
Public Class ucLabel
    Inherits System.Windows.Forms.UserControl
    Implements IUserProperty

    Private moVar As VarDefinition
    Private moInfo As LabelDesignTimeSettings
    Public Event DataChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IUserProperty.DataChanged

    Public Sub Init(ByVal voVar As VarDefinition) Implements IUserProperty.Init
        moInfo = CType(voVar.DesignTimeSettings(), LabelDesignTimeSettings)
        moVar = voVar
        pInit()
    End Sub

    Public Sub Init(ByVal voElement As Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
        moVar = voElement.Template.Properties.Item(vsPropertyKey)
        moInfo = CType(moVar.DesignTimeSettings(), LabelDesignTimeSettings)
        pInit()
    End Sub

    Private Sub pInit()
        lblCaption.Text = moVar.Description
        ' lblWidth is a hidden AutoSize copy whose Width gives the caption's unwrapped text width.
        lblWidth.Text = lblCaption.Text
        lblCaption.TextAlign = moInfo.Alignment
        Dim oFont As Font = moInfo.Font
        If oFont Is Nothing = False Then
            lblCaption.Font = oFont
        Else
            lblCaption.Font = Me.Font
        End If
        ' It must share the caption's font, or the measured width would not match what is drawn.
        lblWidth.Font = lblCaption.Font

        grpUnderline.Visible = moInfo.Underline
    End Sub

    Public Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
        ' Ceiling division gives the wrapped line count: width 500, control 200 gives
        ' (499\200+1)=3 lines, times Font.Height 13 plus 1, plus 4 = 46. Under Mono a line of
        ' text needs a pixel more than Font.Height, or the caption leaves out its last line (all
        ' of a one-line caption). A zero control width throws DivideByZeroException.
        Return ((lblWidth.Width - 1) \ Me.Width + 1) * (lblWidth.Font.Height + 1) + 4
    End Function

    Public Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
        Return lblWidth.Width + 5
    End Function


End Class
