' Provides a modal dialog for editing a named output's calculation as an ordered list of operator
' and variable pairs, held in a clsStdOutputCalc whose entries are numbered from 1. ShowForm fills
' the operator and variable combos first, because that pass sets the operator padding width and
' operator count that the list fill uses. Choosing a row in the owner-drawn list loads its pair
' into the combos. Changing a combo writes the value back into both the row and the calculation,
' then refreshes the formula display and the Add button.
Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Friend Class frmOutputCalc
    Inherits PositionSavableForm

    ''' <summary>
    ''' Display row for one calculation entry; its text pads the operator so that the list's draw
    ''' routine can split operator from variable at a fixed character count.
    ''' </summary>
    Private Class ListItem
        Public sOperator As String = ""
        Public sVar As String = ""

        Public nMaxOpWidth As Integer = 1

        Public Overrides Function ToString() As String
            ' With width 2, operator "+" and variable "Total", this gives " + Total"; a blank
            ' variable shows the placeholder prompt instead.
            Return CType(sOperator.PadLeft(Me.nMaxOpWidth) + " " + IIf(sVar = "", "<Select a valid item from the List below>", sVar), String)
        End Function
        Public Function sError() As String

        End Function
    End Class

    Private moCust As CustomProperty
    Private moTemplate As ScriptTemplate
    Private msName As String
    Private moDoc As Document
    ''' <summary>
    ''' Longest operator length in characters, found while filling the operator combo; it only
    ''' grows.
    ''' </summary>
    Private mnMaxOpWidth As Integer = 0
    ''' <summary>
    ''' Zero-based list index kept across list rebuilds, or -1 for none.
    ''' </summary>
    Private mnCurSelected As Integer = -1
    Private moItems As clsStdOutputCalc
    ''' <summary>
    ''' Set while the combos are loaded from a row, so their change handlers do not write the same
    ''' values back.
    ''' </summary>
    Private mbSelecting As Boolean = False
    Private mbAddAllowed As Boolean
    Public Overloads Sub ShowForm(ByVal voParent As System.Windows.Forms.Form, ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal vsName As String)
        moTemplate = voTemplate
        msName = vsName
        moCust = moTemplate.OutputConfiguration(msName)
        moItems = New clsStdOutputCalc(moCust, voTemplate, msName)

        moDoc = moTemplate.Templates.Library.Document

        ' Combos must be filled before the list, since pFillList reads mnMaxOpWidth and the
        ' operator count.
        pRefreshCombos()
        pFillList()

        txtCalc.SetDisplay(moItems)

        Me.ShowDialog(voParent)
    End Sub

    Private Sub pFillList()

        ' Rebuilds the calculation from the stored output configuration, then mirrors each entry
        ' (indexes 1 to nCount) as a row at index minus one.
        moItems = New clsStdOutputCalc(moCust, moTemplate, msName)
        Dim loItem As ListItem
        lstCombo.Items.Clear()
        For lnItem As Integer = 1 To moItems.nCount
            loItem = New ListItem
            loItem.sOperator = moItems(lnItem)
            loItem.sVar = moItems.sItem(lnItem)
            loItem.nMaxOpWidth = mnMaxOpWidth
            lstCombo.Items.Add(loItem)
        Next
        ' Adding is blocked when rows exist but no operators are available, because a second row
        ' would need a non-blank operator.
        mbAddAllowed = Not ((lstCombo.Items.Count > 0) And (cmbOperator.Items.Count = 0))
        cmdAdd.Enabled = mbAddAllowed AndAlso pbListIsOK()
        ' If the remembered index is past the end of the rebuilt list, for example after deleting
        ' the last row, the assignment throws and the list is left as it is.
        Try
            lstCombo.SelectedIndex = mnCurSelected
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' An empty list counts as valid; otherwise every row needs a variable, and every row after the
    ''' first needs an operator.
    ''' </summary>
    Private Function pbListIsOK() As Boolean
        Dim lbOK As Boolean = True
        Dim loItem As ListItem
        For lnIndex As Integer = 0 To lstCombo.Items.Count - 1
            loItem = CType(lstCombo.Items(lnIndex), ListItem)
            '1st operator may be blank
            If loItem.sOperator = "" AndAlso lnIndex > 0 Then
                lbOK = False
                Exit For
            ElseIf loItem.sVar = "" Then
                lbOK = False
                Exit For
            End If
        Next
        Return lbOK
    End Function

    Private Sub pRefreshCombos()
        Call pFillOperatorCombo()
        Call pFillItemsCombo()
    End Sub

    Private Sub pSelectListItem()
        If lstCombo.SelectedIndex() = -1 Then
            pnlCombos.Visible = False
        Else
            mbSelecting = True
            Dim loItem As ListItem
            loItem = CType(lstCombo.SelectedItem, ListItem)
            ' FindStringExact returns -1 when the stored text is not in the combo, which clears
            ' that combo's selection.
            cmbOperator.SelectedIndex = cmbOperator.FindStringExact(loItem.sOperator)
            cmbType.SelectedIndex = cmbType.FindStringExact(loItem.sVar)
            pnlCombos.Visible = True
            mbSelecting = False
        End If
    End Sub

    Private Sub pFillOperatorCombo()
        cmbOperator.Items.Clear()
        Dim loParser As ParserBaseClass
        ' Operators come from the parser for the output's own data type; with no parser or no
        ' operator collection the combo stays empty.
        loParser = Me.poParser(msName, enumVarDefType.vdtOutput)
        If loParser Is Nothing Then Exit Sub
        Dim loVarCollection As Microsoft.VisualBasic.Collection
        loVarCollection = loParser.CanCalculateFromOperator()
        If loVarCollection Is Nothing Then Exit Sub
        Dim lsOperator As String
        For lnIndex As Integer = 1 To loVarCollection.Count
            lsOperator = loVarCollection(lnIndex)
            cmbOperator.Items.Add(lsOperator)
            ' lblWidth serves as a measuring label: when the operator's text is wider than the
            ' combo, the combo grows and cmbType moves right and shrinks to keep filling the
            ' panel.
            lblWidth.Text = lsOperator
            mnMaxOpWidth = CType(IIf(mnMaxOpWidth > lsOperator.Length, mnMaxOpWidth, lsOperator.Length), Integer)
            If lblWidth.Width > cmbOperator.Width - 10 Then
                cmbOperator.Width = lblWidth.Width + 10
                cmbType.Left = cmbOperator.Left + cmbOperator.Width + 2
                cmbType.Width = Me.pnlCombos.Width - cmbType.Left
            End If
        Next
    End Sub

    Private Sub pFillItemsCombo()

        Dim loVarCollection As Collection
        Dim loType As VarDefinition
        Dim loUtil As New FENVEVIK.VisualScribe.Utility.Utility
        loType = moTemplate.Outputs.Item(msName)
        ' Lists the template variables that the output's data type can be calculated from,
        ' skipping the output's own definition by reference.
        loVarCollection = loUtil.MatchingTypesCollection(moTemplate, loType.DataType, MatchTypeMethod.AbleToCalculateFrom)

        cmbType.Items.Clear()

        Dim loVarDef As VarDefinition
        For Each loVarDef In loVarCollection
            If Not (loVarDef Is loType) Then
                cmbType.Items.Add(loVarDef.Name)
            End If
        Next

    End Sub

    Private Function poParser(ByVal vsName As String, ByVal vnType As enumVarDefType) As ParserBaseClass
        ' Finds the parser object registered in the document under the data type of the named
        ' variable.
        Return CType(moDoc.Finder.Item(FindObjectType.fotParser, moTemplate.DataType(vsName, vnType)), ParserBaseClass)
    End Function

    Private Sub pUpdateCalcDisplay()

        txtCalc.SetDisplay(moItems)

    End Sub

    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperator.SelectedIndexChanged
        Try
            Dim loItem As ListItem = CType(lstCombo.SelectedItem, ListItem)
            If Not (loItem Is Nothing) And Not mbSelecting Then
                loItem.sOperator = cmbOperator.Text
                ' List rows are zero-based and calculation entries one-based, hence the +1;
                ' reassigning the row makes the list redraw its text.
                moItems(lstCombo.SelectedIndex + 1) = cmbOperator.Text
                lstCombo.Items(lstCombo.SelectedIndex) = loItem
                pUpdateCalcDisplay()
                cmdAdd.Enabled = mbAddAllowed AndAlso pbListIsOK()
            End If
        Catch ex As System.Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        Try
            Dim loItem As ListItem = CType(lstCombo.SelectedItem, ListItem)
            If Not (loItem Is Nothing) And Not mbSelecting Then
                loItem.sVar = cmbType.Text
                ' Same +1 mapping as the operator handler, here for the variable name.
                moItems.sItem(lstCombo.SelectedIndex + 1) = cmbType.Text
                lstCombo.Items(lstCombo.SelectedIndex) = loItem
                pUpdateCalcDisplay()
                cmdAdd.Enabled = mbAddAllowed AndAlso pbListIsOK()
            End If
        Catch ex As System.Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub lstCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCombo.SelectedIndexChanged
        Try
            If lstCombo.SelectedIndex() = -1 Then
                pnlCombos.Visible = False
                cmdDel.Enabled = False
            Else
                mnCurSelected = lstCombo.SelectedIndex
                cmdDel.Enabled = True
                ' The first row's operator may be blank, so its operator combo is hidden.
                cmbOperator.Visible = (lstCombo.SelectedIndex > 0)
                pSelectListItem()
            End If
        Catch ex As System.Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Dim loItem As New ListItem

        Try
            ' Add returns the one-based index of the new entry; minus one is the list row to
            ' select once the list is rebuilt.
            mnCurSelected = moItems.Add() - 1
            pFillList()
            pUpdateCalcDisplay()
        Catch ex As System.Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click

        Try
            If lstCombo.SelectedIndex() > -1 Then
                ' mnCurSelected keeps its old value, so the rebuild reselects the same position
                ' when it still exists.
                moItems.Remove(lstCombo.SelectedIndex + 1)
                pnlCombos.Visible = False
                pFillList()
                pUpdateCalcDisplay()
            End If
        Catch ex As System.Exception
            Call ShowError(ex, "")
        End Try

    End Sub

    Private Sub frmOutputCalc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Points F1 help at the extension's help file.
        Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub

    Private Sub lstCombo_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstCombo.DrawItem

        If e.Index < 0 Then Exit Sub

        Dim loBrush As New System.Drawing.SolidBrush(e.ForeColor)

        ' Bit 1 of the draw state is DrawItemState.Selected.
        Dim lbSelected As Boolean = CType(((e.State And 1) > 0), Boolean)

        ' Operators draw in blue, or light blue on a selected row's highlight.
        Dim loOpBrush As Object = New System.Drawing.SolidBrush(CType(IIf(lbSelected, Drawing.Color.LightBlue, Drawing.Color.Blue), System.Drawing.Color))

        Using loBackBrush As New System.Drawing.SolidBrush(e.BackColor)
            e.Graphics.FillRectangle(loBackBrush, e.Bounds)
        End Using

        Dim lsItem As String = lstCombo.Items(e.Index).ToString()

        ' Splits the padded text at mnMaxOpWidth: with width 2, " + Total" gives lsOp " +" and
        ' lsVar " Total".
        Dim lsOp As String = Microsoft.VisualBasic.Left(lsItem, mnMaxOpWidth)
        Dim lsVar As String = Mid(lsItem, mnMaxOpWidth + 1)

        ' MeasureTrailingSpaces makes the padding count toward the operator's width, so variables
        ' start at the same offset on every row.
        Dim vFormat As New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.MeasureTrailingSpaces)

        Dim vSize As SizeF = e.Graphics.MeasureString(lsOp, e.Font, lstCombo.Width, vFormat)
        Dim vInsertPoint As Point = New Point(CType(vSize.Width, Integer), e.Bounds.Y)

        'Print the item on the ListBox
        e.Graphics.DrawString(lsOp, e.Font, CType(loOpBrush, System.Drawing.SolidBrush), 0, vInsertPoint.Y)
        e.Graphics.DrawString(lsVar, e.Font, loBrush, vInsertPoint.X, vInsertPoint.Y)

        loBrush.Dispose()
        CType(loOpBrush, System.Drawing.SolidBrush).Dispose()
        vFormat.Dispose()

    End Sub
End Class
