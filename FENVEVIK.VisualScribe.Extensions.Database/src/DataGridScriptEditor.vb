' Hosts a script edit control as an editing column in a DataGrid. One hidden editor is added to
' the grid, moved over the cell being edited, shown there, and loaded with that cell's XmlNode
' value. Commit writes the editor's content back to the row, storing DBNull when the text is
' empty; Abort or a failed write restores the value saved at the start of the edit. Painting never
' uses the live editor: each cell value is turned into plain text through a temporary control and
' drawn directly. The InEdit flag links Edit to Commit, so a Commit with no edit in progress
' writes nothing.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class DataGridScriptEditor
    Inherits System.Windows.Forms.DataGridColumnStyle

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' pInit must run here, because SetDataGridInColumn adds scEdit to the grid and needs it to
        ' exist already.
        pInit()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' A single editor is shared by every row of the column and stays hidden outside an edit.
    ''' </summary>
    Protected WithEvents scEdit As IxreVio.ScriptEditor.ScriptEditControl
    ''' <summary>
    ''' Both margins are zero, so the offsets in Edit, GetPreferredSize and PaintText shift nothing.
    ''' For example, the preferred width only gains the grid line width.
    ''' </summary>
    Private xMargin As Integer = 0
    Private yMargin As Integer = 0
    Private _DisplayMember As String
    Private _ValueMember As String
    ''' <summary>
    ''' Holds the value loaded at the start of Edit, which RollBack puts back into the editor.
    ''' </summary>
    Private OldVal As Object = Nothing

    ''' <summary>
    ''' Set only at the end of Edit and cleared by EndEdit and ConcedeFocus; Commit writes only
    ''' while it is True.
    ''' </summary>
    Private InEdit As Boolean = False
    Private Sub pInit()
        ' Borderless and single-line without buttons so it fits inside a grid cell; it stays
        ' invisible until Edit shows it.
        scEdit = New IxreVio.ScriptEditor.ScriptEditControl
        With scEdit
            .Visible = False
            .BorderStyle = BorderStyle.None
            .SingleLine = True
            .ButtonsVisible = False
        End With
    End Sub
    ''' <summary>
    ''' The old editor value is restored before hiding, and EndEdit then clears InEdit and repaints.
    ''' </summary>
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        RollBack()
        HideComboBox()
        EndEdit()
    End Sub

    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, _
                                        ByVal RowNum As Integer) As Boolean
        ' The editor is hidden even when nothing is saved, so leaving the cell always removes it.
        HideComboBox()
        If Not InEdit Then
            Return True
        End If

        Try
            Dim CurrText As String = scEdit.sPlainText
            Dim CurrValue As Object
            ' An empty plain text stores a database null instead of an empty node, so clearing the
            ' cell clears the field.
            If CurrText = "" Then
                CurrValue = Convert.DBNull
            Else
                CurrValue = scEdit.oText
            End If
            ' Because NullText is always "", this matches only an empty string; a Nothing node
            ' also becomes DBNull.
            If NullText.Equals(CurrValue) Or CurrValue Is Nothing Then
                CurrValue = Convert.DBNull
            End If
            SetColumnValueAtRow(DataSource, RowNum, CurrValue)
        Catch ex As Exception
            'abort the update; problem getting the value from the editor or setting the property in the source
            RollBack()
            ' InEdit stays True here, so the grid's next Commit tries the write again.
            Return False
        End Try
        EndEdit()
        Return True
    End Function

    Protected Overrides Sub ConcedeFocus()
        ' Clearing InEdit without saving means a later Commit returns True and writes nothing.
        InEdit = False
        HideComboBox()
    End Sub

    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, _
                                 ByVal Rownum As Integer, _
                                 ByVal Bounds As Rectangle, _
                                 ByVal [ReadOnly] As Boolean, _
                                 ByVal InstantText As String, _
                                 ByVal CellIsVisible As Boolean)
        Dim NewBounds As Rectangle
        Dim CurrValue As Object
        ' Keeps the unadjusted cell rectangle for the hidden case and for the repaint below.
        NewBounds = Bounds
        'Save the old value for use with RollBack()
        OldVal = scEdit.oText

        If CellIsVisible Then
            Bounds.Offset(xMargin, yMargin)
            Bounds.Width -= xMargin * 2
            Bounds.Height -= yMargin - 1
            scEdit.Bounds = Bounds
            scEdit.Visible = True
        Else
            scEdit.Bounds = NewBounds
            HideComboBox()
        End If

        ' Prepare Value 1: CurrValue

        CurrValue = GetColumnValueAtRow(Source, Rownum)
        ' DBNull becomes Nothing before the cast, since DBNull cannot be converted to XmlNode.
        If TypeOf CurrValue Is DBNull Or IsDBNull(CurrValue) Then
            CurrValue = Nothing
        End If
        scEdit.oText = CType(CurrValue, System.Xml.XmlNode)
        ' Captured again after loading, so RollBack restores this cell's value and not the value
        ' from the earlier capture.
        OldVal = scEdit.oText

        If Not InstantText Is Nothing Then
        End If
        ' Follows the grid's right-to-left setting so text direction matches the painted cells.
        scEdit.RightToLeft = Me.DataGridTableStyle.DataGrid.RightToLeft

        If Not InstantText Is Nothing Then
        End If

        If scEdit.Visible Then
            ' Repaints the cell area that the editor now covers.
            DataGridTableStyle.DataGrid.Invalidate(NewBounds)
        End If

        ' Read-only cells still show the editor, but it is disabled.
        scEdit.Enabled = Not [ReadOnly]

        InEdit = True
    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Dim g As Graphics
        Dim size As Integer
        ' The height of "Xg" covers both ascender and descender, plus 4 pixels of padding. The
        ' Graphics comes from the editor and is disposed after measuring.
        g = scEdit.CreateGraphics
        size = CInt(g.MeasureString("Xg", _
           scEdit.Font).Height + 4)
        g.Dispose()
        Return size
    End Function
    Protected Overrides Function GetPreferredHeight( _
       ByVal g As Graphics, ByVal Value As Object) As Integer
        ' The height does not depend on the value, so every row asks for the same minimum.
        Return GetMinimumHeight()
    End Function
    Protected Overrides Function GetPreferredSize( _
       ByVal g As Graphics, ByVal Value As Object) As Size
        Dim size As SizeF
        ' The measured text size is rounded up, then margins and grid line are added. For example,
        ' a width of 37.2 with solid lines gives 38 + 0 + 1 = 39.
        size = g.MeasureString(GetText(Value), Me.DataGridTableStyle.DataGrid.Font)
        Dim sze As Size
        sze = System.Drawing.Size.Ceiling(size)
        sze.Width += xMargin * 2 + DataGridTableGridLineWidth

        sze.Height += yMargin
        Return sze
    End Function
    Protected Overrides Sub Paint( _
       ByVal g As Graphics, _
       ByVal Bounds As Rectangle, _
       ByVal Source As CurrencyManager, _
       ByVal RowNum As Integer)

        Dim sOut As String
        ' Each Paint overload draws the GetText result rather than the editor, so cells render the
        ' same whether or not an edit is open.
        sOut = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, sOut, False)
    End Sub
    Protected Overrides Sub Paint( _
       ByVal g As Graphics, _
       ByVal Bounds As Rectangle, _
       ByVal Source As CurrencyManager, _
       ByVal RowNum As Integer, _
       ByVal AlignToRight As Boolean)

        Dim sOut As String
        sOut = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, sOut, AlignToRight)
    End Sub
    Protected Overloads Sub Paint( _
       ByVal g As Graphics, _
       ByVal Bounds As Rectangle, _
       ByVal Source As CurrencyManager, _
       ByVal RowNum As Integer, _
       ByVal BackBrush As Brush, _
       ByVal ForeBrush As Brush, _
       ByVal AlignToRight As Boolean)

        Dim sOut As String
        sOut = GetText(GetColumnValueAtRow(Source, RowNum))
        ' The caller's brushes are used as given and are not disposed here.
        PaintText(g, Bounds, sOut, BackBrush, ForeBrush, AlignToRight)
    End Sub

    Protected Overrides Sub SetDataGridInColumn( _
       ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)
        ' When the column moves to another grid, the editor leaves its old parent first. A Nothing
        ' grid only removes it.
        If Not scEdit.Parent Is Value Then
            If Not scEdit.Parent Is Nothing Then _
               scEdit.Parent.Controls.Remove(scEdit)
        End If
        If Not Value Is Nothing Then Value.Controls.Add(scEdit)
    End Sub

    Protected Overrides Sub UpdateUI( _
          ByVal Source As CurrencyManager, _
          ByVal RowNum As Integer, _
          ByVal InstantText As String)

        ' Refreshes the editor from the row's stored value, turning DBNull into Nothing before the
        ' cast.
        Dim CurrValue As Object = GetColumnValueAtRow(Source, RowNum)
        If IsDBNull(CurrValue) Then CurrValue = Nothing
        scEdit.oText = DirectCast(CurrValue, System.Xml.XmlNode)
        If Not InstantText Is Nothing Then
        End If
    End Sub
    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            ' Adds one pixel for solid grid lines and none otherwise.
            If DataGridTableStyle.GridLineStyle = _
               DataGridLineStyle.Solid Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
    Private Sub EndEdit()
        InEdit = False
        ' Invalidate repaints the column so the cell shows the committed or restored value.
        Invalidate()
    End Sub
    ''' <summary>
    ''' DBNull gives NullText (""), and Nothing gives an empty string. Any other value must be an
    ''' XmlNode; a temporary control turns it into plain text and is then disposed.
    ''' </summary>
    Protected Overridable Function GetText(ByVal Value As Object) As String
        If Value Is DBNull.Value Then
            Return NullText
        Else
            If Not Value Is Nothing Then

                ' Prepare Value 2: sText
                Dim sText As String
                Dim tmpScEdit As New IxreVio.ScriptEditor.ScriptEditControl
                tmpScEdit.oText = DirectCast(Value, System.Xml.XmlNode)
                sText = tmpScEdit.sPlainText
                tmpScEdit.Dispose()
                Return sText
            Else
                Return String.Empty
            End If
        End If
    End Function
    Private Sub HideComboBox()
        ' Focus goes back to the grid before hiding, so it does not stay on an invisible control.
        If scEdit.Focused Then DataGridTableStyle.DataGrid.Focus()
        scEdit.Visible = False
    End Sub

    Private Sub RollBack()
        ' Only the editor is reset; the data source keeps whatever it already held.
        scEdit.oText = DirectCast(OldVal, System.Xml.XmlNode)
    End Sub

    Private Sub PaintText( _
       ByVal g As Graphics, _
       ByVal Bounds As Rectangle, _
       ByVal Text As String, _
       ByVal AlignToRight As Boolean)
        Dim BackBrush, ForeBrush As Brush
        ' Brushes come from the table style colours and are disposed once drawing finishes.
        BackBrush = New SolidBrush(Me.DataGridTableStyle.BackColor)
        ForeBrush = New SolidBrush(Me.DataGridTableStyle.ForeColor)
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)
        BackBrush.Dispose()
        ForeBrush.Dispose()
    End Sub

    Private Sub PaintText( _
       ByVal g As Graphics, _
       ByVal TextBounds As Rectangle, _
       ByVal sText As String, _
       ByVal BackBrush As Brush, _
       ByVal ForeBrush As Brush, _
       ByVal AlignToRight As Boolean)

        ' Prepare Value 4: TextBounds
        Dim rectF As RectangleF
        rectF = TextBounds

        Dim strformat As New StringFormat
        If AlignToRight Then
            strformat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If

        Select Case Alignment
            Case HorizontalAlignment.Left
                strformat.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Center
                strformat.Alignment = StringAlignment.Center
            Case HorizontalAlignment.Right
                strformat.Alignment = StringAlignment.Far
        End Select

        ' NoWrap is OR'd in so the right-to-left flag set above is kept.
        strformat.FormatFlags = strformat.FormatFlags Or StringFormatFlags.NoWrap

        ' The whole cell background is filled before drawing, so earlier text does not show
        ' through.
        g.FillRectangle(BackBrush, TextBounds)

        ' adjust the bounds
        TextBounds.Offset(0, yMargin)
        TextBounds.Height -= yMargin

        ' Draw text
        g.DrawString(sText, Me.DataGridTableStyle.DataGrid.Font, ForeBrush, rectF, strformat)
        strformat.Dispose()
    End Sub

    ''' <summary>
    ''' Fixed to "", and the setter ignores assignments, so null cells always paint blank.
    ''' </summary>
    Public Overrides Property NullText() As System.String
        Get
            Return ""
        End Get
        Set(ByVal Value As System.String)
            ' do nothing, return ""
        End Set
    End Property
End Class

''' <summary>
''' A ComboSelect whose OnGotFocus skips the base call, so the GotFocus event is not raised.
''' </summary>
Friend Class DataGridComboBox
    Inherits ComboSelect
    Public isInEditOrNavigateMode As Boolean = True

    Sub New()
        MyBase.New()
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        'Do Nothing
    End Sub

End Class
