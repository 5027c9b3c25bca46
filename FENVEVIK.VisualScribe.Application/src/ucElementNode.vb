' Draws a small input or output connection node for a diagram element and lets the user link nodes
' by drag and drop. Init sets the element key, node key, side, parent mode and hidden flag, and
' these drive both the painting and the dragging. A mouse press raises evSelect and arms a drag.
' The next mouse move starts the drag, whose text payload is a nine-character prefix, the element
' key, a semicolon and the node key. A node receiving a drop checks the prefix against its own
' mode and side, splits the payload and raises evLinkNode with both ends. The node is drawn as a
' half-rounded shape whose colours depend on selection and the screen's colour depth.
Imports FENVEVIK.VisualScribe.Utility
Friend Class ucElementNode
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Double buffering, painting only in WM_PAINT and UserPaint let the paint code draw the whole
    ''' node without flicker. The transparent-back-colour style must be enabled before BackColor can
    ''' be set to Transparent.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Use the SetStyle method to set the transparent style true. 
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.BackColor = Color.Transparent
    End Sub

#Region "Private Member Objects"
    ''' <summary>
    ''' True for an input node; it chooses which half is drawn square and which drag prefix is sent.
    ''' </summary>
    Private mbInput As Boolean
    Private msNodeKey As String
    ''' <summary>
    ''' Armed by a press and cleared by a release or by the first move, so one press starts at most
    ''' one drag.
    ''' </summary>
    Private mbMouseDown As Boolean
    Private msElemKey As String
    Private mbSelected As Boolean = False
    Private mbParentMode As Boolean
    Private mbHiddenNode As Boolean

    ''' <summary>
    ''' Each prefix is exactly nine characters including the colon, which the Strings.Left(lsKey, 9)
    ''' checks in the drag handlers depend on.
    ''' </summary>
    Private Const NODE_OUTPUT As String = "NODEOUTP:"
    Private Const NODE_INPUT As String = "NODEINPT:"
    Private Const NODE_PARENT_OUTPUT As String = "NPAROUTP:"
    Private Const NODE_PARENT_INPUT As String = "NPARINPT:"
#End Region

#Region "Public Events"
    Public Event evSelect(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Utility.ElementIOEventArgs)
    Public Event evLinkNode(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Utility.NodeLinkEventArgs)
#End Region

#Region "Public Subs/Functions"
    ''' <summary>
    ''' Must be called before use, because the stored keys go into every event and every drag
    ''' payload.
    ''' </summary>
    Public Sub Init(ByVal vsElemKey As String, ByVal vbInput As Boolean, ByVal vsNodeKey As String, ByVal vbParentNode As Boolean, ByVal vbHidden As Boolean)
        mbInput = vbInput
        msNodeKey = vsNodeKey
        msElemKey = vsElemKey
        mbParentMode = vbParentNode
        mbHiddenNode = vbHidden
    End Sub

    Public Property HiddenNode() As Boolean
        Get
            Return mbHiddenNode
        End Get
        Set(ByVal Value As Boolean)
            ' Repaints only when the flag actually changes.
            If Value <> mbHiddenNode Then
                mbHiddenNode = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Redraws at once through a temporary Graphics instead of waiting for a paint message.
            mbSelected = Value
            Dim g As Graphics = Me.CreateGraphics
            pSquareSemiCircle(g)
            g.Dispose()
        End Set
    End Property

    Public ReadOnly Property NodeKey() As String
        Get
            Return msNodeKey
        End Get
    End Property
#End Region

#Region "Protected Subs/Functions"
    ''' <summary>
    ''' Only output-node and parent-input payloads are accepted, and only by a parent output or a
    ''' child input. In every other case Effect keeps its default and the drop is refused. For
    ''' example, a child input receiving "NODEOUTP:E1;N2" gets Link, while a child output receiving
    ''' the same payload does not.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.Text) Then
            Dim lsKey As String = e.Data.GetData(DataFormats.Text).ToString
            Select Case Strings.Left(lsKey, 9)

                Case NODE_OUTPUT, NODE_PARENT_INPUT
                    'Only allow links between parent output -> input and children input  <- output

                    If (mbParentMode And Not mbInput) Or _
                        (Not mbParentMode And mbInput) Then
                        e.Effect = DragDropEffects.Link
                    End If
            End Select
        End If

        MyBase.OnDragEnter(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        mbMouseDown = True
        RaiseEvent evSelect(Me, New ElementIOEventArgs(msElemKey, mbInput, msNodeKey))
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Releasing the button without moving disarms the drag.
        mbMouseDown = False
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If mbMouseDown Then
            ' The flag is cleared before DoDragDrop, which blocks until the drag ends, so further
            ' moves during and after the drag start nothing new.
            mbMouseDown = False

            ' Parent inputs and child outputs offer Link, the only effect a receiving node grants.
            ' Parent outputs and child inputs offer Move.
            If mbParentMode Then
                If mbInput Then
                    Me.DoDragDrop(NODE_PARENT_INPUT & msElemKey & ";" & msNodeKey, DragDropEffects.Link)
                Else
                    Me.DoDragDrop(NODE_PARENT_OUTPUT & msElemKey & ";" & msNodeKey, DragDropEffects.Move)
                End If
            Else
                If mbInput Then
                    Me.DoDragDrop(NODE_INPUT & msElemKey & ";" & msNodeKey, DragDropEffects.Move)
                Else
                    Me.DoDragDrop(NODE_OUTPUT & msElemKey & ";" & msNodeKey, DragDropEffects.Link)
                End If
            End If
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim lsKey As String
        If e.Data.GetDataPresent(DataFormats.Text) Then
            lsKey = e.Data.GetData(DataFormats.Text).ToString()
            Select Case Strings.Left(lsKey, 9)

                Case NODE_OUTPUT, NODE_PARENT_INPUT
                    'Only allow links between parent output -> input and children input  <- output

                    If (mbParentMode And Not mbInput) Or _
                        (Not mbParentMode And mbInput) Then
                        ' For "NPARINPT:E1;N2", splitting on ':' gives "NPARINPT" and "E1;N2".
                        ' lbInput is True because the prefix with its colon restored equals
                        ' NODE_PARENT_INPUT, and the second split gives element "E1" and node
                        ' "N2". This parsing relies on the keys holding no ':' or ';'.
                        Dim lsKeyArr As String() = Split(lsKey, ":")
                        Dim lbInput As Boolean = ((lsKeyArr(0) & ":") = NODE_PARENT_INPUT)
                        lsKey = lsKeyArr(1)
                        lsKeyArr = Split(lsKey, ";")
                        ' The receiving node's element key, side and node key come first, then
                        ' those of the dragged node.
                        RaiseEvent evLinkNode(Me, New NodeLinkEventArgs(msElemKey, mbInput, msNodeKey, lsKeyArr(0), lbInput, lsKeyArr(1)))
                    End If
            End Select
        End If

        MyBase.OnDragDrop(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        pSquareSemiCircle(e.Graphics)
    End Sub

    ''' <summary>
    ''' Paints a flat bevelled square: a diagonal gradient fill, a dark line along the bottom and
    ''' right edges, and a light line along the top and left edges.
    ''' </summary>
    Private Sub pPaintSquare(ByVal g As Graphics)
        Dim brush As Brush
        Dim oColors As IElementColors
        If mbSelected Then
            oColors = IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColorsSelected256, New ElementColorsSelected)
        Else
            oColors = IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColors256, New ElementColors)
        End If

        ' Outer polygons
        Dim borderPoints() As Point = New Point() {New Point(0, Me.Height - 1), _
                                                   New Point(Me.Width - 1, Me.Height - 1), _
                                                   New Point(Me.Width - 1, 0)}
        Dim borderPoints2() As Point = New Point() {New Point(0, Me.Height - 1), _
                                                   New Point(0, 0), _
                                                   New Point(Me.Width - 1, 0)}

        ' From here, any drawing error skips to the next statement instead of propagating.
        On Error Resume Next
        With oColors
            brush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width, Me.Height), .ShadeDarkColor, .ShadeLightColor)
            g.FillRectangle(brush, New Rectangle(0, 0, Me.Width, Me.Height))
            g.DrawLines(New Pen(.ShadeDarkColor, 1), borderPoints)
            g.DrawLines(New Pen(.LightColor, 1), borderPoints2)
        End With
        oColors = Nothing
    End Sub
    ''' <summary>
    ''' Draws an ellipse with one half squared off: the lower half for an input, the upper half for
    ''' an output. Bevel lines are drawn only along the squared half.
    ''' </summary>
    Private Sub pSquareSemiCircle(ByVal g As Graphics)
        Dim notUsed As Brush
        Dim brush2 As Brush
        Dim lnHeight As Integer
        Dim lnWidth As Integer
        Dim er As Rectangle
        Dim oColors As IElementColors
        If mbSelected Then
            oColors = IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColorsSelected256, New ElementColorsSelected)
        Else
            oColors = IIf(Utility.Utility.ColorDepth() = SystemColorDepth.Color256, New ElementColors256, New ElementColors)
        End If

        lnHeight = Me.Height - 1
        lnWidth = Me.Width - 1
        er = New Rectangle(0, 0, lnWidth, lnHeight)
        Dim rect1 As Rectangle
        If mbInput Then
            ' "/" is floating-point division, and the result is rounded on conversion to Integer.
            ' With Height 20, an input's rectangle starts at y 11 and is 9 high. An output's
            ' rectangle starts at y 0 with the same height.
            rect1 = New Rectangle(0, Me.Height / 2 + 1, Me.Width, Me.Height / 2 - 1)
        Else
            rect1 = New Rectangle(0, 0, lnWidth, Me.Height / 2 - 1)
        End If

        On Error Resume Next
        With oColors
            ' A hidden node keeps the gradient rim but has a plain white interior.
            If mbHiddenNode Then
                notUsed = New SolidBrush(Color.White)
                brush2 = New Drawing2D.LinearGradientBrush(er, .ShadeLightColor, .ShadeDarkColor, Drawing2D.LinearGradientMode.ForwardDiagonal)
            Else
                notUsed = New Drawing2D.LinearGradientBrush(er, .ShadeDarkColor, .ShadeLightColor, Drawing2D.LinearGradientMode.ForwardDiagonal)
                brush2 = New Drawing2D.LinearGradientBrush(er, .ShadeLightColor, .ShadeDarkColor, Drawing2D.LinearGradientMode.ForwardDiagonal)
            End If

            ' Antialiasing is enabled only for the two ellipses. The square half and the edge
            ' lines are drawn with default smoothing.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.FillEllipse(brush2, er)
            ' The interior ellipse is inset by one pixel, leaving the reversed gradient beneath it
            ' visible as a thin rim.
            g.FillEllipse(notUsed, New Rectangle(1, 1, lnWidth - 2, lnHeight - 2))
            g.SmoothingMode = Drawing2D.SmoothingMode.Default
            ' Covers the curved part of one half with the interior brush, which squares that half
            ' off.
            g.FillRectangle(notUsed, rect1)


            Dim p1 As New Pen(.ShadeDarkColor, 1)
            Dim p2 As New Pen(.LightColor, 1)

            ' The dark pen draws the bottom and right edges and the light pen the left and top
            ' edges, but only along the squared half.
            If mbInput Then
                g.DrawLine(p1, 0, lnHeight, Me.Width, lnHeight)
                g.DrawLine(p1, lnWidth, (lnHeight \ 2) + 1, lnWidth, lnHeight)
                g.DrawLine(p2, 0, (lnHeight \ 2) + 1, 0, Me.Height)
            Else
                g.DrawLine(p1, lnWidth, lnHeight \ 2, lnWidth, 0)
                g.DrawLine(p2, 0, 0, 0, lnHeight \ 2)
                g.DrawLine(p2, 0, 0, lnWidth, 0)
            End If

            p1.Dispose()
            p2.Dispose()
            notUsed.Dispose()
            brush2.Dispose()
        End With
        oColors = Nothing
    End Sub

    ''' <summary>
    ''' Redraws straight away at the new size through a temporary Graphics.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Dim g As Graphics
        g = Me.CreateGraphics
        pSquareSemiCircle(g)
        g.Dispose()
    End Sub
#End Region

End Class
