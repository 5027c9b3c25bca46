' Hosts a disabled instance of a chosen control type inside a hatched border whose colour shows
' the selection state, for use as a design surface. Init must run before SetError or ClearError,
' because those dereference mucInside, which is Nothing until then. A mouse press raises
' SelectControl, and the first move while pressed starts a move drag carrying a clsDragProperty
' that wraps this control. lblError takes the hosted control's place when an error is set, and
' follows its location and size through the mucInside event handlers.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Friend Class ucDesignControl

    Public Delegate Sub SelectControlEventHandler(ByVal sender As Object)

    Public Event SelectControl As SelectControlEventHandler

    Private WithEvents mucInside As Control

    Public Function GetControl() As Control
        Return mucInside
    End Function

    Public Shared Function Margin() As Integer
        Return BORDER_MARGIN
    End Function

    Private Const BORDER_MARGIN As Integer = 5

    Private mbMouseDown As Boolean = False
    ''' <summary>
    ''' Drives the border colour in pRedraw, so a new control starts with a dark gray border.
    ''' </summary>
    Private mnSelected As SelectionType = SelectionType.NotSelected

    Public Enum SelectionType
        Selected
        NotSelected
        DragOver
    End Enum

    Public Property Selected() As SelectionType
        Get
            Return mnSelected
        End Get
        Set(ByVal Value As SelectionType)
            Dim graph As Graphics

            ' The setter repaints at once with its own Graphics instead of waiting for a Paint,
            ' then disposes it.
            graph = Me.CreateGraphics

            mnSelected = Value

            pRedraw(graph)

            graph.Dispose()
        End Set
    End Property

    Public Sub Init(ByVal voControlType As System.Type)

        ' Removes every child, lblError included; lblError is added back beside the new instance.
        Do Until (Me.Controls.Count <= 0)
            Me.Controls.RemoveAt(0)
        Loop
        ' The type needs a public parameterless constructor, and the instance must be a Control to
        ' fit mucInside.
        mucInside = Activator.CreateInstance(voControlType)
        ' lblError goes in first, so it is index 0 and the topmost control in z-order.
        Me.Controls.AddRange(New Control() {lblError, mucInside})

        ' Disabled, so the hosted instance takes no user input of its own.
        mucInside.Enabled = False
        pPositionControl()
    End Sub

    Public Sub SetError(ByVal vsErrorString As String)
        lblError.Text = vsErrorString
        mucInside.Visible = False
        lblError.Visible = True
    End Sub

    Public Sub ClearError()
        mucInside.Visible = True
        lblError.Visible = False
    End Sub

    Private Sub pPositionControl()

        If Not (mucInside Is Nothing) Then
            With mucInside
                .Location = New Point(BORDER_MARGIN, BORDER_MARGIN)
                ' Inset by the margin on every side: a 100x40 design control places the inner
                ' control at (5,5) with size 90x30.
                .Size = New Size(Me.Size.Width - (BORDER_MARGIN * 2), Me.Size.Height - (BORDER_MARGIN * 2))
            End With

        End If

    End Sub

    Private Sub ucDesignControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        pRedraw(e.Graphics)
    End Sub

    Private Sub pRedraw(ByVal graph As Graphics)
        Dim Brush As Brush
        Dim BrushColor As Color
        Dim pen As Pen

        ' A drawing error skips that statement, so a failed paint leaves the border partly drawn.
        On Error Resume Next

        Select Case mnSelected
            Case SelectionType.DragOver
                BrushColor = Color.Black
            Case SelectionType.NotSelected
                BrushColor = Color.DarkGray
            Case SelectionType.Selected
                BrushColor = Color.Blue
        End Select

        Brush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Percent25, BrushColor, Me.BackColor)
        pen = New Pen(Brush, 5)
        ' Top, left, bottom and right strips, each BORDER_MARGIN thick, together frame the hosted
        ' control.
        graph.DrawRectangle(pen, New Rectangle(0, 0, Me.Width, BORDER_MARGIN))
        graph.DrawRectangle(pen, New Rectangle(0, 0, BORDER_MARGIN, Me.Height))
        graph.DrawRectangle(pen, New Rectangle(0, Me.Height - BORDER_MARGIN, Me.Width, BORDER_MARGIN))
        graph.DrawRectangle(pen, New Rectangle(Me.Width - BORDER_MARGIN, 0, BORDER_MARGIN, Me.Height))
        pen.Dispose()
        Brush.Dispose()
    End Sub

    Private Sub ucDesignControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim Graph As Graphics
        On Error Resume Next
        ' Repositions first, so the border is redrawn around the new inner bounds.
        pPositionControl()
        Graph = Me.CreateGraphics
        pRedraw(Graph)
        Graph.Dispose()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Raised before the drag flag is set, so a handler can update Selected before any drag
        ' begins.
        RaiseEvent SelectControl(Me)
        mbMouseDown = True
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        mbMouseDown = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If mbMouseDown Then
            ' Cleared first, so each press starts only one drag; DoDragDrop does not return until
            ' the drop ends.
            mbMouseDown = False
            Me.DoDragDrop(New clsDragProperty(Me), DragDropEffects.Move)
        End If
    End Sub


    Private Sub mucInside_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mucInside.LocationChanged
        ' Keeps lblError on the hosted control's area, so the error text appears in its place.
        lblError.Location = mucInside.Location
    End Sub


    Private Sub mucInside_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mucInside.Resize
        lblError.Size = mucInside.Size
    End Sub

End Class


Friend Class clsDragProperty
    ''' <summary>
    ''' The design control being dragged, read back from the drag data by the drop target.
    ''' </summary>
    Public DesignControl As ucDesignControl

    Public Sub New(ByVal ucDesign As ucDesignControl)
        DesignControl = ucDesign
    End Sub
End Class
