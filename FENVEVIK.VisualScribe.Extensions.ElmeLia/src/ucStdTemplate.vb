' Provides the base display control for a script element, or for a toolbox template when no
' element exists. It draws a bevelled gradient panel with the element's name and reports user
' actions to the host through events. Init must run first, because Refresh, the events and the
' connection positions rely on the template, key and counts it stores. Drawing flows from OnPaint,
' the Selection setter and OnResize into the overridable pRepaint, which subclasses replace. Mouse
' handlers share moMouseDown and mbTestDrag to turn a left press and move into a single drag
' event. Every event carries msKey so the host can identify the element.
Imports FENVEVIK.VisualScribe.Utility
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports FENVEVIK.VisualScribe.Engine

Public Class ucStdTemplate
    Inherits UserControl
    Implements IElementDisplay

#Region "Events"
    Public Event evDrag As IElementDisplay.evDragEventHandler Implements IElementDisplay.evDrag
    Public Event evIOPositionChange As IElementDisplay.evIOPositionChangeEventHandler Implements IElementDisplay.evIOPositionChange
    Public Event evRequestSizeChange As IElementDisplay.evRequestSizeChangeEventHandler Implements IElementDisplay.evRequestSizeChange

    Public Event evRightClick As IElementDisplay.evRightClickEventHandler Implements IElementDisplay.evRightClick
    Public Event evSelectElement As IElementDisplay.evSelectElementEventHandler Implements IElementDisplay.evSelectElement
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Stays Nothing when the toolbox overload of Init is used. Refresh checks this to choose which
    ''' name to show.
    ''' </summary>
    Protected moElement As Engine.Element
    Private moMouseDown As System.Drawing.Point
    ''' <summary>
    ''' Set on a left press and cleared on release or by the first move that raises a drag.
    ''' </summary>
    Private mbTestDrag As Boolean

    'Input and Output details
    Private moTemplate As Engine.ScriptTemplate
    ''' <summary>
    ''' Identifies this display in every event it raises. It is taken from the element, or from the
    ''' template when no element is given.
    ''' </summary>
    Private msKey As String
    Private mnInputCount As Integer
    Private mnOutputCount As Integer

    Protected moZoom As New clsZoom(enumElementZoom.ezZoom100)
    Protected mnSelectedMode As enumElementSelection = enumElementSelection.esNotSelected

#End Region

#Region "Constructor"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These three styles together give double-buffered painting done entirely in OnPaint,
        ' which avoids flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)

        ' Lets the control receive focus.
        SetStyle(ControlStyles.Selectable, True)

    End Sub

#End Region

#Region "Element Initialisations"

    ''' <summary>
    ''' Used to bind the display to a script element.
    ''' </summary>
    ''' <param name="voElement"> The element associated with the template.</param>
    ''' <param name="vnInputs"> Number of input connections</param>
    ''' <param name="vnOutputs">Number of Output connections</param>
    Public Overloads Sub Init(ByRef voElement As Engine.Element, ByVal vnInputs As Integer, ByVal vnOutputs As Integer) Implements IElementDisplay.Init
        ' voElement must not be Nothing, because its Template and Key are read right away.
        moElement = voElement
        moTemplate = moElement.Template
        msKey = moElement.Key
        mnInputCount = vnInputs
        mnOutputCount = vnOutputs
    End Sub

    ''' <summary>
    ''' Used to create a mock element for a toolbox template.
    ''' </summary>
    Public Overloads Sub Init(ByRef voScriptTemplate As Engine.ScriptTemplate, ByVal vnInputs As Integer, ByVal vnOutputs As Integer) Implements IElementDisplay.Init
        moTemplate = voScriptTemplate
        msKey = moTemplate.Key
        mnInputCount = vnInputs
        mnOutputCount = vnOutputs
    End Sub
#End Region

#Region "Element Properties"
    Public ReadOnly Property InputPos(ByVal vnInputIndex As Short) As Point Implements IElementDisplay.InputPos
        Get
            ' Spaces the inputs evenly along the top edge, with index 1 as the first. For example,
            ' width 100 with 3 inputs gives 100/4 = 25 per step, so the inputs sit at x = 25, 50
            ' and 75.
            Return New Point(CInt(Me.Width / (mnInputCount + 1) * vnInputIndex), 0)
        End Get
    End Property
    Public ReadOnly Property OutputPos(ByVal vnOutputIndex As Short) As Point Implements IElementDisplay.OutputPos
        Get
            ' Uses the same spacing as InputPos, but along the bottom edge.
            Return New Point(CInt(Me.Width / (mnOutputCount + 1) * vnOutputIndex), Me.Height)
        End Get
    End Property
    Public Overridable ReadOnly Property PreferHeight() As Integer Implements IElementDisplay.PreferHeight
        Get
            ' Two pixels more than the label leaves room for the bevel lines.
            Return lblElement.Height + 2
        End Get
    End Property
    Public Overridable ReadOnly Property PreferWidth() As Integer Implements IElementDisplay.PreferWidth
        Get
            ' Sets the minimum width to 60 pixels scaled by zoom. For example, at scale 1.5 the
            ' minimum is 90, so a 70-pixel label still gives 90.
            Dim lnMinWith As Integer = CInt(moZoom.Scale * 60)
            Return CInt(IIf(lblElement.Width < lnMinWith, lnMinWith, lblElement.Width))
        End Get
    End Property
    Protected Sub OnRequestSizeChange()
        RaiseEvent evRequestSizeChange(Me, New Engine.ElementEventArgs(msKey))
    End Sub
#End Region

#Region "Element Refresh"
    Public Overrides Sub Refresh() Implements IElementDisplay.Refresh
        MyBase.Refresh()
        If moElement Is Nothing Then
            ' The toolbox overload of Init leaves moElement empty, so the template's name is shown
            ' instead.
            lblElement.Text = moTemplate.Name
        Else
            lblElement.Text = moElement.Name
        End If

        OnRequestSizeChange()
    End Sub
#End Region

#Region "Rename Element"
    Public Sub RenameElement() Implements IElementDisplay.RenameElement
        Err.Raise(-2147221504, , "Not yet implemented")
    End Sub
#End Region

#Region "Selection"
    Public Overridable Property Selection() As Utility.enumElementSelection Implements IElementDisplay.Selection
        Get
            Return mnSelectedMode
        End Get
        Set(ByVal Value As Utility.enumElementSelection)
            ' Repaints at once on a temporary Graphics over the whole control, rather than waiting
            ' for a paint message, so the new colours show immediately.
            Dim loGraphic As Graphics = CreateGraphics()
            mnSelectedMode = Value
            pRepaint(loGraphic, New Rectangle(0, 0, Width, Height))
            loGraphic.Dispose()
        End Set
    End Property
#End Region

#Region "Zoom"
    Public Overridable Property Zoom() As Short Implements IElementDisplay.Zoom
        Get
            Return 0       'Return 0 if not implemented.  This property is overridden by the plugin
        End Get
        Set(ByVal Value As Short)
            moZoom = New FENVEVIK.VisualScribe.Utility.clsZoom(CType(Value, Utility.enumElementZoom))
            ' Sets the font to 7 points times the zoom scale. For example, scale 2 gives 14
            ' points.
            Dim lnFontSize As Single = moZoom.Scale * 7.0!
            Font = New System.Drawing.Font(Font.FontFamily, lnFontSize)
            ' The label font is the one pPaintPanel draws with and the one the preferred sizes are
            ' measured against, so the size request below comes after this change.
            lblElement.Font = New System.Drawing.Font(Font.FontFamily, lnFontSize)
            OnRequestSizeChange()
        End Set
    End Property
#End Region

#Region "Draw Element"
    Protected Overloads Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Passes the clip rectangle, so only the invalidated area is filled with the gradient.
        pRepaint(e.Graphics, e.ClipRectangle)
    End Sub

    ''' <summary>
    ''' Chooses normal or selected colours, and the 256-colour variants when the display runs in
    ''' that mode.
    ''' </summary>
    Protected Overridable Sub pRepaint(ByVal g As Graphics, ByVal voRect As Rectangle)
        Dim loCols As IElementColors

        Select Case mnSelectedMode
            Case enumElementSelection.esNotSelected
                loCols = CType(IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColors256, New ElementColors), IElementColors)
            Case enumElementSelection.esSelected
                loCols = CType(IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColorsSelected256, New ElementColorsSelected), IElementColors)
        End Select

        pPaintPanel(g, voRect, loCols)
    End Sub

    Private Sub pPaintPanel(ByVal g As Graphics, ByVal voArea As Rectangle, ByVal voCols As IElementColors)

        ' Together these point lists form a raised bevel: dark bottom and right edges, and light
        ' left and top edges.
        Dim loGroundUp() As Point = {New Point(0, Height - 1), New Point(Width - 1, Height - 1), New Point(Width - 1, 0)}
        Dim loGroundDown() As Point = {New Point(0, Height - 1), New Point(0, 0), New Point(Width - 1, 0)}
        Dim loBrush As Brush

        On Error Resume Next

        ' Runs the gradient diagonally from the dark shade at the top-left to the light shade at
        ' the bottom-right.
        loBrush = New LinearGradientBrush(New Point(0, 0), New Point(Width, Height), voCols.ShadeDarkColor, voCols.ShadeLightColor)
        g.FillRectangle(loBrush, voArea)
        g.DrawLines(New Pen(voCols.ShadeDarkColor, 1.0F), loGroundUp)
        g.DrawLines(New Pen(voCols.LightColor, 1.0F), loGroundDown)

        'Draw the name of the element
        g.DrawString(lblElement.Text, lblElement.Font, SystemBrushes.ControlText, (Me.Width - g.MeasureString(lblElement.Text, lblElement.Font).Width) / 2, 1)
    End Sub

#End Region

#Region "Click Events"
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        RaiseEvent evSelectElement(Me, New Engine.ElementEventArgs(msKey))
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A press selects the step, so a drag or the menu acts on it. The left button arms the drag
        ' test at the press point; the right button asks for the menu there.
        RaiseEvent evSelectElement(Me, New Engine.ElementEventArgs(msKey))
        ' Stored so OnMouseMove can tell when the pointer has left the press point.
        moMouseDown = New Point(e.X, e.Y)
        mbTestDrag = (e.Button = MouseButtons.Left)
        If e.Button = MouseButtons.Right Then RaiseEvent evRightClick(Me, New Utility.ElementPositionEventArgs(msKey, moMouseDown))
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        mbTestDrag = False
    End Sub
#End Region

#Region "Resize"
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Dim loGraphic As Graphics = CreateGraphics()
        MyBase.OnResize(e)
        ' Draws right away with the new size on the Graphics made before the base resize handling.
        pRepaint(loGraphic, New Rectangle(0, 0, lblElement.Width, Height))
        loGraphic.Dispose()
    End Sub
#End Region

#Region "Element Drag"
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If mbTestDrag Then
            Dim moDragTo As New Point(e.X, e.Y)
            ' Any one-pixel move while armed starts a drag. Clearing the flag first means each
            ' press raises at most one evDrag, at the point in control coordinates.
            If Not moMouseDown.Equals(moDragTo) Then
                mbTestDrag = False
                RaiseEvent evDrag(Me, New Utility.ElementPositionEventArgs(msKey, moDragTo))
            End If
        End If
    End Sub
#End Region

End Class
