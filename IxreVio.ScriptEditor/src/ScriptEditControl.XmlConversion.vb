Option Compare Text
Partial Public Class ScriptEditControl
    Inherits System.Windows.Forms.UserControl

#Region " Declarations "

    'Current Form

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    Private Sub pSetXMLwithXSL(ByVal voRTF As RichTextBox, ByVal voXML As Xml.XmlNode)

        Dim oXMLt As Xml.XmlNode
        Dim oDEt As DictionaryEntry

        Dim oWriter As IO.StringWriter

        Dim oReader As Xml.XmlTextReader

        Dim oMyAssem As System.Reflection.Assembly = Me.GetType.Assembly
        ' The XSLT is read from an embedded resource named after this type's namespace.
        Dim oMyStream As IO.Stream = oMyAssem.GetManifestResourceStream(Me.GetType.Namespace & ".GenRTF.xslt")
        Dim sr As New IO.StreamReader(oMyStream)
        Dim sXSLT As String = sr.ReadToEnd
        'Find the builtin template section of the XSLT file
        'reconstruct with current built-ins
        Dim sBuiltInTemplates As String = ""
        ' Each built-in gets a "when" clause. For key SUM the test becomes starts-with(@Name,
        ' 'SUM.') or @Name='SUM', so instance names such as SUM.2 also match.
        Dim sBuiltInTemplate As String = "<when test=""starts-with(@Name, '!!.') or @Name='!!'""><text>3</text></when>"
        Dim sBuiltInTemplateConv As String
        For Each oDEt In Me.mcolBuiltInList
            sBuiltInTemplateConv = Microsoft.VisualBasic.Replace(sBuiltInTemplate, "!!", oDEt.Key)
            sBuiltInTemplates &= ControlChars.NewLine & sBuiltInTemplateConv
        Next
        'Replace the template text in the XSL to incorporate current tokens
        sXSLT = Microsoft.VisualBasic.Replace(sXSLT, "<!-- BUILT-INS -->", sBuiltInTemplates)
        'Do the transformation
        Dim oStringReader As New IO.StringReader(sXSLT)

        oReader = New Xml.XmlTextReader(oStringReader)
        Dim oXslCompiledTransform As New Xml.Xsl.XslCompiledTransform
        oXslCompiledTransform.Load(oReader, Nothing, Nothing)

        oWriter = New IO.StringWriter

        Dim oDoc As New Xml.XmlDocument
        'Load the XML segment into the document
        oXMLt = oDoc.ImportNode(voXML, True)
        oDoc.AppendChild(oXMLt)
        'NEEDED TO ADD TO A DOC TO determine Node values (eg InnerText)
        oXslCompiledTransform.Transform(oDoc, New Xml.Xsl.XsltArgumentList, oWriter)
        'Pass the resulting RTF to the control (RTF is read as ASCII, so other characters go as \uN?)
        voRTF.Rtf = Regex.Replace(oWriter.ToString, "[^\x00-\x7F]", Function(m) "\u" & AscW(m.Value) & "?")

        'Tag positions will have been embedded as ascii text between !@TAG ...... @!
        'Clear the previous set of markers 
        mcolMarkers = New Collection
        Dim blnWasRO As Boolean = voRTF.ReadOnly
        ' pGetTags edits the text through SelectedText, so ReadOnly is lifted here and restored in
        ' Finally even when it throws.
        voRTF.ReadOnly = False
        Try
            'extract tags into collection, removing tags in text
            pGetTags(1, voRTF)
        Catch ex As Exception
            Throw ex
        Finally
            voRTF.ReadOnly = blnWasRO
        End Try

        oMyAssem = Nothing

    End Sub

    Private Sub pGetTags(ByVal vnStart As Integer, ByVal voRTF As RichTextBox)
        'Routine finds tags (embedded as text) within a Rich Text box, saves them 
        'in VB Marker objects and removes them from the text
        Dim nStart As Integer
        Dim nEnd As Integer
        Dim nTagClose As Integer
        Dim nNextTagStart As Integer = vnStart
        Dim sTag As String

        Dim sText As String = voRTF.Text

        ' Each open tag is deleted before the search resumes, so searching again from the same
        ' position finds the next tag.
        Do '0

            'Find the next tag
            nNextTagStart = InStr(nNextTagStart, sText, "!@TAG", CompareMethod.Text)

            'If found...
            If nNextTagStart <> 0 Then

                'Find end of current tag
                nTagClose = InStr(nNextTagStart, sText, "@!", CompareMethod.Text)

                If nTagClose > nNextTagStart Then

                    'Extract the tag
                    sTag = Mid$(sText, nNextTagStart + 5, nTagClose - nNextTagStart - 5)

                    'Remove the marker from the text
                    voRTF.SelectionStart = nNextTagStart - 1
                    ' InStr positions are 1-based and SelectionStart is 0-based, hence the -1
                    ' above. The +2 takes in the two-character "@!", so the whole open tag goes:
                    ' 12 characters in that example.
                    voRTF.SelectionLength = nTagClose - nNextTagStart + 2
                    voRTF.SelectedText = ""
                    'Update the string
                    sText = voRTF.Text

                    ' A tag opening before this tag's end tag is nested. It is handled by
                    ' recursion first, which removes its own markers, so the text is re-read and
                    ' the search repeated until the nearest end tag belongs to this tag.
                    Do '1

                        'Find the next tag start and end
                        nEnd = InStr(nNextTagStart, sText, "!@ETAG@!", CompareMethod.Text)
                        nStart = InStr(nNextTagStart, sText, "!@TAG", CompareMethod.Text)

                        'If there is a tag before the next end tag, recurse this routine
                        'If nStart > 0 has tag after the opening one
                        If nStart > 0 AndAlso nStart < nEnd Then
                            pGetTags(nStart, voRTF)
                            'Update the string
                            sText = voRTF.Text
                        Else
                            Exit Do '1 'closing tag found - remove it and end search
                        End If

                    Loop '1

                    ' With no end tag, nEnd is 0 and no marker is recorded, but the open tag stays
                    ' removed.
                    If nEnd > 0 Then
                        'Remove this tag from the string
                        voRTF.SelectionStart = nEnd - 1
                        ' "!@ETAG@!" is eight characters.
                        voRTF.SelectionLength = 8
                        voRTF.SelectedText = ""

                        ' Both positions are taken after the open tag was removed, so they are the
                        ' 0-based bounds of the tag's content in the final text. The tag name is
                        ' the collection key, so a repeated name makes Add throw.
                        mcolMarkers.Add(New NodeMarker(nNextTagStart - 1, nEnd - 1, Nothing), sTag)
                        sText = voRTF.Text
                    End If

                End If

            Else
                Exit Do '0
            End If

        Loop '0
    End Sub

    Private Sub pSetXML(ByVal voRTF As RichTextBox, ByVal vnInsertPos As Integer, ByVal voXML As Xml.XmlNode)
        'Routine loops through the XML structure at the insertion point
        Dim nPos As Integer
        Dim nPosComment As Integer
        Dim nCurrent As Integer
        Const SCRIPT = "SCRIPT"
        Const TOKEN = "TOKEN"
        Const CR = "CR"
        Const NODE_TEXT = "T"
        Dim oNodes As Xml.XmlNodeList 'of XmlNode
        Dim oAttr As Xml.XmlNode
        Dim nInd As Integer
        Dim oNode As Xml.XmlNode
        Dim oNodeScript As Xml.XmlNode
        Dim oXMLt As Xml.XmlNode
        Dim sName As String
        Dim sBaseName As String
        Dim sNodeText As String
        Dim oNodeTemp As Xml.XmlNode
        Dim bBuiltIn As Boolean
        Dim oNodes2 As Xml.XmlNodeList

        'Start at the insertion position
        voRTF.SelectionStart = vnInsertPos

        'Use XPath to select relevant sub-nodes:
        oNodes = voXML.SelectNodes("T | CR | TOKEN | SCRIPT")


        For Each oNode In oNodes

            'Set positions to relevant values for this element
            If voRTF Is Me.rtfScript Then
                ' nCurrent is only set for the main box, and markers are only recorded there.
                nCurrent = voRTF.SelectionStart
            End If

            'Determine the node type and process it...
            Select Case oNode.Name
                Case SCRIPT
                    ' SCRIPT contents are inserted at the caret as one block.
                    pSetXML(voRTF, voRTF.SelectionStart, oNode) 'Have to recurse since text must be inserted as block
                Case TOKEN

                    'Get the token name
                    oAttr = oNode.Attributes.GetNamedItem("Name")

                    If oAttr Is Nothing Then
                        ' A token without a Name is shown as "?????".
                        sName = "?????"
                    Else
                        sName = oAttr.Value
                    End If

                    If sName = "_COMMENT" Then

                        ' Comments are a different format to the one required by the component,
                        ' so we have to convert to the rtf for the component
                        nPosComment = voRTF.SelectionStart

                        oNodeScript = oNode.SelectSingleNode("SCRIPT")

                        ' The comment's SCRIPT is first rendered as ordinary script, then that
                        ' span is selected and converted to comment format.
                        pSetXML(voRTF, nPosComment, oNodeScript)

                        nPos = voRTF.SelectionStart

                        voRTF.SelectionStart = nPosComment
                        voRTF.SelectionLength = nPos - nPosComment

                        pCommentSection(voRTF, True, True)
                        voRTF.SelectionStart = nPos + 2 'Includes the close comment marker
                    Else

                        bBuiltIn = False

                        'Check if the name contains an instance marker
                        nInd = InStr(1, sName, ".")
                        If nInd > 0 Then
                            ' Only the part before the first "." is checked against the built-ins,
                            ' so "SUM.2" is checked as "SUM".
                            sBaseName = Mid$(sName, 1, nInd - 1)
                        Else
                            sBaseName = sName
                        End If

                        'Set the VB script colour
                        If IsBuiltIn(sBaseName) Then
                            ' The colour is set before the delimiters are inserted, so they take
                            ' the token or built-in colour.
                            voRTF.SelectionColor = BuiltInColour
                            bBuiltIn = True
                        Else
                            voRTF.SelectionColor = TokenColour
                        End If

                        voRTF.SelectionLength = 0  'End the current selection

                        voRTF.SelectionFont = moFontTokenDelimiter

                        'Insert the token tags
                        voRTF.SelectedText = DELIM_TOKEN_OPEN & DELIM_TOKEN_CLOSE

                        ' Step back between the two delimiters so the name goes inside them.
                        voRTF.SelectionStart = voRTF.SelectionStart - 1
                        voRTF.SelectionLength = 0

                        voRTF.SelectionFont = New Font(Me.rtfScript.Font, FontStyle.Regular)

                        'Insert text into token tags
                        voRTF.SelectedText = sName

                        'Start of next position to initiate a block entry at current selection start
                        voRTF.SelectionStart = voRTF.SelectionStart + 1

                        'Add subscripts as they should be included within the token entry            
                        oNodes2 = oNode.SelectNodes("SCRIPT")

                        If oNodes2.Count > 0 Then
                            ' Step back before the closing delimiter again, so every argument,
                            ' each wrapped in brackets, sits inside the token: open delimiter,
                            ' name, (a)(b), close delimiter.
                            voRTF.SelectionStart = voRTF.SelectionStart - 1

                            For Each oNodeTemp In oNodes2
                                'Set the builtin colour if applicable
                                If bBuiltIn Then
                                    voRTF.SelectionColor = BuiltInColour
                                Else
                                    voRTF.SelectionColor = TokenColour
                                End If

                                voRTF.SelectionFont = moFontBracket
                                voRTF.SelectedText = BRACKET_OPEN
                                pSetXML(voRTF, voRTF.SelectionStart, oNodeTemp)
                                'Set the builtin colour if applicable
                                If bBuiltIn Then
                                    voRTF.SelectionColor = BuiltInColour
                                Else
                                    voRTF.SelectionColor = TokenColour
                                End If

                                voRTF.SelectionFont = moFontBracket
                                voRTF.SelectedText = BRACKET_CLOSE
                            Next

                            ' Move past the closing delimiter.
                            voRTF.SelectionStart = voRTF.SelectionStart + 1

                        End If

                    End If

                Case CR
                    voRTF.SelectionColor = PlainTextColour
                    voRTF.SelectedText = ControlChars.CrLf

                Case NODE_TEXT
                    voRTF.SelectionColor = PlainTextColour

                    'display the text as entered
                    sNodeText = Microsoft.VisualBasic.Replace(Microsoft.VisualBasic.Replace(oNode.InnerText, ControlChars.Cr, "", 1, -1, CompareMethod.Text), ControlChars.Lf, "", 1, -1, CompareMethod.Text) & ""

                    'Get the space attribute if it exists, which indicates the start of the text within the file (trimmed)
                    oXMLt = oNode.Attributes.GetNamedItem("spc")

                    If Not oXMLt Is Nothing Then
                        ' spc restores the leading spaces trimmed when the text was saved; spc="3"
                        ' puts back three.
                        sNodeText = New String(" "c, Val(oXMLt.Value)) & sNodeText
                    End If

                    voRTF.SelectionFont = New Font(Me.rtfScript.Font, FontStyle.Regular)
                    voRTF.SelectedText = sNodeText
            End Select


            'Add a marker
            If voRTF Is rtfScript Then

                'Update the position variables
                nPos = voRTF.SelectionStart

                ' Node markers are only kept while the control is read-only.
                If Me.IsReadOnly Then
                    mcolMarkers.Add(New NodeMarker(nCurrent, nPos, oNode), Nothing)
                End If

            End If

        Next

    End Sub

    Private Function poGetXML(ByVal voRTF As RichTextBox, ByVal vnStart As Integer, ByVal vnEnd As Integer, Optional ByRef rbValid As Boolean = True) As Xml.XmlNode
        Dim oNodeStart As Xml.XmlNode

        Dim oNode As Xml.XmlNode
        Dim oNodeNew As Xml.XmlNode

        Dim oNodeChild As Xml.XmlNode

        Dim rtfLocal As RichTextBox
        Dim oNodeTemp As Xml.XmlNode

        Dim rtfDummy As RichTextBox

        Dim nPointer As Integer
        Dim nSelStart As Integer
        Dim nSelLength As Integer
        Dim nStart As Integer
        Dim nEnd As Integer
        Dim nLen As Integer
        Dim sText As String
        Dim oBlock As Collection
        Dim oRange As Range
        Dim bCommentSection As Boolean
        Dim bTrailCloseBracket As Boolean

        Dim oDoc As New Xml.XmlDocument
        'Store the initial cursor position and selection
        nSelStart = voRTF.SelectionStart
        nSelLength = voRTF.SelectionLength

        'Create a temp RTF since Getblock changes the positions and highlighting of text
        'within the RTF box and this routine is used for checking - it modifies the RTF 
        'entered and then resets it back to its original condition. Only difference: and loss of
        'undermarkers

        rtfDummy = New RichTextBox
        ' The copy takes the position and highlight changes GetBlock makes. voRTF gets the copy's
        ' Rtf back at the end, so the text and selection return but underline markers are lost.
        rtfDummy.Rtf = sMonoRtf(voRTF.Rtf, voRTF.Text)

        rtfDummy.SelectionStart = voRTF.SelectionStart
        rtfDummy.SelectionLength = voRTF.SelectionLength

        oDoc.PreserveWhitespace = True
        oNodeStart = oDoc.CreateElement("SCRIPT")

        oDoc.AppendChild(oNodeStart)

        'Start with the source node...
        oNode = oNodeStart

        For nPointer = vnStart To vnEnd 'ubound nodes contains last node to check

            'Get the next node
            oBlock = GetBlock(nPointer, rtfDummy, True)

            ' Only the first range of each block is read. StartPos 0 means there is no block at
            ' this position.
            oRange = oBlock(1)

            nStart = oRange.StartPos
            nEnd = oRange.EndPos

            nLen = (nEnd - nStart) + 1

            If nStart <> 0 Then

                sText = Mid$(rtfDummy.Text, nStart, nLen)

                Select Case oRange.nType
                    Case ItemType.itToken
                        ' One token delimiter is stripped from each end of the text.
                        If sText.StartsWith(DELIM_TOKEN_OPEN) Or sText.StartsWith(DELIM_TOKEN_CLOSE) Then
                            sText = Microsoft.VisualBasic.Right(sText, Len(sText) - 1)
                        End If

                        If sText.EndsWith(DELIM_TOKEN_OPEN) Or sText.EndsWith(DELIM_TOKEN_CLOSE) Then
                            sText = Microsoft.VisualBasic.Left(sText, Len(sText) - 1)
                        End If

                        bCommentSection = False
                        bTrailCloseBracket = False

                        ' A trailing open bracket means the token opens an argument, and what
                        ' follows goes under a new SCRIPT child until the matching close bracket.
                        If sText.EndsWith(BRACKET_OPEN) Then
                            sText = Microsoft.VisualBasic.Left(sText, Len(sText) - 1)
                            bCommentSection = True
                        End If

                        ' A leading close bracket ends the argument of the enclosing token rather
                        ' than starting a new token.
                        If sText.StartsWith(BRACKET_CLOSE) Then
                            sText = sText.Substring(1)
                            bTrailCloseBracket = True
                        End If

                        If bTrailCloseBracket Then ' The close bracket must be begin a tag so set the current node to the referenced token
                            oNodeTemp = oNode.SelectSingleNode("ancestor::TOKEN[1]")

                            If oNodeTemp IsNot Nothing Then
                                oNode = oNodeTemp
                            Else
                                ' A close bracket with no TOKEN above it has nothing to close.
                                rbValid = False
                            End If
                        Else
                            oNodeTemp = AddNode(oNode, "TOKEN")
                            SetAttribute(oNodeTemp, "Name", sText)
                            oNode = oNodeTemp
                        End If

                        If bCommentSection Then 'if a bracket precedes the token then add a child node and link future nodes
                            oNodeTemp = AddNode(oNode, "SCRIPT")
                            'Set the current node to this
                            oNode = oNodeTemp

                        Else ' Reset the current node to the nearest script parent if possible

                            ' The current node returns to the SCRIPT holding the token, so
                            ' following text becomes its sibling.
                            oNodeTemp = oNode.SelectSingleNode("ancestor::SCRIPT[1]")

                            If Not oNodeTemp Is Nothing Then
                                oNode = oNodeTemp
                            End If

                        End If

                    Case ItemType.itComment
                        rtfLocal = New RichTextBox

                        rtfDummy.SelectionStart = nStart - 1
                        rtfDummy.SelectionLength = nLen

                        ' The comment is copied into its own box and turned back from comment
                        ' format before recursing, so its content is read like any other script.
                        rtfLocal.Rtf = sMonoRtf(rtfDummy.SelectedRtf, rtfDummy.SelectedText)
                        rtfLocal.SelectionStart = 0
                        rtfLocal.SelectionLength = rtfLocal.Text.Length

                        'Convert the comment out to an XML structure
                        pCommentSection(rtfLocal, False, False)
                        ' rbValid is passed on so that bad nesting inside the comment marks the
                        ' whole result invalid.
                        oNodeChild = poGetXML(rtfLocal, 0, rtfLocal.Text.Length, rbValid)

                        oNodeTemp = AddNode(oNode, "TOKEN")

                        SetAttribute(oNodeTemp, "Name", "_COMMENT") 'Use the standard marker

                        oNodeNew = oNodeTemp.OwnerDocument.ImportNode(oNodeChild, True)
                        oNodeTemp.AppendChild(oNodeNew)

                    Case Else
                        pAddTextToNode(oNode, sText)
                End Select
            End If

            If oBlock(1).EndPos <> 0 Then
                ' Jump to the end of the block; the loop's Next then starts at the character after
                ' it.
                nPointer = oBlock(1).EndPos
            End If

        Next

        voRTF.Rtf = sMonoRtf(rtfDummy.Rtf, rtfDummy.Text)

        'Check whether script nesting has been done correctly (validation procedure) - rbValid will be set as 
        'required in recursed calls to getXML
        voRTF.SelectionStart = nSelStart
        voRTF.SelectionLength = nSelLength

        ' rbValid is only ever set to False in this routine, so a caller must pass True. Ending
        ' anywhere but the root means an argument bracket was left open.
        If rbValid = True Then
            If Not oNode Is oNodeStart Then
                rbValid = False
            End If
        End If

        poGetXML = oNodeStart

    End Function

    Private Sub pAddTextToNode(ByVal voNode As Xml.XmlNode, ByVal vsText As String)
        'Tabbed text is not added as just the text between the tabs. Tabs are used to delimit text so that the XML does not get misinterpreted
        'Thus the text is split into sections separated by tabs with each run of text being added as a text node and a tab being inserted between
        Const TAB = ControlChars.Tab
        Const TAB_MARKER = "TAB"
        Dim nIndSplit As Integer
        Dim asText() As String
        ' "a<tab>b<tab>" gives T "a", TAB, T "b", TAB. Empty runs add no T node but keep their
        ' TAB, so two tabs in a row give two TAB nodes.
        asText = Split(vsText, TAB)

        For nIndSplit = LBound(asText) To UBound(asText)
            If asText(nIndSplit) <> "" Then
                pAddTabFreeTextToNode(voNode, asText(nIndSplit))
            End If

            If nIndSplit < UBound(asText) Then
                AddNode(voNode, TAB_MARKER)
            End If
        Next

    End Sub

    Private Sub pAddTabFreeTextToNode(ByVal voNode As Xml.XmlNode, ByVal vsText As String)
        'Text containing no tabs is added as just the text between the line feeds.
        'Line feeds are used to delimit text so that the XML does not get misinterpreted.
        'The text is split into sections separated by line feeds with each run of text being added as a text node and a CR being inserted between.
        Const CR = ControlChars.Lf
        Const CR_MARKER = "CR"
        Dim nIndSplit As Integer
        Dim asText() As String
        Dim sText As String
        Dim nLen As Integer
        Dim nLenTrim As Integer
        Dim oNode As Xml.XmlNode
        ' Only Lf is split on; a Cr stays inside the run.
        asText = Split(vsText, CR)

        For nIndSplit = LBound(asText) To UBound(asText)
            If asText(nIndSplit) <> "" Then
                sText = asText(nIndSplit)

                nLen = sText.Length
                ' Leading spaces are trimmed and their count stored as spc, so "   x" becomes T
                ' "x" with spc 3. Trailing spaces are kept, and a run of only spaces gives an
                ' empty T with spc set.
                sText = sText.TrimStart(" "c)
                nLenTrim = sText.Length

                oNode = AddNode(voNode, "T")
                oNode.InnerText = sText

                If nLen <> nLenTrim Then
                    SetAttribute(oNode, "spc", nLen - nLenTrim)
                End If

            End If

            If nIndSplit < UBound(asText) Then
                AddNode(voNode, CR_MARKER)
            End If
        Next

    End Sub

    Private Sub pKillAllForms()
        Dim frmCurrent As frmList

        If Not mcolForms Is Nothing Then
            While mcolForms.Count > 0
                frmCurrent = CType(mcolForms(1), frmList)
                ' Each form is removed from the collection before it is closed. Index 1 is taken
                ' each time until the collection is empty.
                mcolForms.Remove(1)
                frmCurrent.Close()
                frmCurrent = Nothing
            End While
        End If


    End Sub

#End Region

#Region " Properties "

    Public Property DropDowns() As DropDownItems

        Get
            DropDowns = moDropDowns

        End Get
        Set(ByVal Value As DropDownItems)
            moDropDowns = Value
            ' Forms built for the previous items are closed before new ones are made.
            pKillAllForms()

            'Add a Collection to hold the forms
            mcolForms = New Collection

            mcolItemsWithSub = New Collection

            'Get the first form entry
            If Not (Value Is Nothing) Then
                Dim mfrmCurrent As frmList
                mfrmCurrent = New frmList

                mfrmCurrent.EditControl = Me

                mfrmCurrent.Owner = Me.ParentForm

                mfrmCurrent.SetList(moDropDowns)

                mcolForms.Add(mfrmCurrent)
            End If

            
        End Set

    End Property

    Public Property BuiltIns() As BuiltInFunctions
        Get
            Return mcolBuiltInList
        End Get
        Set(ByVal Value As BuiltInFunctions)
            mcolBuiltInList = Value
        End Set
    End Property

    Private Function CompleteToken() As DropDownItem
        Dim sTokenTo As String
        Dim sToken, sToken2 As String
        Dim nInd As Integer
        Const strFullStop As String = "."

        Dim oCol As Collection
        Dim oSelectedItem As DropDownItem

        'get the to select from the value from the current form
        sTokenTo = sGetToken(rtfScript, False, rtfScript.SelectionStart)

        oSelectedItem = mfrmCurrent.oCurrentItem



        If Not oSelectedItem Is Nothing Then

            'Can work out which token is being altered from the value
            oCol = GetBlock(rtfScript.SelectionStart, rtfScript, True)

            sToken = oSelectedItem.sText

            'Delete the old token from the rtf
            rtfScript.SelectionStart = rtfScript.SelectionStart - Len(sTokenTo)

            ' Allowance for instance No. name
            nInd = InStr(rtfScript.SelectionStart + 1, rtfScript.Text, strFullStop)
            ' If an instance suffix lies inside the token, only the name before the "." is
            ' replaced, so a suffix such as ".2" is kept.
            If (nInd <> 0) And (nInd < oCol(1).EndPos - 1) Then ' Need to delete only due to maximum number of characters
                rtfScript.SelectionLength = nInd - rtfScript.SelectionStart - 1
            Else
                ' Otherwise delete up to, but not including, the closing delimiter at EndPos. With
                ' the caret at 5 and EndPos 12, six characters are selected, ending just before
                ' it.
                rtfScript.SelectionLength = oCol(1).EndPos - rtfScript.SelectionStart - 1
            End If

            ' Colouring the old name as one run first keeps Mono's RichTextBox from breaking its
            ' painting when a name typed in several runs is deleted.
            rtfScript.SelectionColor = TokenColour
            rtfScript.SelectedText = ""


            'Replace with the new token
            rtfScript.SelectionFont = New Font(rtfScript.Font, FontStyle.Regular)
            rtfScript.SelectedText = sToken
            rtfScript.SelectionLength = 0

            oCol = GetBlock(rtfScript.SelectionStart, rtfScript, True)

            ' Allowance for instance No. name
            nInd = InStr(oCol(1).startpos, rtfScript.Text, strFullStop)
            If (nInd > oCol(1).endpos) Or (nInd = 0) Then
                sToken2 = sGetToken(rtfScript, False, oCol(1).EndPos - 1)
            Else
                sToken2 = sGetToken(rtfScript, False, nInd - 1)
            End If


            ' The token is recoloured only when its built-in status changed.
            If IsBuiltIn(sToken2) And rtfScript.SelectionColor.Equals(TokenColour) Then
                ConvertTokenToBuiltIn(rtfScript, True, Nothing)
            ElseIf Not IsBuiltIn(sToken2) And rtfScript.SelectionColor.Equals(BuiltInColour) Then
                ConvertTokenToBuiltIn(rtfScript, False, Nothing)
            End If

            CompleteToken = oSelectedItem


        ElseIf sTokenTo = "" And mbTopListVisible = True Then

            ' With no item chosen and nothing typed, the character before the caret is removed,
            ' together with the one after it while the top list is visible. No item is returned in
            ' these cases.
            rtfScript.SelectionStart = rtfScript.SelectionStart - 1
            rtfScript.SelectionLength = 2
            rtfScript.SelectionColor = PlainTextColour
            rtfScript.SelectedText = ""

        ElseIf sTokenTo = "" And mbTopListVisible = False Then

            rtfScript.SelectionStart = rtfScript.SelectionStart - 1
            rtfScript.SelectionLength = 1
            rtfScript.SelectedText = ""

        End If

        'Hide the form and reset form visibility variable
        mfrmCurrent.Hide()
        mfrmCurrent.Deselect()
        mbFormVisible = False
        mbTopListVisible = False
    End Function

    ''' <summary>
    ''' Returns True when the key was dealt with here, and False for ordinary characters left to
    ''' normal deletion.
    ''' </summary>
    Private Function Delete(ByVal KeyCode As Keys) As Boolean
        Dim sPrevChar, sNextChar As String
        Dim sBlocktype As String
        Dim sChar As String
        If rtfScript.SelectionLength = 0 Then

            If KeyCode = Keys.Delete Then
                If rtfScript.SelectionStart >= Len(rtfScript.Text) Then
                    'Must be end of the script so ignore the DELETE
                    Delete = True
                    Exit Function
                Else
                    ' Delete looks at the character after the caret, Backspace at the one before.
                    sChar = Mid(rtfScript.Text, rtfScript.SelectionStart + 1, 1)
                End If
            Else
                If rtfScript.SelectionStart < 1 Then
                    'Must at start of script, ignore the BACKSPACE
                    Delete = True
                    Exit Function
                Else
                    sChar = Mid(rtfScript.Text, rtfScript.SelectionStart, 1)
                End If

            End If

            If Not IsCharTokenBracket(sChar) And Not IsCharDelimiter(sChar) Then
                Delete = False
                Exit Function
            End If

            If rtfScript.SelectionStart = 0 Then
                sPrevChar = ""
            Else
                sPrevChar = Mid(rtfScript.Text, rtfScript.SelectionStart, 1)
            End If

            If rtfScript.SelectionStart = Len(rtfScript.Text) Then
                sNextChar = ""
            Else
                sNextChar = Mid(rtfScript.Text, rtfScript.SelectionStart + 1, 1)
            End If

            'TEST for punctuation, delimiter and then an open token
            If IsCharDelimiter(sPrevChar) And sNextChar = BRACKET_OPEN Then
                'Prevents a subscript from being deleted if the preceding 
                'character is a delimiter e.g. ),[function name]| or [function name](1|2),3


                TakeSnapshot(True)

                ' The snapshot is taken before the whole block is removed.
                DeleteBlock(rtfScript, rtfScript.SelectionStart)

                rtfScript.SelectionColor = PlainTextColour
                ToggleButtons()
                Delete = True


            ElseIf sPrevChar = BRACKET_OPEN And sNextChar = BRACKET_CLOSE Then
                ' An empty bracket pair around the caret is removed as a pair.
                rtfScript.SelectionStart = rtfScript.SelectionStart - 1
                rtfScript.SelectionLength = 2
                rtfScript.SelectedText = ""

                ToggleButtons()
                Delete = True

            Else
                'Test if punct or token or other builtin open BRACKET e.g. [function name](xxx|[function name])
                sBlocktype = BlockType(rtfScript.SelectionStart, rtfScript, False)
                ' A delimiter on both sides inside a token or built-in marks an empty token, whose
                ' two delimiters are removed together.
                If IsCharDelimiter(sNextChar) And IsCharDelimiter(sPrevChar) And (sBlocktype = ItemType.itToken Or sBlocktype = ItemType.itBuiltIn) Then

                    rtfScript.SelectionStart = rtfScript.SelectionStart - 1
                    rtfScript.SelectionLength = 2
                    rtfScript.SelectedText = ""
                    rtfScript.SelectionColor = PlainTextColour
                    ToggleButtons()

                    Delete = True

                Else

                    ' The caret steps over the delimiter or bracket instead of deleting it, so a
                    ' single key does not break the token structure.
                    If KeyCode = Keys.Delete Then
                        If IsCharDelimiter(sNextChar) Or IsCharTokenBracket(sNextChar) Then
                            rtfScript.SelectionStart = rtfScript.SelectionStart + 1
                            Delete = True
                        End If
                    Else
                        If IsCharDelimiter(sPrevChar) Or IsCharTokenBracket(sPrevChar) Then
                            'The current position is at the start of a token
                            rtfScript.SelectionStart = rtfScript.SelectionStart - 1
                            Delete = True
                        End If
                    End If

                End If


            End If

        End If

    End Function

    Private Sub DeleteBlock(ByVal voRTF As RichTextBox, _
                       Optional ByVal vintSelStart As Integer = 0)

        Dim oBlock As Collection 'of Range
        Dim nLen As Integer
        Dim nPointer As Integer
        Dim nInd As Integer

        ' Position 0 selects the highlighted block and the current caret, so a block at the very
        ' start cannot be named by position.
        If vintSelStart <> 0 Then
            oBlock = GetBlock(vintSelStart, voRTF, False)
        Else
            oBlock = mcolHighlightedBlock
            vintSelStart = voRTF.SelectionStart
        End If

        'Delete it
        For nPointer = 1 To oBlock.Count
            ' Range positions are 1-based.
            voRTF.SelectionStart = oBlock(nPointer).StartPos - 1
            voRTF.SelectionLength = oBlock(nPointer).EndPos - oBlock(nPointer).StartPos + 1

            nLen = voRTF.SelectionLength

            voRTF.SelectionFont = New Font(rtfScript.Font, FontStyle.Regular)
            voRTF.SelectionColor = PlainTextColour
            voRTF.SelectedText = ""

            ' Each deleted range is refilled with as many spaces, so the text length is unchanged
            ' and the later ranges in the block still point at the right characters.
            For nInd = 1 To nLen
                'replacing deleted chars with a space
                'to get round rtf drawing bug when using SelectedText=""
                voRTF.SelectedText = " "
            Next


        Next

        voRTF.SelectionStart = vintSelStart

    End Sub

#End Region

End Class
