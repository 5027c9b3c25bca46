Imports FENVEVIK.VisualScribe.Engine
Imports RegLib

Public Class Utility

    ''' <summary>
    ''' Holds the result of the last DetectColorDepth call; until one has run it is the enum's
    ''' default value.
    ''' </summary>
    Private Shared mnColorDepth As SystemColorDepth

    ''' <summary>
    ''' Probes colours through GetNearestColor: a colour that comes back altered shows the
    ''' display cannot reproduce it exactly. The result is stored for ColorDepth.
    ''' </summary>
    Public Shared Sub DetectColorDepth(ByVal g As Graphics)
        Dim bOK As Boolean = True
        Dim bAdjN As Boolean = True
        Dim nG As Integer
        Dim nB As Integer
        Dim oColor As Color

        'See if we can distinguish adjacent RGB colour values
        For nG = 35 To 37
            ' A 3x3 grid of adjacent green and blue values. All nine must come back unchanged
            ' for TrueColor, and the first mismatch ends both loops.
            For nB = 127 To 129
                oColor = Color.FromArgb(255, 217, nG, nB)
                If Not g.GetNearestColor(oColor).Equals(oColor) Then
                    bOK = False
                    Exit For
                End If
            Next
            If Not bOK Then Exit For
        Next

        If bOK Then
            mnColorDepth = SystemColorDepth.TrueColor
        Else
            mnColorDepth = SystemColorDepth.HiColor

            ' A second 3x3 grid, with green stepping by 4 and blue by 8. HiColor stands unless
            ' one of these nine is altered, which drops the result to Color256.
            For nG = 36 To 44 Step 4
                For nB = 112 To 120 Step 8
                    oColor = Color.FromArgb(255, 8, nG, nB)
                    If Not g.GetNearestColor(oColor).Equals(oColor) Then
                        bAdjN = False
                        mnColorDepth = SystemColorDepth.Color256
                        Exit For
                    End If
                Next
                If Not bAdjN Then Exit For
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared, so one detection serves every caller; DetectColorDepth must run first.
    ''' </summary>
    Public Shared Function ColorDepth() As SystemColorDepth
        Return mnColorDepth
    End Function

    ''' <summary>
    ''' AbleToCalculateFrom takes the calculation path and every other method value takes the
    ''' cast path. The result is keyed by variable name, so only the first variable of each name
    ''' appears.
    ''' </summary>
    Public Function MatchingTypesCollection(ByVal voForTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal vsMatchType As String, ByVal vnMatchMethod As MatchTypeMethod) As Collection
        Dim col As New Collection

        If vnMatchMethod = MatchTypeMethod.AbleToCalculateFrom Then
            pMatchingTypesCollection(voForTemplate, vsMatchType, col)
        Else
            pMatchingCastTypesCollection(voForTemplate, vsMatchType, col)
        End If

        Return col
    End Function

    ''' <summary>
    ''' The parser for vsMatchType is expected to exist, since its CanCastDataFrom is called for
    ''' every other parser.
    ''' </summary>
    Private Sub pMatchingCastTypesCollection(ByVal voForTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal vsMatchType As String, ByVal vcolAddTo As Collection)
        '-------------------------------------
        'Populates the supplied collection with the all variables able to match the
        ' required type, and able to find the current variable. Sorted by type

        'First find all Variables registered for a type which can
        ' cast as the given matchtype
        Dim oMatchParser As FENVEVIK.VisualScribe.Engine.ParserBaseClass
        Dim bCanCast As Boolean
        Dim colTypesOK As New Collection
        Dim oVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition
        Dim nCnt As Integer
        Dim colVars As Collection

        'Find the parser which passed in is for
        oMatchParser = poParser(voForTemplate.Templates.Library.Document, vsMatchType)
        Dim oFinder As Engine.FindObject = voForTemplate.Templates.Library.Document.Finder
        For nParser As Integer = 1 To oFinder.Count(FindObjectType.fotParser)
            Dim parser As ParserBaseClass = oFinder.Item(FindObjectType.fotParser, nParser)
            bCanCast = False

            If parser Is oMatchParser Then
                'Exactly the same
                bCanCast = True
            Else
                If oMatchParser.CanCastDataFrom(parser) Then
                    bCanCast = True
                End If
            End If
            If bCanCast Then
                Try
                    ' Keyed by native type; the Catch drops the duplicate-key error, so each
                    ' type is listed once.
                    colTypesOK.Add(parser.NativeType, parser.NativeType)
                Catch
                End Try
            End If
        Next

        'Now check all current variable declarations to see if we can pick up
        ' any which match the above types
        colVars = pcolGetAllAvailVarDefs(voForTemplate)
        For nCnt = 1 To colVars.Count
            oVarDef = colVars.Item(nCnt)
            Dim sDataType As String
            Dim vParserType As Object
            ' The type is resolved through the owning template by name and definition type,
            ' not read from oVarDef.DataType as in the calculation path.
            sDataType = oVarDef.VarDefinitions.Template.DataType(oVarDef.Name, oVarDef.DefType)
            Try
                ' This is only a membership test: a missing key throws and the Catch skips the
                ' variable. Collection string keys ignore case.
                vParserType = colTypesOK(sDataType)
                Try
                    ' A name already in the result throws and is dropped, so the first
                    ' variable found under a name wins.
                    vcolAddTo.Add(oVarDef, oVarDef.Name)
                Catch
                End Try
            Catch
            End Try
        Next
    End Sub

    Private Sub pMatchingTypesCollection(ByVal voForTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal vsMatchType As String, ByVal vcolAddTo As Collection)
        '-------------------------------------
        'Populates the supplied collection with the all variables able to match the
        ' required type, and able to find the current variable. Sorted by type

        'First find the parser which passed in is for
        Dim oMatchParser As FENVEVIK.VisualScribe.Engine.ParserBaseClass
        Dim nCnt As Integer
        Dim colTypes As Collection
        Dim colTypesOK As New Collection
        Dim colVars As Collection
        Dim oVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition
        Dim sDataType As String
        Dim colParsers As New Collection

        oMatchParser = poParser(voForTemplate.Templates.Library.Document, vsMatchType)
        ' With no parser for vsMatchType, colParsers stays empty and no variable is added.
        If Not oMatchParser Is Nothing Then
            'Find all types that a parser for 
            colTypes = oMatchParser.CanCalculateFromType
            If Not colTypes Is Nothing Then
                For nCnt = 1 To colTypes.Count
                    sDataType = colTypes.Item(nCnt)
                    Dim oTestParser As ParserBaseClass
                    ' oTestParser is Nothing when no parser has sDataType as its type. Then
                    ' only an exact native-type match short-circuits the OrElse below, and the
                    ' first other parser ends the scan through the Catch.
                    oTestParser = poParser(voForTemplate.Templates.Library.Document, sDataType)

                    Try
                        ' A type listed twice in CanCalculateFromType fails here, and the
                        ' Catch skips the parser scan for it, so each type is scanned once.
                        colTypesOK.Add(sDataType, sDataType)

                        Dim oFO As Engine.FindObject
                        oFO = voForTemplate.Templates.Library.Document.Finder()
                        Dim x As Integer
                        For x = 1 To oFO.Count(Engine.FindObjectType.fotParser)
                            ' oMatchParser is reused as the loop variable, so after this loop
                            ' it no longer holds the parser for vsMatchType.
                            oMatchParser = oFO.Item(Engine.FindObjectType.fotParser, x)
                            'Classify the cell variables as to whether they will be able
                            'to be made good on this because they are able to be reached
                            If oMatchParser.NativeType = sDataType OrElse oTestParser.CanCastDataFrom(oMatchParser) Then
                                Try
                                    colParsers.Add(oMatchParser.NativeType, oMatchParser.NativeType)
                                Catch
                                End Try
                            End If
                        Next
                        oFO = Nothing
                    Catch
                    End Try
                Next
            End If
        End If

        'Now check all current variable declarations to see if we can pick up
        ' any which match the above types.
        colVars = pcolGetAllAvailVarDefs(voForTemplate)
        For nCnt = 1 To colVars.Count
            oVarDef = colVars.Item(nCnt)
            sDataType = oVarDef.DataType
            pAddTypeToColl(colParsers, oVarDef, sDataType, vcolAddTo)
        Next
    End Sub

    ''' <summary>
    ''' Adds voVar only when vsType is a key of vcolAllowableTypes with a non-empty value. An
    ''' empty type, a missing key and an empty stored value all leave vcolAddTo unchanged.
    ''' </summary>
    Private Sub pAddTypeToColl(ByVal vcolAllowableTypes As Collection, ByVal voVar As FENVEVIK.VisualScribe.Engine.VarDefinition, ByVal vsType As String, ByVal vcolAddTo As Collection)
        If vsType <> "" Then
            Dim sParser As String
            Try
                sParser = vcolAllowableTypes.Item(vsType)
            Catch
                sParser = ""
            End Try

            If sParser <> "" Then
                'Add to the series collection
                Try
                    vcolAddTo.Add(voVar, voVar.Name)
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order sets precedence: the template's own variables first, then predefined
    ''' properties, then parent template properties. Items are keyed by Key, so a later item
    ''' whose key is already present is dropped.
    ''' </summary>
    Private Function pcolGetAllAvailVarDefs(ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, Optional ByVal vbIncludeRequired As Boolean = True) As Collection
        'Gets all of the written variables and any predefined ones
        Dim col As New Collection
        Dim colNormal As ScriptTemplate.VarDefinitionRODictionary = voTemplate.VarDefinitions(Engine.enumKeyBy.Key)
        Dim oVar As FENVEVIK.VisualScribe.Engine.VarDefinition
        Dim nCnt As Integer
        For Each deNormal As DictionaryEntry In colNormal
            oVar = deNormal.Value
            col.Add(oVar, oVar.Key)
        Next
        If Not vbIncludeRequired Then Return col

        Dim reqItems As Engine.RequiredItems = voTemplate.RequiredItems
        For nCnt = 1 To reqItems.PredefinedPropertyCount
            Try
                ' If the fetch throws, oVar keeps the previous item, whose key is already
                ' present, so the Add below fails and this index is skipped.
                oVar = reqItems.PredefinedPropertyItem(nCnt)
            Catch
                'Predefined property off the end of the array??
            End Try
            Try
                col.Add(oVar, oVar.Key)
            Catch
            End Try
        Next

        ' provide all the parameters used in the basetemplates too
        Dim de As DictionaryEntry
        Dim parentTemplate As Engine.ScriptTemplate
        Dim i As Integer
        ' Entries with a Nothing value are skipped, and Properties is read from index 1.
        For Each de In reqItems.ParentTemplates
            parentTemplate = CType(de.Value, Engine.ScriptTemplate)
            If Not IsNothing(parentTemplate) Then
                For i = 1 To parentTemplate.Properties.Count
                    oVar = parentTemplate.Properties.Item(i)
                    Try
                        col.Add(oVar, oVar.Key)
                    Catch
                    End Try
                Next
            End If
        Next

        ' Local Variables: We do not yet support these.
        '   Let's just pretend they are not here to avoid crashes.

        reqItems = Nothing

        Return col
    End Function

    Private Function poParser(ByVal voDoc As Engine.Document, ByVal vsType As String) As ParserBaseClass
        Dim oParser As ParserBaseClass
        oParser = voDoc.Finder(Engine.FindObjectType.fotParser, vsType)
        Return oParser
    End Function

    ''' <summary>
    ''' The starting element matches any kind of variable, while ancestors are searched for
    ''' properties only.
    ''' </summary>
    Public Sub GetNodeFromKey(ByVal voContextElement As Engine.Element, ByVal vsVarDefKey As String, ByRef roSourceElement As Engine.Element, ByRef roSourceVarDef As Engine.VarDefinition)
        pGetNodeFromKey(voContextElement, vsVarDefKey, roSourceElement, roSourceVarDef, False)
    End Sub

    Private Sub pGetNodeFromKey(ByVal voContextElement As Engine.Element, ByVal vsVarDefKey As String, ByRef roSourceElement As Engine.Element, ByRef roSourceNode As Engine.VarDefinition, ByVal vbPropertiesOnly As Boolean)
        'Loop through the parents of the current context element
        ' recursively until we find an element with the supplied key
        Dim oParentElements As Engine.Elements
        ' roSourceNode is not reset, so with no context element it keeps whatever the caller
        ' passed in.
        roSourceElement = Nothing
        If voContextElement Is Nothing = False Then
            roSourceNode = voContextElement.Template.VarDefinitions(Engine.enumKeyBy.Key).Item(vsVarDefKey)
            ' Above the starting element only Property definitions count, so a non-property
            ' with the key is passed over there.
            If Not roSourceNode Is Nothing AndAlso vbPropertiesOnly AndAlso roSourceNode.DefType <> enumVarDefType.vdtProperty Then
                roSourceNode = Nothing
            End If

            If roSourceNode Is Nothing Then
                'Check the parents
                oParentElements = voContextElement.ParentElements
                ' At the root with no match, roSourceElement is the root while roSourceNode is
                ' Nothing. Callers must test the node, not the element.
                If Not oParentElements Is Nothing Then
                    pGetNodeFromKey(oParentElements.ParentElement, vsVarDefKey, roSourceElement, roSourceNode, True)
                Else
                    'No parents - this element is it for the key.
                    roSourceElement = voContextElement
                End If
            Else
                roSourceElement = voContextElement
            End If
        End If
    End Sub

    Public Shared Sub RemoveControlAndLoseFocus(ByVal voControl As System.Windows.Forms.Control)
        'Removes the supplied control - but tries to put focus first in the nearest parent
        ' since otherwise we get a crash
        Dim oParentTest As System.Windows.Forms.Control
        Try
            oParentTest = voControl.Parent
        Catch
        End Try
        ' A control with no parent is left in place and nothing is removed.
        If oParentTest Is Nothing Then Exit Sub

        If voControl.ContainsFocus Or voControl.Focused Then
            Dim oPar As System.Windows.Forms.Control = voControl.Parent
            Do Until oPar Is Nothing
                Try
                    ' The first parent whose Focus call does not throw ends the walk. One that
                    ' throws passes the attempt up to its own parent.
                    oPar.Focus()
                Catch ex As Exception
                    Try
                        oPar = oPar.Parent
                    Catch
                    End Try
                    If oPar Is Nothing Then Exit Do
                    Continue Do
                End Try
                Exit Do
            Loop
        End If
        voControl.Parent.Controls.Remove(voControl)
    End Sub

    ''' <summary>
    ''' Schema restrictions take Nothing, not "", to mean "any": an empty string gives Nothing.
    ''' </summary>
    Public Shared Function StringOrNothing(ByVal vsString As String) As String
        If vsString = "" Then Return Nothing
        Return vsString
    End Function

    ''' <summary>
    ''' The Node definitions a template can see, keyed by Key: its own and, with vbIncludeRequired,
    ''' the predefined and parent template properties it requires. voIgnoreVarDef is left out.
    ''' </summary>
    Public Shared Function VarDefsInTemplateScope(ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal voIgnoreVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition, ByVal vbIncludeRequired As Boolean) As Collection
        Dim col As Collection = New Utility().pcolGetAllAvailVarDefs(voTemplate, vbIncludeRequired)
        If voIgnoreVarDef IsNot Nothing AndAlso col.Contains(voIgnoreVarDef.Key) Then col.Remove(voIgnoreVarDef.Key)
        Return col
    End Function

    ''' <summary>
    ''' Char.IsWhiteSpace covers tabs, line breaks and Unicode spaces, so " a b" &amp; vbTab
    ''' &amp; "c" gives "abc". Passing Nothing throws.
    ''' </summary>
    Public Shared Function StripWhiteSpace(ByVal vsString As String) As String
        'Removes all whitespace chracters from the supplied string
        Dim char1 As Char
        Dim ostr As String = ""

        For Each char1 In vsString
            If Not Char.IsWhiteSpace(char1) Then
                ostr = ostr & char1
            End If
        Next
        Return ostr
    End Function


End Class

''' <summary>
''' ToString returns Display, so a ComboBox lists Display while Value carries the object.
''' </summary>
Public Class GenericListItem
    Public Display As String
    Public Value As Object

    Public Sub New(ByVal vsDisplay As String, ByVal voValue As Object)
        Display = vsDisplay
        Value = voValue
    End Sub

    Public Overrides Function ToString() As String
        Return Display
    End Function

End Class
