' A container panel that paints a gradient background, an optional picture, a caption, caption-bar
' style close, maximise and minimise glyphs along its right edge, and an optional border. OnPaint
' rebuilds the glyph rectangles in mcolButtons on every paint. OnMouseMove hit-tests those
' rectangles to set mnOverButton. OnPaint uses that value to draw the hovered glyph fainter, and
' OnClick uses it to raise the matching button event instead of Click. When MoveFormOnDrag is on
' and mbMouseDown is set, mouse moves shift the containing form by the offset from moMouseDown.
' Property setters store the value and repaint.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design

<Designer(GetType(ParentControlDesigner))> Partial Public Class ShadePanel

    Private mbShowCloseButton As Boolean
    Private mbShowMinimiseButton As Boolean
    Private mbShowMaximiseButton As Boolean
    ''' <summary>
    ''' Glyph under the mouse as last found by OnMouseMove, or None when the pointer is off every
    ''' glyph; it drives both hover colouring and click routing.
    ''' </summary>
    Private mnOverButton As ButtonType
    ''' <summary>
    ''' Replaced on every paint, so hit-testing always uses the layout last drawn; before the first
    ''' paint it is empty and no glyph can be hovered or clicked.
    ''' </summary>
    Private mcolButtons As New Collection

    Private mbMoveFormOnDrag As Boolean = False
    Private mbMouseDown As Boolean = False

    ''' <summary>
    ''' Client position recorded for a drag; OnMouseMove subtracts it from the current position to
    ''' get how far to move the form.
    ''' </summary>
    Private moMouseDown As Point

    ''' <summary>
    ''' One painted glyph: its outline rectangle in client coordinates and which button it stands
    ''' for.
    ''' </summary>
    Private Class DrawnButton
        Public Shape As Rectangle
        Public nType As ButtonType
    End Class

    Private Enum ButtonType
        None = 0
        Close
        Minimise
        Maximise
    End Enum
    Public Enum enumPictureSize
        None = 0
        Size16x16
        Size32x32
        Size48x48
    End Enum

    ''' <summary>
    ''' None hides picImage and also stops OnPaint from adding the picture width to the caption
    ''' margin.
    ''' </summary>
    Private mnPictSize As enumPictureSize = enumPictureSize.None
    Private mnBorder As BorderStyle = BorderStyle.None
    Private moBorderColor As Color = Color.Black

    Private mbAllowResizeParent As Boolean = False


    'Constructor
    Sub New()

        MyBase.New()

        ' ResizeRedraw repaints the whole control on resize, needed because the gradient spans the
        ' full size and the glyphs are laid out from the right edge.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)

        'This is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' These are raised by OnClick only when the click lands while a glyph is hovered; such clicks
    ''' do not raise Click.
    ''' </summary>
    Public Event CloseClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MaximiseClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MinimiseClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    Protected Overridable Sub OnMaximiseClicked(ByVal e As EventArgs)
        RaiseEvent MaximiseClicked(Me, e)
    End Sub

    Protected Overridable Sub OnMinimiseClicked(ByVal e As EventArgs)
        RaiseEvent MinimiseClicked(Me, e)
    End Sub

    Protected Overridable Sub OnCloseClicked(ByVal e As EventArgs)
        RaiseEvent CloseClicked(Me, e)
    End Sub

    Private mbTextDirectionHorizontal As Boolean = True
    <DefaultValue(True)> _
    Public Property TextDirectionHorizontal() As Boolean
        Get
            TextDirectionHorizontal = mbTextDirectionHorizontal
        End Get
        Set(ByVal bn As Boolean)
            mbTextDirectionHorizontal = bn
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Color1 becomes a lighter and Color2 a darker shade of BackColor, so the gradient runs either
    ''' side of the background colour; CurveValue goes unchanged to ControlPaint.Light and Dark.
    ''' </summary>
    Public Sub ColorCurveToBackground(Optional ByVal CurveValue As Single = 0.01)
        Color2 = ControlPaint.Dark(MyBase.BackColor, CurveValue)
        Color1 = ControlPaint.Light(MyBase.BackColor, CurveValue)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Try
            Dim nLeftMargin As Integer
            Dim rngBorder As Rectangle

            'Set Gradient
            Dim bBack As Rectangle
            Dim bGrad As LinearGradientBrush
            ' The brush spans the whole control while only the clip area is filled, so partial
            ' repaints match the full gradient.
            bBack = New Rectangle(0, 0, Me.Width, Me.Height)
            bGrad = New LinearGradientBrush(bBack, Color1, Color2, GradientMode)
            e.Graphics.FillRectangle(bGrad, e.ClipRectangle)
            bGrad.Dispose()

            If Not (picImage Is Nothing) Then 'Check if the picture is there (may not be set to invisible?)
                ' The caption margin starts at the picture's left edge and adds its width only
                ' when a size is chosen; for example, Left 4 with 32x32 shifts the caption right
                ' by 36 pixels.
                nLeftMargin = picImage.Left
                If Me.PictureSize <> enumPictureSize.None Then
                    nLeftMargin = nLeftMargin + picImage.Width
                End If
            End If
            If msCaption <> "" Then 'Check if there is actually a caption to write
                If TextDirectionHorizontal Then
                    Dim oSize As SizeF

                    oSize = e.Graphics.MeasureString(msCaption, Me.Font)
                    Dim CaptionLocation As Point

                    ' Only MiddleCenter centres horizontally; every other alignment starts at x 0
                    ' before the margin, and text is always centred vertically. For example, width
                    ' 200 and text 80 wide gives x 60.
                    If mnCaptionAlign = ContentAlignment.MiddleCenter Then
                        CaptionLocation = New Point(CInt((Me.Width - oSize.Width) / 2), CInt((Me.Height - oSize.Height) / 2))
                    Else
                        CaptionLocation = New Point(0, CInt((Me.Height - oSize.Height) / 2))
                    End If

                    Using oBrush As New SolidBrush(Me.ForeColor)
                        e.Graphics.DrawString(msCaption, Me.Font, oBrush, CaptionLocation.X + nLeftMargin, CaptionLocation.Y) 'Added Left Margin because of Image Being Placed Here, otherwise the image overwrites the text
                    End Using
                Else
                    ' Vertical text is drawn at a fixed point (0, 5) and ignores CaptionAlign and
                    ' the picture margin.
                    Using oBrush As New SolidBrush(Me.ForeColor), oFormat As New StringFormat(StringFormatFlags.DirectionVertical)
                        e.Graphics.DrawString(msCaption, Me.Font, oBrush, New PointF(0, 5), oFormat)
                    End Using
                End If
            End If

            ' Passed ByRef to poAddButton, which moves it left past each glyph, so Close sits
            ' rightmost, then Maximise, then Minimise.
            Dim nButtonX As Integer = Me.Width

            mcolButtons = New Collection

            If ShowCloseButton Then
                mcolButtons.Add(poAddButton(ButtonType.Close, nButtonX))
            End If

            If ShowMaximiseButton Then
                mcolButtons.Add(poAddButton(ButtonType.Maximise, nButtonX))
            End If

            If ShowMinimiseButton Then
                mcolButtons.Add(poAddButton(ButtonType.Minimise, nButtonX))
            End If

            For Each oDrawnButton As DrawnButton In mcolButtons

                Dim oButtonColor As Color
                Dim oButtonColour As Color
                Dim oForeColor As Color
                Dim pPen As Pen
                Dim pDoublePen As Pen

                With Me.ForeColor
                    ' Both shades are ForeColor with alpha 200 and 100; the hovered glyph gets the
                    ' 100 one and so appears fainter.
                    oButtonColor = Color.FromArgb(200, .R, .G, .B)
                    oForeColor = Color.FromArgb(100, .R, .G, .B)
                End With

                ' IIf evaluates both branches and returns Object, hence the CType back to Color.
                oButtonColour = CType(IIf(mnOverButton = oDrawnButton.nType, oForeColor, oButtonColor), Color)
                pPen = New Pen(oButtonColour)
                pDoublePen = New Pen(oButtonColour, 2)

                e.Graphics.DrawRectangle(pPen, oDrawnButton.Shape)

                Select Case oDrawnButton.nType

                    Case ButtonType.Close
                        Dim pLeftTop As Point
                        Dim pRightBottom As Point
                        Dim pLeftBottom As Point
                        Dim pRightTop As Point

                        'Set points....

                        pLeftTop = New Point(oDrawnButton.Shape.X + 3, oDrawnButton.Shape.Y + 3)
                        pRightBottom = New Point(oDrawnButton.Shape.X + oDrawnButton.Shape.Width - 3, oDrawnButton.Shape.Y + oDrawnButton.Shape.Height - 3)
                        pRightTop = New Point(oDrawnButton.Shape.X + oDrawnButton.Shape.Width - 3, oDrawnButton.Shape.Y + 3)
                        pLeftBottom = New Point(oDrawnButton.Shape.X + 3, oDrawnButton.Shape.Y + oDrawnButton.Shape.Height - 3)

                        ' Two 2-pixel diagonals between the corners inset 3 pixels form the cross.
                        e.Graphics.DrawLines(pDoublePen, New Point() {pLeftTop, pRightBottom})
                        e.Graphics.DrawLines(pDoublePen, New Point() {pRightTop, pLeftBottom})


                    Case ButtonType.Minimise, ButtonType.Maximise
                        ' Inner box inset 3 pixels per side; for example, a 14x14 glyph gives an
                        ' 8x8 box starting 3 pixels in.
                        rngBorder = New Rectangle(oDrawnButton.Shape.X + 3, oDrawnButton.Shape.Y + 3, oDrawnButton.Shape.Width - 6, oDrawnButton.Shape.Height - 6)
                        e.Graphics.DrawRectangle(pPen, rngBorder)

                        Dim pTitleTop As Integer
                        ' A line along the bottom of the box marks minimise and one along the top
                        ' marks maximise.
                        If oDrawnButton.nType = ButtonType.Minimise Then
                            pTitleTop = rngBorder.Y + rngBorder.Height - 1
                        Else
                            pTitleTop = rngBorder.Y + 1
                        End If

                        e.Graphics.DrawLine(pPen, rngBorder.X + 1, pTitleTop, rngBorder.X + rngBorder.Width - 1, pTitleTop)

                End Select

                pPen.Dispose()
                pDoublePen.Dispose()

            Next oDrawnButton

            'Draw Border?
            rngBorder = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

            ' The border is drawn last so it lies over the gradient and glyphs; the rectangle is
            ' one pixel short on width and height so the right and bottom lines fall inside the
            ' client area.
            Select Case Me.BorderStyle
                Case BorderStyle.FixedSingle

                    Using oPen As New Pen(Me.BorderColor, 1)
                        e.Graphics.DrawRectangle(oPen, rngBorder)
                    End Using
                Case BorderStyle.Fixed3D

                    ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle, Me.Border3DStyle)
            End Select
        Catch ex As Exception
            ' Any failure while painting is handed to ShowError instead of propagating out of the
            ' paint handler.
            ShowError(ex, "")
        End Try
    End Sub

    Private msCaption As String = ""
    <Browsable(True)> _
    Public Property Caption() As String
        Get
            Caption = msCaption
        End Get
        Set(ByVal vs As String)
            msCaption = vs
            ' Refresh repaints immediately, while TextDirectionHorizontal only invalidates and
            ' waits for the next paint.
            Refresh()
        End Set
    End Property

    Private mnBorder3DStyle As Border3DStyle = Border3DStyle.Raised

    Public Property Border3DStyle() As Border3DStyle
        Get
            Border3DStyle = mnBorder3DStyle
        End Get
        Set(ByVal vn As Border3DStyle)
            mnBorder3DStyle = vn
            Refresh()
        End Set
    End Property

    <Browsable(True)> _
    Public Property BorderStyle() As BorderStyle
        Get
            BorderStyle = mnBorder
        End Get
        Set(ByVal vn As BorderStyle)
            mnBorder = vn
            ' Changing the border changes DisplayRectangle, so bounds are updated before the
            ' repaint to relayout docked children.
            UpdateBounds()
            Refresh()
        End Set
    End Property


    <Browsable(True), DefaultValue(False)> _
    Public Property ShowCloseButton() As Boolean
        Get
            ShowCloseButton = mbShowCloseButton
        End Get
        Set(ByVal vb As Boolean)
            mbShowCloseButton = vb
            Refresh()
        End Set
    End Property

    <Browsable(True), DefaultValue(False)> _
    Public Property ShowMaximiseButton() As Boolean
        Get
            ShowMaximiseButton = mbShowMaximiseButton
        End Get
        Set(ByVal vb As Boolean)
            mbShowMaximiseButton = vb
            Refresh()
        End Set
    End Property

    <Browsable(True), DefaultValue(False)> _
    Public Property ShowMinimiseButton() As Boolean
        Get
            ShowMinimiseButton = mbShowMinimiseButton
        End Get
        Set(ByVal vb As Boolean)
            mbShowMinimiseButton = vb
            Refresh()
        End Set
    End Property

    'Allow MoveFormOnDrag
    <Browsable(True), DefaultValue(False)> _
    Public Property MoveFormOnDrag() As Boolean
        Get
            MoveFormOnDrag = mbMoveFormOnDrag
        End Get
        Set(ByVal value As Boolean)
            ' Only read during mouse moves, so no repaint is needed.
            mbMoveFormOnDrag = value
        End Set
    End Property

    <Browsable(True), DefaultValue(enumPictureSize.None)> _
    Public Property PictureSize() As enumPictureSize
        Get
            PictureSize = mnPictSize
        End Get
        Set(ByVal vn As enumPictureSize)
            mnPictSize = vn
            ' Each size shows picImage at that size; None hides it.
            Select Case mnPictSize
                Case enumPictureSize.None
                    picImage.Visible = False
                Case enumPictureSize.Size16x16
                    picImage.Visible = True
                    picImage.Size = New Size(16, 16)
                Case enumPictureSize.Size32x32
                    picImage.Visible = True
                    picImage.Size = New Size(32, 32)
                Case enumPictureSize.Size48x48
                    picImage.Visible = True
                    picImage.Size = New Size(48, 48)
            End Select
            Refresh()
        End Set
    End Property

    <Browsable(True)> _
    Public Property Picture() As Image
        Get
            Picture = picImage.Image
        End Get
        Set(ByVal voImage As Image)
            picImage.Image = voImage
            Refresh()
        End Set
    End Property

    Private mnCaptionAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Public Property CaptionAlign() As ContentAlignment
        Get
            CaptionAlign = mnCaptionAlign
        End Get
        Set(ByVal value As ContentAlignment)
            mnCaptionAlign = value
            Me.Refresh()
        End Set
    End Property

    Private moColor1 As Color = Color.White
    ''' <summary>
    ''' The designer uses DefaultValue to decide whether the colour is serialised and shown in bold.
    ''' </summary>
    <DefaultValue(GetType(Color), "Color.White")> _
    Public Property Color1() As Color
        Get
            Color1 = moColor1
        End Get
        Set(ByVal vo As Color)
            moColor1 = vo
            Refresh()
        End Set
    End Property

    <DefaultValue(GetType(Color), "Color.Black")> _
    Public Property BorderColor() As Color
        Get
            BorderColor = moBorderColor
        End Get
        Set(ByVal vo As Color)
            moBorderColor = vo
            Refresh()
        End Set
    End Property

    Private mocolor2 As Color = Color.White
    <DefaultValue(GetType(Color), "Color.White")> _
    Public Property Color2() As Color
        Get
            Color2 = mocolor2
        End Get
        Set(ByVal vo As Color)
            mocolor2 = vo
            Refresh()
        End Set
    End Property

    Private mnGradient As LinearGradientMode = LinearGradientMode.Horizontal
    <DefaultValue(GetType(Drawing2D.LinearGradientMode), "Drawing.Drawing2D.LinearGradientMode.Horizontal")> _
    Public Property GradientMode() As LinearGradientMode
        Get
            GradientMode = mnGradient
        End Get
        Set(ByVal vn As LinearGradientMode)
            mnGradient = vn
            Refresh()
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)

        ' Routing depends on the hover state from the last mouse move, not on the click position
        ' itself.
        Select Case mnOverButton
            Case ButtonType.Close
                OnCloseClicked(e)
            Case ButtonType.Maximise
                OnMaximiseClicked(e)
            Case ButtonType.Minimise
                OnMinimiseClicked(e)
            Case Else
                MyBase.OnClick(e)
        End Select
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim nNewOver As ButtonType = ButtonType.None

        ' The first glyph whose rectangle contains the pointer wins; glyphs do not overlap, so
        ' order only matters for edges.
        For Each oDrawnButton As DrawnButton In mcolButtons

            Using gpButton As New GraphicsPath

                gpButton.AddRectangle(oDrawnButton.Shape)

                If gpButton.IsVisible(e.X, e.Y) Then
                    nNewOver = oDrawnButton.nType
                    Exit For
                End If
            End Using

        Next oDrawnButton

        ' Repainting only when the hovered glyph changes avoids a repaint on every mouse move.
        If mnOverButton <> nNewOver Then
            mnOverButton = nNewOver
            Refresh()
        End If

        'Allow the mouse to drag the parent form
        If mbMouseDown And mbMoveFormOnDrag Then 'Determine whether the mouse is over the control
            Dim frmParent As System.Windows.Forms.Form = Me.FindForm 'Get The Parent Form

            ' Mouse coordinates are client-relative and the panel moves with the form, so the
            ' offset from the press point is the distance still to travel. For example, pressed at
            ' (10,5) and now at (14,5) moves the form 4 pixels right.
            If Not frmParent Is Nothing Then frmParent.Location = New Point(frmParent.Location.X + e.X - moMouseDown.X, frmParent.Location.Y + e.Y - moMouseDown.Y)  'Try to move the form

        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Releasing the button ends any form drag.
        mbMouseDown = False
        MyBase.OnMouseUp(e)
    End Sub

    Public Overrides ReadOnly Property DisplayRectangle() As System.Drawing.Rectangle
        Get
            Dim vrngDis As Rectangle = MyBase.DisplayRectangle

            ' Any border shrinks the area given to children by one pixel on each side so docked
            ' controls leave the border line visible; for example, 100x50 becomes 98x48 at (1,1).
            If BorderStyle <> BorderStyle.None Then
                vrngDis.Inflate(-1, -1)
            End If

            DisplayRectangle = vrngDis

        End Get
    End Property

    Private Sub ShadePanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are ignored so each remaining cursor assignment still runs.
        On Error Resume Next
        Me.pnlBottomResize.Cursor = Cursors.SizeNS
        Me.pnlRightResize.Cursor = Cursors.SizeWE
        Me.pnlBR.Cursor = Cursors.SizeNWSE
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)
        ' Each time a child is added, the resize panels go back to the rear of the z-order so
        ' added children stay above them.
        Me.pnlBottomResize.SendToBack()
        Me.pnlRightResize.SendToBack()
    End Sub

    ''' <summary>
    ''' A square button 3 pixels in from the top and bottom edges, placed 3 pixels left of
    ''' rnButtonX; rnButtonX moves to its left edge for the next button.
    ''' </summary>
    Private Function poAddButton(ByVal vnType As ButtonType, ByRef rnButtonX As Integer) As DrawnButton
        Dim oButton As New DrawnButton
        ' Glyphs are square at Height minus 6, at least 4; for example, Height 20 and Width 200
        ' give a 14-pixel glyph at (183,3), and the next one is placed at x 166.
        Dim nSize As Integer = Math.Max(Me.Height - 6, 4)

        rnButtonX -= nSize + 3
        oButton.nType = vnType
        oButton.Shape = New Rectangle(rnButtonX, 3, nSize, nSize)
        Return oButton
    End Function

End Class
