Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Drop-down of the data types (parsers) registered with a document, sorted by display name.
''' SelectedType is the native type of the choice ("" for none). The ellipsis button, shown with
''' EllipsisVisible, opens the help of the chosen data type.
''' </summary>
Public Class ucParserSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Raised on every change of the selection, also when set from code.</summary>
    Public Event SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private WithEvents cmbTypes As System.Windows.Forms.ComboBox
    Private WithEvents cmdEllipsis As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        cmbTypes = New System.Windows.Forms.ComboBox
        cmbTypes.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTypes.Sorted = True
        cmbTypes.Dock = DockStyle.Fill
        cmdEllipsis = New System.Windows.Forms.Button
        cmdEllipsis.Text = "..."
        cmdEllipsis.Width = 24
        cmdEllipsis.Dock = DockStyle.Right
        cmdEllipsis.Visible = False
        Me.Controls.AddRange(New Control() {cmbTypes, cmdEllipsis})
        Me.Size = New Size(232, 24)
    End Sub

    Public Property EllipsisVisible() As Boolean
        Get
            Return cmdEllipsis.Visible
        End Get
        Set(ByVal Value As Boolean)
            cmdEllipsis.Visible = Value
        End Set
    End Property

    ''' <summary>Fills the list from the document's Finder, keeping the current choice.</summary>
    Public Sub Init(ByVal voDoc As Document)
        Dim sType As String = SelectedType
        Dim n As Integer
        Dim oParser As ParserBaseClass
        cmbTypes.Items.Clear()
        For n = 1 To voDoc.Finder.Item(FindObjectType.fotParser)
            oParser = voDoc.Finder.Item(FindObjectType.fotParser, n)
            cmbTypes.Items.Add(New GenericListItem(oParser.DisplayName, oParser))
        Next
        SelectedType = sType
    End Sub

    Public Property SelectedType() As String
        Get
            If cmbTypes.SelectedItem Is Nothing Then Return ""
            Return CType(CType(cmbTypes.SelectedItem, GenericListItem).Value, ParserBaseClass).NativeType
        End Get
        Set(ByVal Value As String)
            Dim oItem As GenericListItem
            For Each oItem In cmbTypes.Items
                If CType(oItem.Value, ParserBaseClass).NativeType = Value Then
                    cmbTypes.SelectedItem = oItem
                    Exit Property
                End If
            Next
            cmbTypes.SelectedIndex = -1
        End Set
    End Property

    Private Sub cmbTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTypes.SelectedIndexChanged
        RaiseEvent SelectedValueChanged(Me, e)
    End Sub

    Private Sub cmdEllipsis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEllipsis.Click
        If cmbTypes.SelectedItem Is Nothing Then Exit Sub
        Dim oParser As ParserBaseClass = CType(CType(cmbTypes.SelectedItem, GenericListItem).Value, ParserBaseClass)
        If System.IO.File.Exists(oParser.HelpFile) Then
            Help.ShowHelp(Me, oParser.HelpFile, HelpNavigator.Topic, oParser.HelpOverviewContext)
        Else
            MsgBox("No help is available for the data type '" & oParser.DisplayName & "'.")
        End If
    End Sub
End Class
