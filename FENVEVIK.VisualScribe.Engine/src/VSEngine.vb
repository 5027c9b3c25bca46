Imports System.ComponentModel
Imports System.Xml

'--------------------------------------------------------------------------------
' GenerateResult object
'--------------------------------------------------------------------------------
<Description("Encapsulates a set of objects that describes the result of an Output Script generation.")> _
Public Class GenerateResult

    Private moError As ScriptError = Nothing                'The error that caused the failure of the generation (or nothing)
    Private mcolScriptOutput As New Collection              'A collection of Output Scripts (either direct from the Doc or from the Template)
    Private mcolScriptInput As New Collection               'A collection of Input Scripts (extracted from Output Scripts)
    Private moMap As OutputMap                              'The defined mapping for the Inputs to the Outputs
    Private moXML As XmlDocument                            'The XML structure used to represent the Output to Input mapping
    Private moRoot As XmlNode                               'The root node to that XML structure
    Private moDoc As Document
    Private mbWholeScript As Boolean
    Private mbUseDirect As Boolean

    Friend ReadOnly Property fOutputMap() As OutputMap
        Get
            Return moMap
        End Get
    End Property

    <Description("Returns true if the entire script was generated.")> _
    Public ReadOnly Property WholeScriptGenerated() As Boolean
        Get
            WholeScriptGenerated = mbWholeScript
        End Get
    End Property

    <Description("Returns the Input Script for an Output Script.")> _
    Public ReadOnly Property Script( _
     <Description("The index of the Output Script to be returned (1-based).")> ByVal vnOutputIndex As Short) _
     As ScriptResult
        Get
            Dim oScriptOutput As ScriptOutput
            Dim oResult As ScriptResult

            Try
                ' A missing key makes the Collection indexer throw, so the empty Catch only
                ' leaves oResult as Nothing and the script is built below. The key must be a
                ' string, because an integer would be read as a position rather than a key.
                oResult = mcolScriptOutput(CStr(vnOutputIndex))
            Catch
            End Try

            'If not found then retrieve and cache the contents of the Output Script
            If oResult Is Nothing Then
                Dim oXMLOutput As XmlNode

                ' Only outputs chosen by vnDoOutput in the constructor have a node, so asking
                ' for any other index raises "Output Script not found".
                oXMLOutput = moRoot.SelectSingleNode("SCRIPT[@Type='O' and @Index='" & vnOutputIndex & "']")

                'Check it was retrieved
                If oXMLOutput Is Nothing Then Err.Raise(vbObjectError, , "Output Script not found")

                ' The same flag decides the type of the input scripts built from this output,
                ' so both must come from one setting.
                If mbUseDirect Then
                    'Create from the template
                    oScriptOutput = New ScriptOutputDirect(moDoc, oXMLOutput, Nothing, Nothing)
                Else
                    'Create from the template
                    oScriptOutput = New ScriptOutput(moDoc, oXMLOutput, Nothing, Nothing)
                End If

                'Store in the collection for future use
                oResult = New ScriptResult(oScriptOutput)
                ' The Short key converts to the same text as CStr above (e.g. 3 -> "3"), so
                ' later lookups find this entry.
                mcolScriptOutput.Add(oResult, vnOutputIndex)
            End If

            'Return the result object
            Script = oResult
        End Get
    End Property

    ''' <summary>
    ''' As the Default property, a result can be indexed directly with (output, input).
    ''' </summary>
    Friend Default ReadOnly Property fGetInputScript( _
     ByVal vnOutputIndex As Short, _
     ByVal vnInputIndex As Integer) _
     As ScriptResult
        Get
            Dim oScriptOutput As ScriptOutput
            Dim oScriptInput As ScriptResult
            Dim oScriptExisting As ScriptResult

            Try
                'Locate the relevant ScriptInput object
                oScriptExisting = mcolScriptInput(vnOutputIndex & "\" & vnInputIndex)
            Catch
            End Try

            'If not found then retrieve the contents of the Output Script
            If oScriptExisting Is Nothing Then
                Dim oXMLInput As XmlNode
                Dim oXMLOutput As XmlNode
                Dim oOutputParent As ScriptResult

                'Get the output script
                oOutputParent = Me.Script(vnOutputIndex)

                'Get a link to the Script XML and the relevant Input Script node
                oXMLOutput = oOutputParent.ScriptXML
                ' Input nodes are children of their output node. If the mapping lists an index
                ' twice (e.g. "1+1"), this finds the first node and both share one cached
                ' result.
                oXMLInput = oXMLOutput.SelectSingleNode("SCRIPT[@Type='I' and @Index='" & vnInputIndex & "']")

                'Check it was retrieved
                If oXMLInput Is Nothing Then Err.Raise(vbObjectError, , "Input Script not found")

                If mbUseDirect Then
                    ' The cast holds because Script builds the parent with the same
                    ' mbUseDirect flag, so the parent is a ScriptOutputDirect whenever this
                    ' branch runs.
                    oScriptOutput = New ScriptOutputDirect(moDoc, oXMLOutput, CType(oOutputParent.foScriptOutput(), ScriptOutputDirect), oXMLInput)
                Else
                    'Create a ScriptOutput object from the Output Script XML
                    oScriptOutput = New ScriptOutput(moDoc, oXMLOutput, oOutputParent.foScriptOutput(), oXMLInput)
                End If

                'Then wrap it for return to the user
                oScriptInput = New ScriptResult(oScriptOutput)

                'Store in the collection for future use
                mcolScriptInput.Add(oScriptInput, vnOutputIndex & "\" & vnInputIndex)
            Else
                'Return the cached result
                oScriptInput = oScriptExisting
            End If

            'Return the result object
            fGetInputScript = oScriptInput

        End Get
    End Property

    Friend Sub New( _
     ByVal voMap As OutputMap, _
     ByVal voDoc As Document, _
     Optional ByVal vnDoOutput As Integer = -1, _
     Optional ByVal vbWholeScript As Boolean = False, _
     Optional ByVal vbUseDirect As Boolean = False)
        Dim oResult As ScriptResult
        Dim oXMLOutput As XmlNode
        Dim oXMLInput As XmlNode
        Dim nO As Short
        Dim nI As Short
        Dim vInputMapping() As String
        Dim nMap As Integer

        mbWholeScript = vbWholeScript
        mbUseDirect = vbUseDirect

        'Validate the state of the supplied Output definition
        If voMap Is Nothing Then
            Err.Raise(vbObjectError, , "No Output Map is defined")
        End If

        ' These checks raise before any XML exists, so a failed construction leaves no partial
        ' mapping.
        If voMap.Inputs = 0 Then
            Err.Raise(vbObjectError, , "No input scripts exist in this project")
        End If

        If voMap.Outputs = 0 Then
            Err.Raise(vbObjectError, , "No output scripts exist in this project")
        End If

        moDoc = voDoc

        'Create the XML structure for the Mapping
        moXML = New XmlDocument
        moXML.PreserveWhitespace = True

        moRoot = moXML.CreateElement("SCRIPTOUTPUT")
        moXML.AppendChild(moRoot)

        moMap = voMap

        ' vnDoOutput = -1 selects every output. Any other value builds only that one, and a
        ' value outside 1..Outputs builds none.
        For nO = 1 To voMap.Outputs
            'If no specific document is selected for output
            'OR if this is the one selected
            If vnDoOutput = -1 _
             Or vnDoOutput = nO Then
                'Create a node for this Output Script
                oXMLOutput = modXML.AddNode(moRoot, "SCRIPT")
                modXML.SetAttribute(oXMLOutput, "Type", "O")
                modXML.SetAttribute(oXMLOutput, "Index", nO)

                'Extract the mapping information for this Output Script
                vInputMapping = Split(moMap.OutputItems(nO), "+")

                'Check for errors in the mapping data
                If UBound(vInputMapping) < 0 Then
                    'Output Script '%1' has no input scripts assigned to it.
                    Err.Raise(vbObjectError, , "Output Script '" & moMap.OutputName(nO) & "' has no input scripts assigned to it")
                End If

                ' Input nodes are added in mapping order, e.g. "3+1" creates Index 3 and then
                ' Index 1.
                For nI = LBound(vInputMapping) To UBound(vInputMapping)
                    'The Mapping for Output Script '%1' is not correctly defined.
                    If vInputMapping(nI) = "" Then Err.Raise(vbObjectError, , "The Mapping for Output Script '" & moMap.OutputName(nO) & "' is not correctly defined")

                    ' Val reads only a leading number: "2x" gives 2, while "x" gives 0 and
                    ' raises below. A trailing or doubled "+" (e.g. "1+" or "1++2") leaves an
                    ' empty item, which the check above rejects.
                    nMap = CInt(Val(vInputMapping(nI)))
                    'Invalid Input Mapping for Output Script '%1'
                    If nMap = 0 Then Err.Raise(vbObjectError, , "Invalid Input Mapping for Output Script '" & moMap.OutputName(nO) & "'")

                    oXMLInput = modXML.AddNode(oXMLOutput, "SCRIPT")
                    modXML.SetAttribute(oXMLInput, "Type", "I")
                    modXML.SetAttribute(oXMLInput, "Index", nMap)
                Next

                ' This generates and caches each selected output now, in index order, so
                ' ScriptError can report failures found during construction. The returned
                ' value is not needed.
                oResult = [Script](nO)
            End If
        Next

    End Sub

    <Description("Gets the Error that caused the Generation to stop, or nothing if the generation was successful.")> _
    Public ReadOnly Property ScriptError() As ScriptError
        Get
            Dim oScript As ScriptResult

            ' Once moError is set, either here or by fSetScriptError, the outputs are not
            ' scanned again and that error keeps being returned. Only cached output scripts
            ' are scanned, not input script results.
            If moError Is Nothing Then
                'Check the Output Scripts...
                For Each oScript In mcolScriptOutput
                    'If an Error Object was attached to an Output Script then
                    If Not oScript.ScriptError() Is Nothing Then
                        ' A new ScriptError is stored with the same text and location, and the
                        ' scan stops at the first output in collection order that has one.
                        moError = New ScriptError(oScript.ScriptError.ErrorString, oScript.ScriptError.ScriptLocation)
                        Exit For
                    End If
                Next
            End If

            ScriptError = moError
        End Get
    End Property

    Friend Sub fSetScriptError(ByVal vsErrorMessage As Object)
        ' An error set this way carries no script location.
        moError = New ScriptError(CStr(vsErrorMessage), Nothing)
    End Sub

End Class    'GenerateResult

'--------------------------------------------------------------------------------
' Function library object
'--------------------------------------------------------------------------------
<Description("Represents information about a function available on a Parser.")> _
Public Class ParserFunction

    Private msName As String
    Private msPurpose As String

    <Description("Creates a new instance.")> _
    Public Sub New( _
     <Description("The name of the function.")> ByVal vsName As String, _
     <Description("A short description of the purpose of the function.")> Optional ByVal vsPurposeDescription As String = "")
        msName = vsName
        msPurpose = vsPurposeDescription
    End Sub

    <Description("The name of the function.")> _
    Public Property Name() As String
        Get
            Name = msName
        End Get
        Set(ByVal Value As String)
            msName = Value
        End Set
    End Property

    <Description("A description of the function.")> _
    Public Property Description() As String
        Get
            Description = msPurpose
        End Get
        Set(ByVal Value As String)
            msPurpose = Value
        End Set
    End Property

End Class    'ParserFunction

'--------------------------------------------------------------------------------
' Unique check object
'--------------------------------------------------------------------------------
''' <summary>
''' Passes key-change checks and re-keying on to the assigned template. Until a template is set,
''' both calls do nothing.
''' </summary>
Friend Class clsUniqueCheck

    Private moTemplate As ScriptTemplate

    Public Sub IsOKToChange(ByVal vsOldKey As String, ByVal vsNewKey As String)
        If Not moTemplate Is Nothing Then
            moTemplate.IsOKToChange(vsOldKey, vsNewKey)
        End If
    End Sub

    Friend WriteOnly Property foScriptTemplate() As ScriptTemplate
        Set(ByVal Value As ScriptTemplate)
            moTemplate = Value
        End Set
    End Property

    Public Sub ReKey(ByVal vsOldKey As String, ByVal vsNewKey As String, ByVal voWho As VarDefinitions)
        If Not moTemplate Is Nothing Then
            moTemplate.fRekey(vsOldKey, vsNewKey, voWho)
        End If
    End Sub

End Class
