' Provides the design-time editor for one output of a script template, showing its calculation
' text, an optional link to a compatible input, and whether it is visible externally. Init must
' run first. It creates the child data-type editor once, then binds the template, output name and
' key, and fills the controls. Changes in the child editor make the control refresh its link list
' and calculation text and then raise its own DataChanged. Edits to the link and visibility
' controls are written straight into the output's configuration.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucStdTemplateOutputCalc
    Inherits System.Windows.Forms.UserControl
    Implements IDataTypeDesign

    Private Class ListItem
        Public sOperator As String = ""
        Public sVar As String = ""

        'This is a bit of a hack (can probably use reflection or something to 
        'be smarter), but we need to know max op width for each template so we 
        'can do the padding....
        Public nMaxOpWidth As Integer = 1

        ''' <summary>
        ''' Right-aligns the operator to the shared width so variables line up, e.g. "+" with width
        ''' 3 gives "  + x".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return sOperator.PadLeft(nMaxOpWidth) & " " & sVar
        End Function

        Public Function sError() As String
        End Function
    End Class

    ''' <summary>
    ''' Wraps an input definition so the combo can hold it; the combo shows the text from ToString,
    ''' which is the variable name.
    ''' </summary>
    Private Class InputVarItem
        Private moVarDef As VarDefinition

        Public Sub New(ByVal voVar As VarDefinition)
            moVarDef = voVar
        End Sub

        Public ReadOnly Property VarDef() As VarDefinition
            Get
                Return moVarDef
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return moVarDef.Name
        End Function
    End Class

    Private moCust As CustomProperty 'this is the regular property node attached to the xml objects
    Private moTemplate As ScriptTemplate
    Private msName As String
    Private moDoc As Document
    Private mnMaxOpWidth As Integer = 0
    ''' <summary>
    ''' Declared WithEvents so the child editor's DataChanged reaches moOutputType_DataChanged.
    ''' </summary>
    Private WithEvents moOutputType As IDataTypeDesign
    Private ucDataType As sStdTempInpEdit

    ''' <summary>
    ''' Key of the output, used for the visibility lookup, while msName selects the configuration
    ''' node.
    ''' </summary>
    Private msNodeKey As String
    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements FENVEVIK.VisualScribe.Utility.IDataTypeDesign.DataChanged

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub Init(ByVal voTemplate As ScriptTemplate, ByVal vsNodeName As String, ByVal vnDataType As FENVEVIK.VisualScribe.Engine.enumVarDefType) Implements FENVEVIK.VisualScribe.Utility.IDataTypeDesign.Init

        ' The child editor is created only on the first Init, so later Init calls reuse it and
        ' just re-initialise it.
        If ucDataType Is Nothing Then
            ucDataType = New sStdTempInpEdit
            Me.Controls.AddRange(New Control() {ucDataType})
            ucDataType.Location = New System.Drawing.Point(0, 0)
            ucDataType.Size = New System.Drawing.Size(MyClass.Width, 40)
            ucDataType.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            ucDataType.BringToFront()
            moOutputType = ucDataType
        End If
        moOutputType.Init(voTemplate, vsNodeName, vnDataType)
        moTemplate = voTemplate
        msName = vsNodeName
        If vnDataType <> enumVarDefType.vdtOutput Then Err.Raise(vbObjectError, , "This Output calculator cannot be used for Inputs or Properties")

        ' The key and configuration are read only after the type check, so an input or property
        ' name never gets this far.
        msNodeKey = voTemplate.Outputs.Item(msName).Key

        moCust = moTemplate.OutputConfiguration(msName)
        moDoc = moTemplate.Templates.Library.Document

        ' Order matters: the link combo needs moDoc, and the visibility checkbox needs msNodeKey.
        pRefreshConcatString()
        pRefreshCombos()
        pPopulateVisCheck()

    End Sub

    Private Sub pPopulateVisCheck()
        chkVisibleExt.Checked = moTemplate.OutputIsVisibleExternally(msNodeKey)
    End Sub

    Private Sub pRefreshConcatString()
        Dim oCalc As clsStdOutputCalc

        oCalc = New clsStdOutputCalc(moCust, moTemplate, msName)
        txtCalc.SetDisplay(oCalc)
    End Sub

    Private Sub pFillLinkCombo()
        Dim nCounter As Int32
        Dim nIndex As Int32
        Dim sLinkToKey As String
        Dim oParse As ParserBaseClass
        Dim oOutputParse As ParserBaseClass
        Dim oInput As VarDefinition
        Dim bLink As Boolean
        Dim sDataTypeName As String

        sLinkToKey = moTemplate.OutputConfiguration(msName).SubItem("IOLINK").Value("EqualsInput")

        ' Handlers are detached while the controls are set from the stored value, so refilling
        ' does not write back to the configuration or raise DataChanged.
        RemoveHandler cmbLinkInput.SelectedIndexChanged, AddressOf cmbLinkInput_SelectedIndexChanged
        RemoveHandler chkLinkOutput.CheckedChanged, AddressOf chkLinkOutput_CheckedChanged

        chkLinkOutput.Checked = (sLinkToKey <> "")

        pnlLink.Enabled = chkLinkOutput.Checked

        cmbLinkInput.Items.Clear()

        oOutputParse = poParser(msName, enumVarDefType.vdtOutput)

        ' With no parser for the output type, no input qualifies, and the empty-list branch below
        ' disables linking.
        If oOutputParse Is Nothing Then
        Else
            For nCounter = 1 To moTemplate.Inputs.Count
                oInput = moTemplate.Inputs.Item(nCounter)
                'get the datatype for this var

                bLink = False

                sDataTypeName = oInput.DataType

                ' An input qualifies if its type matches the output parser's native type, or if
                ' its own parser can cast data from the output's parser.
                If oOutputParse.NativeType = sDataTypeName Then
                    bLink = True
                Else
                    oParse = moTemplate.Templates.Library.Document.Finder.Item(FindObjectType.fotParser, sDataTypeName)
                    If oParse Is Nothing Then
                    ElseIf oParse.CanCastDataFrom(oOutputParse) Then
                        bLink = True
                    End If
                    'can oOutputParse be put into oParse
                End If

                If bLink Then
                    'If it can be linked -- put it in the combo
                    nIndex = cmbLinkInput.Items.Add(New InputVarItem(oInput))  'Note if there is an overridden tostring -- that shows up in the box
                    ' Reselects the stored link only if that input is still compatible.
                    If oInput.Key = sLinkToKey Then
                        cmbLinkInput.SelectedIndex = nIndex
                    End If
                End If
            Next
        End If

        AddHandler cmbLinkInput.SelectedIndexChanged, AddressOf cmbLinkInput_SelectedIndexChanged
        AddHandler chkLinkOutput.CheckedChanged, AddressOf chkLinkOutput_CheckedChanged

        ' These changes happen after the handlers are reattached, so they do reach the
        ' configuration. Unchecking an empty list stores an empty link. Choosing the first entry
        ' when the stored input is missing stores that input's key if linking is checked.
        If cmbLinkInput.Items.Count = 0 Then
            grpLinkMain.Enabled = False
            chkLinkOutput.Checked = False
        Else
            grpLinkMain.Enabled = True
            If cmbLinkInput.SelectedIndex = -1 Then
                cmbLinkInput.SelectedIndex = 0
            End If
        End If


    End Sub

    Private Sub pRefreshCombos()
        pFillLinkCombo()
    End Sub

    Private Function poParser(ByVal vsName As String, ByVal vnType As enumVarDefType) As ParserBaseClass

        poParser = moDoc.Finder.Item(FindObjectType.fotParser, moTemplate.DataType(vsName, vnType))
    End Function

    ''' <summary>
    ''' Compatible inputs depend on the output's data type, so a type change refills the combo
    ''' before the change is passed on.
    ''' </summary>
    Private Sub moOutputType_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moOutputType.DataChanged
        pRefreshCombos()
        pRefreshConcatString()
        Me.OnDataChanged()
    End Sub

    Private Sub cmdEditCalcText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCalcText.Click
        Dim oVal As FENVEVIK.VisualScribe.Extensions.ElmeLia.frmOutputCalc

        oVal = New FENVEVIK.VisualScribe.Extensions.ElmeLia.frmOutputCalc

        Try
            ' Without a data type the message is shown through the same ShowError path as other
            ' failures.
            If moTemplate.OutputDataType(msName) = "" Then
                Throw New System.ApplicationException("Please select a Data Type first")
            Else
                oVal.ShowForm(Me.ParentForm, moTemplate, msName)
                pRefreshConcatString()
                Me.OnDataChanged()
            End If
        Catch ex As System.Exception
            ShowError(ex, "")
        End Try

    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs)
    End Sub

    Private Sub chkLinkOutput_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        pnlLink.Enabled = chkLinkOutput.Checked

        Try
            ' Stores the selected key, or an empty string when unchecked, which removes the link.
            moTemplate.OutputConfiguration(msName).SubItem("IOLINK").Value("EqualsInput") = psCurInputLinkKey()
            Me.OnDataChanged()

            ' If nothing is selected yet, this picks the first entry, and the combo handler then
            ' stores that key in place of the empty one written just above.
            If chkLinkOutput.Checked AndAlso cmbLinkInput.SelectedIndex = -1 AndAlso cmbLinkInput.Items.Count > 0 Then
                cmbLinkInput.SelectedIndex = 0
            End If

        Catch ex As System.Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when linking is off or no item is selected.
    ''' </summary>
    Private Function psCurInputLinkKey() As String
        Dim oLink As InputVarItem
        Dim sKey As String

        sKey = ""

        If chkLinkOutput.Checked Then

            oLink = CType(cmbLinkInput.SelectedItem, InputVarItem)
            If oLink Is Nothing Then
            Else
                sKey = oLink.VarDef.Key
            End If
        End If

        psCurInputLinkKey = sKey

    End Function

    Private Sub cmbLinkInput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'set the equalsinput
        Dim sKey As String

        Try
            sKey = psCurInputLinkKey()
            With moTemplate.OutputConfiguration(msName).SubItem("IOLINK")

                ' Writes only on a real change while linking is on, so reselecting the same input
                ' raises no DataChanged.
                If .Value("EqualsInput") = sKey Or Not chkLinkOutput.Checked Then
                Else
                    .Value("EqualsInput") = sKey
                    Me.OnDataChanged()
                End If
            End With

        Catch ex As System.Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub chkVisibleExt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisibleExt.CheckedChanged
        Dim bVisExt As Boolean
        Try
            ' Comparing with the template's current value makes the programmatic set in
            ' pPopulateVisCheck a no-op. HiddenExt is stored inverted: "0" when visible and "1"
            ' when hidden.
            bVisExt = moTemplate.OutputIsVisibleExternally(msNodeKey)
            If chkVisibleExt.Checked <> bVisExt Then
                moTemplate.OutputConfiguration(msName).SubItem("VISIBILITY").Value("HiddenExt") = IIf(chkVisibleExt.Checked, "0", "1")
                Me.OnDataChanged()
            End If
        Catch ex As System.Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucStdTemplateOutputCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = ElmeLiaHelpFile()
    End Sub
End Class
