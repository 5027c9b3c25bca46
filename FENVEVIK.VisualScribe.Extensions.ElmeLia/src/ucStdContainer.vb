' Draws a script element as a box seen at an angle: a flat front workspace with a slanted top face
' and a right side face above and beside it. Painting comes in through the inherited OnPaint and
' Selection paths, which call the overridden pRepaint. pRepaint picks a colour set from the
' selection state and the display colour depth, and pPaintPanel draws the three faces and the
' label text. PreferHeight and PreferWidth add room for the top and side faces, so the front face
' keeps the base class's preferred label area.
Imports FENVEVIK.VisualScribe.Utility
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Image
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports FENVEVIK.VisualScribe.Engine

Public Class ucStdContainer
    Inherits ucStdTemplate
    '--*****************************************************************
    '-- Windows GDI calls to select and realize the palette into the DC.
    '--*****************************************************************
    Private Declare Function SelectPalette Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal htPalette As IntPtr, ByVal bForceBackground As Boolean) As IntPtr
    Private Declare Function RealizePalette Lib "gdi32.dll" (ByVal hdc As IntPtr) As Integer

#Region "Constructor"
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The transparent-background style has to be on before the next line, because WinForms
        ' refuses a transparent BackColor on a control without it.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub

#End Region

#Region "Draw Element"
    ''' <summary>
    ''' Both the base Selection setter and OnPaint call this override, so this drawing replaces the
    ''' base panel drawing.
    ''' </summary>
    Protected Overrides Sub pRepaint(ByVal g As Graphics, ByVal voRect As System.Drawing.Rectangle)
        Dim loCols As IElementColors

        Select Case mnSelectedMode
            Case enumElementSelection.esNotSelected
                loCols = CType(IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColors256, New ElementColors), IElementColors)
            Case enumElementSelection.esSelected
                loCols = CType(IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColorsSelected256, New ElementColorsSelected), IElementColors)
        End Select

        pPaintPanel(g, voRect, loCols)

    End Sub
    ''' <summary>
    ''' Only passes through to the base. Its setter stores the mode and calls pRepaint, which runs
    ''' this class's override.
    ''' </summary>
    Public Overrides Property Selection() As enumElementSelection
        Get
            Return MyBase.Selection
        End Get
        Set(ByVal Value As enumElementSelection)
            MyBase.Selection() = Value
        End Set
    End Property

    ''' <summary>
    ''' Worked example for a 120x80 control: tab size 20, so the workspace is 100x60 at (0,20) and
    ''' the tab rectangle is 100x60 at (20,0). The top face runs (20,0)-(0,20)-(100,20)-(120,0) and
    ''' the right face runs (120,0)-(100,20)-(100,80)-(120,60).
    ''' </summary>
    Private Sub pPaintPanel(ByVal g As Graphics, ByVal voArea As Rectangle, ByVal voColors As IElementColors)
        '--*****************************************************************
        '-- Paint the Container outline
        '--*****************************************************************
        Dim lnTabHeight As Integer = CInt(Me.Height * 0.25)
        Dim lnTabWidth As Integer = lnTabHeight
        Dim lnWorkspaceHeight As Integer = Me.Height - lnTabHeight
        Dim lnWorkspaceWidth As Integer = Me.Width - lnTabWidth
        Dim loTabRectangle As New Rectangle(New Point(lnTabWidth, 0), New Size(lnWorkspaceWidth, lnWorkspaceHeight))
        Dim loWorkspaceRectangle As New Rectangle(New Point(0, lnTabHeight), New Size(lnWorkspaceWidth, lnWorkspaceHeight))
        Dim loLineDark As Pen
        Dim loBrush As System.Drawing.Brush

        On Error Resume Next

        loLineDark = New Pen(voColors.ShadeDarkColor, 1.0F)
        loBrush = New LinearGradientBrush(New Point(0, 0), New Point(Me.Width, Me.Height), voColors.ShadeDarkColor, voColors.ShadeLightColor)

        ' Top face: a parallelogram from the tab rectangle's top edge down to the workspace's top
        ' edge, filled with the light colour.
        g.FillPolygon(New SolidBrush(voColors.LightColor), New PointF() {New PointF(loTabRectangle.Left, loTabRectangle.Top), _
                                                                    New PointF(loWorkspaceRectangle.Left, loWorkspaceRectangle.Top), _
                                                                    New PointF(loWorkspaceRectangle.Right, loWorkspaceRectangle.Top), _
                                                                    New PointF(loTabRectangle.Right, loTabRectangle.Top)})
        ' Right side face: joins the right edges of the two rectangles and is filled with the dark
        ' shade, so the box looks lit from above.
        g.FillPolygon(New SolidBrush(voColors.ShadeDarkColor), New PointF() {New PointF(loTabRectangle.Right, loTabRectangle.Top), _
                                                                     New PointF(loWorkspaceRectangle.Right, loWorkspaceRectangle.Top), _
                                                                     New PointF(loWorkspaceRectangle.Right, loWorkspaceRectangle.Bottom), _
                                                                     New PointF(loTabRectangle.Right, loTabRectangle.Bottom)})
        ' The front face is drawn last, so it covers the polygons' shared edge along the workspace
        ' top.
        g.FillRectangle(New SolidBrush(voColors.MedColor), loWorkspaceRectangle)
        g.DrawString(lblElement.Text, lblElement.Font, SystemBrushes.ControlText, 1, loWorkspaceRectangle.Top)
    End Sub

#End Region

#Region "Element Properties"
    ''' <summary>
    ''' Adds a third so the workspace, which is three quarters of the height, still matches the base
    ''' height. For example, a base of 18 gives 24, a tab of 6 and a workspace of 18.
    ''' </summary>
    Public Overrides ReadOnly Property PreferHeight() As Integer
        Get
            Return CInt(MyBase.PreferHeight * 4 / 3)
        End Get
    End Property
    ''' <summary>
    ''' The extra width equals the tab width from PreferHeight. For example, base width 60 and base
    ''' height 18 give 66, which leaves a workspace 60 wide.
    ''' </summary>
    Public Overrides ReadOnly Property PreferWidth() As Integer
        Get
            Return CInt(MyBase.PreferWidth + (MyBase.PreferHeight * 1 / 3))
        End Get
    End Property
    Public Overrides Property Zoom() As Short
        Get
            Return MyBase.Zoom
        End Get
        Set(ByVal Value As Short)
            Dim loZoom As New FENVEVIK.VisualScribe.Utility.clsZoom(CType(Value, Utility.enumElementZoom))
            MyBase.Zoom() = Value
        End Set
    End Property
#End Region

End Class
