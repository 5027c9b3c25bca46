' Builds the output script as XML while a script generates. Written text becomes T nodes separated
' by CR nodes under the current insertion node, and indenting and unindenting open and close
' nested SCRIPT elements. An output can be nested under a parent; the child writes into a SCRIPT
' node added to the parent. Warnings and errors climb that chain, and each level adds a
' DualScriptPlaceHolder for its current input and output positions, linked to the child's.
' ScriptError records the error and then throws ScriptGenerationException. Results are read as
' XML, or as text through the embedded OutputToText.xslt. Reading XML first raises
' UpdateOutputXML, which each child relays when its parent raises it.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Xml.XPath
Imports System.Xml.Xsl

<Description("Allows the user to write to the Output Script at Script Generation Time.")> Public Class ScriptOutput

#Region "Class Variables and declarations"
    ''' <summary>
    ''' WithEvents, so this output refreshes whenever the parent raises UpdateOutputXML. Nothing for
    ''' a top-level output, and that is what stops warnings and errors from climbing further.
    ''' </summary>
    Private WithEvents moParentOutput As ScriptOutput
    ''' <summary>
    ''' Root of the whole displayed output. A nested output takes its parent's, so output
    ''' placeholders always refer to the top-level tree.
    ''' </summary>
    Private moOutputRootDisplayXML As XmlNode

    Protected moOutputXML As XmlNode
    'the position within the output script at which the next line is to be written

    Private moOutputLastAddedNode As XmlNode
    'the last content node added to the output script XML at the position to insert the next node

    Private moInputCurRootScript As XmlNode
    ''' <summary>
    ''' Input node being parsed, set through fCurrentParsing; read only when a placeholder is
    ''' created.
    ''' </summary>
    Private moInputCurParsedNode As XmlNode

    Private moCurElement As Element
    Private moDoc As Document
    Private moUtil As New Utility()

    Private mnCurScriptNum As Integer
    Private moSubOuput As ScriptOutput

    Friend Event UpdateOutputXML(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Column of the insertion point, meaning the characters written since the last CR.
    ''' </summary>
    Protected mlCurX As Long = 0
#End Region 'Class Variables and declarations

#Region "Public Methods"

    <Description("Writes directly to the Output Script.")> Public Overridable Sub ScriptWrite( _
                            <Description("The text to write to the Output Script.")> _
                            ByVal vsScript As String)
        pAddTextToNode(moOutputXML, vsScript)
    End Sub

    Protected Function fAddScriptNode() As XmlNode
        'Adds a SCRIPT element within the Output XML Script
        fAddScriptNode = AddNode(moOutputXML, "SCRIPT")
    End Function

#End Region 'Public Methods

    Friend Sub fIndentScript()
        pIndentScript()
    End Sub

    ''' <summary>
    ''' Opens a SCRIPT child at the insertion node and makes it both the insertion node and the last
    ''' added node, so later text goes inside it.
    ''' </summary>
    Protected Overridable Sub pIndentScript()
        moOutputLastAddedNode = fAddScriptNode()
        moOutputXML = moOutputLastAddedNode
    End Sub

    Friend Sub fUnIndentScript()
        pUnIndentScript()
    End Sub

    ''' <summary>
    ''' Climbs at least one level, then keeps climbing until it reaches a SCRIPT element or passes
    ''' the top of the tree, where the insertion node becomes Nothing. After indenting from SCRIPT A
    ''' into a new SCRIPT B, this returns to A.
    ''' </summary>
    Protected Overridable Sub pUnIndentScript()
        Do
            moOutputXML = moOutputXML.ParentNode()
        Loop Until moOutputXML Is Nothing OrElse moOutputXML.Name = "SCRIPT"
        moOutputLastAddedNode = moOutputXML
    End Sub

    <Description("Provides the distance from the left margin of the current Output Script insertion point.")> Public ReadOnly Property CurrentScriptX() As Long
        Get
            CurrentScriptX = mlCurX
        End Get
    End Property

    ''' <summary>
    ''' Splits the text with StringReader.ReadLine, which treats CR, LF and CRLF alike. Each line
    ''' becomes a T node with a CR node between lines, and one more CR is added when the text ends
    ''' in a line feed. For example, "ab" &amp; vbLf &amp; "cd" &amp; vbLf gives T(ab), CR, T(cd),
    ''' CR and leaves mlCurX at 0, while "ab" alone adds T(ab) and advances mlCurX by 2. An empty
    ''' string adds nothing.
    ''' </summary>
    Private Sub pAddTextToNode(ByVal voNode As XmlNode, ByVal vsText As String)
        Dim oReader As StringReader
        oReader = New StringReader(vsText)
        Dim bAddAtEnd As Boolean = vsText.EndsWith(Chr(10))
        Dim bFirst As Boolean = True
        Dim sLine As String
        Do
            sLine = oReader.ReadLine()
            If sLine Is Nothing Then Exit Do
            If bFirst Then
                bFirst = False
            Else
                moOutputLastAddedNode = AddNode(voNode, "CR")
                mlCurX = 0
            End If
            moOutputLastAddedNode = AddNode(voNode, "T")
            moOutputLastAddedNode.InnerText = sLine
            mlCurX += sLine.Length
        Loop
        If bAddAtEnd Then
            moOutputLastAddedNode = AddNode(voNode, "CR")
            mlCurX = 0
        End If
    End Sub

    Friend Sub fCurrentParsing(ByVal voNode As XmlNode)
        moInputCurParsedNode = voNode
    End Sub

    ''' <summary>
    ''' Records the element being processed. The input root is replaced only when forced, or when
    ''' IsParentOf reports that the current root is not a parent of the new script, so a script
    ''' nested inside the current root keeps the outer root.
    ''' </summary>
    Friend Sub fSetRootInpScript(ByVal voElement As Element, ByVal voRootScript As XmlNode, ByVal vbForceSetRootScript As Boolean)
        'then this is the first time it has been run.  Unless this is a nested script and This is for the script it is nested in.
        moCurElement = voElement
        If Not vbForceSetRootScript Then vbForceSetRootScript = Not IsParentOf(Me.moInputCurRootScript, voRootScript)
        If vbForceSetRootScript Then
            moInputCurRootScript = voRootScript
        End If
    End Sub

    Friend Function foRootScript() As XmlNode
        foRootScript = moInputCurRootScript
    End Function

    ''' <summary>
    ''' Wraps the warning in its own SCRIPT level so the last added node is a fresh SCRIPT element
    ''' for the output placeholder to mark. The level is closed again even if recording fails, and
    ''' the exception is then rethrown.
    ''' </summary>
    <Description("Adds a Warning at the current Output Script insertion point.")> Public Sub Warning( _
                            <Description("The Warning message to be added.")> _
                            ByVal vsMessage As String)
        fIndentScript()
        Try
            fWarningFromChild(vsMessage, Nothing)
        Catch oExcept As Exception
            fUnIndentScript()
            Throw oExcept
        End Try
        fUnIndentScript()
    End Sub

    ''' <summary>
    ''' At a nested level, a new placeholder for this level's positions is added to this level's
    ''' list, linked to the child's placeholder, and passed to the parent. The top level adds only
    ''' the placeholder it receives, which is Nothing when Warning is called on it directly.
    ''' </summary>
    Protected Sub fWarningFromChild(ByVal vsMessage As String, ByVal voPlace As DualScriptPlaceHolder)
        Dim oNewPlace As DualScriptPlaceHolder

        If moParentOutput Is Nothing Then
            'not a nested script. so don't look for a parent place and treat the place supplied by the child as the generated warning.
            mcolWarnings.Add(voPlace)
        Else
            'this is a nested script so look for parent place
            oNewPlace = poAddPlaceHolder(vsMessage, "Warning")
            mcolWarnings.Add(oNewPlace)
            If Not voPlace Is Nothing Then oNewPlace.fSubPlace(voPlace)

            If Not moParentOutput Is Nothing Then
                moParentOutput.fWarningFromChild(vsMessage, oNewPlace)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every level keeps its own list, so one warning raised deep down appears in each output along
    ''' the chain.
    ''' </summary>
    Private mcolWarnings As New Collection
    Friend Function fWarnings() As Collection
        fWarnings = mcolWarnings
    End Function

    ''' <summary>
    ''' Records the error in the same way as Warning, then always throws, so generation stops and
    ''' only the recorded place remains for fScriptError.
    ''' </summary>
    <Description("Notifies the Engine that an error has occurred.  An exception is thrown by this call.")> Public Sub ScriptError( _
                            <Description("The Error message.")> _
                            ByVal vsMessage As String)
        fIndentScript()
        Try
            fScriptErrorFromChild(vsMessage, Nothing)
        Catch oExcept As Exception
            fUnIndentScript()
            Throw oExcept
        End Try
        fUnIndentScript()
        Throw New ScriptGenerationException(vsMessage)
    End Sub

    Private moErrorPlace As DualScriptPlaceHolder = Nothing
    ''' <summary>
    ''' Chains like warnings but keeps a single slot, so a later error overwrites the earlier place.
    ''' </summary>
    Protected Sub fScriptErrorFromChild(ByVal vsMessage As String, ByVal voPlace As DualScriptPlaceHolder)

        If moParentOutput Is Nothing Then
            'not a nested script. so don't look for a parent place and treat the place supplied by the child as the generated warning.
            moErrorPlace = voPlace
        Else
            'this is a nested script so look for parent place
            moErrorPlace = poAddPlaceHolder(vsMessage, "Error")
            If Not voPlace Is Nothing Then moErrorPlace.fSubPlace(voPlace)

            If Not moParentOutput Is Nothing Then
                moParentOutput.fScriptErrorFromChild(vsMessage, moErrorPlace)
            End If
        End If
    End Sub

    Private moError As ScriptError = Nothing
    ''' <summary>
    ''' Built lazily from the recorded place using its output message, then cached, so later errors
    ''' do not change it. Returns Nothing when no place was recorded, for example when ScriptError
    ''' was called directly on a top-level output.
    ''' </summary>
    Friend ReadOnly Property fScriptError() As ScriptError
        Get
            If moError Is Nothing AndAlso Not moErrorPlace Is Nothing Then
                moError = New ScriptError(moErrorPlace.Output.Message, moErrorPlace)
            End If
            fScriptError = moError
        End Get
    End Property

    ''' <summary>
    ''' Line breaks are flattened first: CR is removed and LF becomes a space, so "a" &amp; vbCrLf
    ''' &amp; "b" becomes "a b". The input placeholder points at the node being parsed. The output
    ''' placeholder points at the last added node and is created with vbMarkNode True, which gives
    ''' that node a Tag attribute holding a new GUID.
    ''' </summary>
    Private Function poAddPlaceHolder(ByVal vsMessage As String, ByVal vsType As String) As DualScriptPlaceHolder
        Dim oPlaceHolder As ScriptPlaceHolder
        Dim oPlaceHolderOut As ScriptPlaceHolder

        vsMessage = vsMessage.Replace(Chr(13), "")
        vsMessage = vsMessage.Replace(Chr(10), " ")
        oPlaceHolder = New ScriptPlaceHolder(moInputCurParsedNode, moInputCurRootScript, vsMessage, False)
        oPlaceHolderOut = New ScriptPlaceHolder(moOutputLastAddedNode, moOutputRootDisplayXML, vsMessage, True)
        Return New DualScriptPlaceHolder(oPlaceHolder, oPlaceHolderOut, moCurElement)

    End Function

    Friend Function foOutputRootDisplayXML() As XmlNode
        foOutputRootDisplayXML = moOutputRootDisplayXML
    End Function

    <Description("Provides a status message to indicate the current operation in progress.")> Public Sub Notify(<Description("The status message to be passed back.")> ByVal vsMessage As String)
        moDoc.fMessage(vsMessage, Document.DocMessageType.dmtInfo)
    End Sub

    ''' <summary>
    ''' Needs either an output root or a parent. With only a parent, a new SCRIPT node in the parent
    ''' becomes this output's root and the display root is inherited. voOutputStartXML, when given,
    ''' sets where writing begins instead of the root.
    ''' </summary>
    Friend Sub New(ByVal voDoc As Document, Optional ByVal voOutputRootXML As XmlNode = Nothing, _
                                Optional ByVal voParentOutput As ScriptOutput = Nothing, Optional ByVal voOutputStartXML As XmlNode = Nothing)

        If voOutputRootXML Is Nothing And voParentOutput Is Nothing Then
            Err.Raise(vbObjectError, , "Unable to create Script Output - not enough Data")
            'not enough information has been supplied to create the script output
        End If

        If voOutputRootXML Is Nothing Then
            voOutputRootXML = voParentOutput.fAddScriptNode()
            moOutputRootDisplayXML = voParentOutput.foOutputRootDisplayXML()
        Else
            moOutputRootDisplayXML = voOutputRootXML
        End If
        If voOutputStartXML Is Nothing Then
            moOutputXML = voOutputRootXML
        Else
            moOutputXML = voOutputStartXML
        End If

        moDoc = voDoc
        moParentOutput = voParentOutput

        ' Starts the last added node at the insertion node, so a placeholder created before any
        ' write still has a node to point at.
        moOutputLastAddedNode = moOutputXML

    End Sub

    ''' <summary>
    ''' Assigning Nothing to the WithEvents field also unhooks the update handler, so warnings,
    ''' errors and refreshes stop climbing to or arriving from the parent.
    ''' </summary>
    Friend Sub fClearParent()
        moParentOutput = Nothing
    End Sub

    Private mcolScriptRoots As New Collection

    Friend Function fsResultText() As String
        fsResultText = sResultText()
    End Function

    ''' <summary>
    ''' The default text comes from applying the XSLT to the current insertion node and everything
    ''' beneath it.
    ''' </summary>
    Protected Overridable Function sResultText() As String
        Return psResultText(moOutputXML)
    End Function

    Protected Overridable Sub OnUpdateOutputXML()
        RaiseEvent UpdateOutputXML(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Raises the update first so this output, any subclass and any listening child bring their XML
    ''' up to date before it is returned.
    ''' </summary>
    Friend Function foResultXML() As XmlNode
        OnUpdateOutputXML()
        Return oResultXML()
    End Function

    Protected Overridable Function oResultXML() As XmlNode
        Return moOutputXML
    End Function

    ''' <summary>
    ''' Loads OutputToText.xslt from this assembly's resources under the runtime type's namespace,
    ''' reloading it on every call. The node is copied into a new XmlDocument so the transform runs
    ''' on a standalone tree, and the text the transform produces is returned.
    ''' </summary>
    Private Function psResultText(ByVal voNode As XmlNode) As String
        Dim oAss As Assembly = [GetType]().Assembly()
        Dim stm As Stream = oAss.GetManifestResourceStream([GetType]().Namespace & ".OutputToText.xslt")
        Dim xtr As XmlTextReader = New XmlTextReader(stm)
        Dim xsl As XslTransform = New XslTransform()

        Try
            xsl.Load(xtr, Nothing, Nothing)
        Finally
            xtr.Close()
            stm.Close()
        End Try

        Dim doc As XmlDocument = New XmlDocument()
        Dim output As XmlNode = doc.ImportNode(voNode, True)
        doc.AppendChild(output)
        Dim sw As StringWriter = New StringWriter()
        xsl.Transform(output, New XsltArgumentList(), sw, Nothing)
        Return sw.ToString()
    End Function

    Private Sub moParentOutput_UpdateOutputXML(ByVal sender As Object, ByVal e As System.EventArgs) Handles moParentOutput.UpdateOutputXML
        OnUpdateOutputXML()
    End Sub


End Class
