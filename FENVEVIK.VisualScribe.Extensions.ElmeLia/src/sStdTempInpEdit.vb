' Editor control for choosing the parser type of a script template's input, output or property
' configuration entry. Init loads the entry, fills the combo box with every parser the document
' finder holds, and selects the one whose NativeType matches the stored TYPE value. While Init
' runs, mbInitialising keeps the selection handler from writing back. After that, each user
' selection writes the chosen key into the entry and raises DataChanged.
Imports FENVEVIK.VisualScribe.Engine
Imports Microsoft.VisualBasic


Friend Class sStdTempInpEdit
    Implements Utility.IDataTypeDesign

    Private moTemplate As ScriptTemplate
    Private msKey As String
    Private moData As CustomProperty

    Private mbInitialising As Boolean
    Private mnType As Engine.enumVarDefType
    Public Event DataChanged As Utility.IDataTypeDesign.DataChangedEventHandler Implements Utility.IDataTypeDesign.DataChanged


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " ListItem "

    ''' <summary>
    ''' The combo box shows each item through ToString, so it displays the parser's name while sKey
    ''' carries the NativeType stored in the configuration.
    ''' </summary>
    Private Class ListItem
        Public sDisplay As String
        Public sKey As String

        Public Overrides Function ToString() As String
            'Begin VS extensibility section
            Return sDisplay
            'End VS extensibility section
        End Function
    End Class

#End Region

    Public Sub Init(ByVal voTemplate As ScriptTemplate, ByVal vsKey As String, ByVal vnDataType As Engine.enumVarDefType) Implements Utility.IDataTypeDesign.Init
        Try
            Dim nLoop As Integer
            Dim nItem As Integer
            Dim oItem As sStdTempInpEdit.ListItem
            Dim oParser As ParserBaseClass

            Dim oCurSel As sStdTempInpEdit.ListItem
            Dim sCurType As String

            mbInitialising = True
            moTemplate = voTemplate
            msKey = vsKey
            mnType = vnDataType

            moData = moTemplate.Configuration(msKey, vnDataType)

            sCurType = moData.SubItem("TYPE").Value("Value")

            Select Case vnDataType
                Case Engine.enumVarDefType.vdtInput
                    Me.lblCaption.Text = "Input Data type:"
                Case Engine.enumVarDefType.vdtOutput
                    Me.lblCaption.Text = "Output Data type:"
                Case Engine.enumVarDefType.vdtProperty
                    Me.lblCaption.Text = "Property Data type:"
            End Select

            Me.cmbType.Items.Clear()

            With moTemplate.Templates.Library.Document.Finder
                ' Finder items are counted from 1 and fetched by key; if no parser matches the
                ' stored type, oCurSel stays Nothing and no item is selected.
                For nLoop = 1 To .Count(FindObjectType.fotParser)

                    oParser = .Item(FindObjectType.fotParser, .Key(FindObjectType.fotParser, nLoop))
                    oItem = New sStdTempInpEdit.ListItem
                    oItem.sDisplay = oParser.DisplayName
                    oItem.sKey = oParser.NativeType
                    nItem = Me.cmbType.Items.Add(oItem)
                    If (sCurType = oParser.NativeType) Then
                        oCurSel = oItem
                    End If
                Next
                Me.cmbType.SelectedItem = oCurSel
            End With

            ' Finally still runs after Exit Sub, so mbInitialising is cleared and the help file is
            ' set on both success and failure.
            Exit Sub

        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            mbInitialising = False
            Me.HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
        End Try
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        ' With On Error Resume Next, the handler continues past any statement that fails.
        On Error Resume Next

        If mbInitialising Then Exit Sub
        ' When nothing is selected, an empty type is stored.
        If Me.cmbType.SelectedIndex > -1 Then
            Me.moData.SubItem("TYPE").Value("Value") = DirectCast(Me.cmbType.SelectedItem, ListItem).sKey
        Else
            Me.moData.SubItem("TYPE").Value("Value") = ""
        End If
        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Sub
End Class
