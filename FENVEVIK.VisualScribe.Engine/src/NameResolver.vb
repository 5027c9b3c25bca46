' Locates the Node a name or key refers to, starting at one Element and widening out through its
' ancestor Elements. The constructor fixes the mode and inputs. fbFind runs the recursive pbFind
' search and captures any exception, and only then do oNode, oParser and fException carry results.
' GetAllNodesInScope separately lists every node visible from an Element, nearest scope first.
Imports System.ComponentModel

''' <summary>Result of an Element.FindNode call.</summary>
<Description("The result of an Element.FindNode call.")> _
Public Class NameResolver
''' <summary>
''' Exactly one of vsName and vsKey must be non-empty or an ApplicationException is raised.
''' voIgnoreNode is compared by reference, so matching that node counts as a miss and the search
''' continues.
''' </summary>
Friend Sub New(ByVal voElement As Element, Optional ByVal vsName As String = "", Optional ByVal vsKey As String = "", Optional ByVal vbAllowNamedOverride As Boolean = True, Optional ByVal voIgnoreNode As Node = Nothing)
    mbByKey = vsKey <> ""
    If vsName = "" AndAlso Not mbByKey Then
        Throw New ApplicationException("No Name or Key supplied")
    End If
    If vsName <> "" AndAlso mbByKey Then
        Throw New ApplicationException("Only Name or Key may be supplied, not both")
    End If
    moElement = voElement
    msName = vsName
    msKey = vsKey
    mbAllowNamedOverride = vbAllowNamedOverride
    moIgnoreNode = voIgnoreNode
End Sub
''' <summary>Gets an exception which, when available, explains why the find was unsuccessful.</summary>
''' <remarks>Only valid and available if fbFind has been called.</remarks>
<Description("Gets an exception which, when available, explains why the find was unsuccessful.")> _
Friend ReadOnly Property fException() As Exception
Get
    fException = moEx
End Get
End Property

''' <summary>
''' After a key match with named override allowed, the resolver switches permanently to name mode
''' with the found variable's name and searches again, keeping the key match if that fails.
''' Exceptions, including a LibNotLoadedException from pbFind, are stored for fException rather than
''' raised, and the result reached before the throw is returned.
''' </summary>
Friend Function fbFind() As Boolean
    Dim pbReturn As Boolean
    Try
        pbReturn = pbFind(moElement, True)
        If pbReturn Then
            If mbByKey Then
                If mbAllowNamedOverride Then
                    msName = moNodeFound.NodeOfVarDef.Name
                    mbByKey = False
                    Dim pvPrev As Node
                    pvPrev = moNodeFound
                    If Not pbFind(moElement, True) Then
                        moNodeFound = pvPrev
                    End If
                End If
            End If
        End If
    Catch ex As Exception
        moEx = ex
    End Try
    fbFind = pbReturn
End Function

<Description("Gets the Node found by the call, or nothing if no node found.")> _
Public Function oNode() As Node
    oNode = moNodeFound
End Function
<Description("Gets the Parser corresponding to the node found.")> _
Public Function oParser() As ParserBaseClass
'---------------------------------------------------------------
' ASSUMPTIONS: Calls to this should ALWAYS return a parser
' (i.e. no Nothing returns from foParser)
'---------------------------------------------------------------
    If moParser Is Nothing Then
        If Not moNodeFound Is Nothing Then
            moParser = moNodeFound.foParser(moNodeFound.DataType)
        End If
    End If
    oParser = moParser
End Function

    Friend Shared Function GetAllNodesInScope(ByVal voContextElement As Element, Optional ByVal voIgnoreNode As VarDefinition = Nothing) As Microsoft.VisualBasic.Collection
'---------------------------------------------------------------
' PURPOSE:  generates and returns a collection of Nodes
' IN SCOPE given the context Element supplied
'---------------------------------------------------------------
Dim pcolNodes As New Microsoft.VisualBasic.Collection
    ' Collection keys are variable names and duplicate adds are swallowed, so the first node under
    ' a name wins: this element's properties, inputs and outputs, then each ancestor's properties
    ' outward. A property X on both this element and its parent yields only this element's node.
    pAddNodes(voContextElement, True, pcolNodes, voIgnoreNode)
    GetAllNodesInScope = pcolNodes
End Function
Private Shared Sub pAddNodes(ByVal voContextElement As Element, ByVal vbIncludeIO As Boolean, ByVal vcolAddTo As Microsoft.VisualBasic.Collection, ByVal voIgnoreNode As VarDefinition)
'---------------------------------------------------------------
' PURPOSE:  recursive routine to add nodes in scope for
' vcol purposes
'---------------------------------------------------------------
    pAddNodesFromSet(voContextElement.Template.Properties, voContextElement, vcolAddTo, voIgnoreNode)
    If vbIncludeIO Then
        pAddNodesFromSet(voContextElement.Template.Inputs, voContextElement, vcolAddTo, voIgnoreNode)
        pAddNodesFromSet(voContextElement.Template.Outputs, voContextElement, vcolAddTo, voIgnoreNode)
    End If
    If voContextElement.ParentElements IsNot Nothing Then
        ' Ancestors add properties only, as vbIncludeIO is False on every recursive call.
        pAddNodes(voContextElement.ParentElements.ParentElement, False, vcolAddTo, voIgnoreNode)
    End If
End Sub
Private Shared Sub pAddNodesFromSet(ByVal voVarDefs As VarDefinitions, ByVal voElement As Element, ByVal vcolAddTo As Microsoft.VisualBasic.Collection, ByVal voIgnoreNode As VarDefinition)
'---------------------------------------------------------------
' PURPOSE:  change wnen vardefs change!
'---------------------------------------------------------------
Dim pvEntry As DictionaryEntry
Dim pvVar As VarDefinition
Dim pvNode As Node
    For Each pvEntry In voVarDefs
        pvVar = pvEntry.Value
        If pvVar IsNot voIgnoreNode Then
            pvNode = voElement.Node(pvVar.Name, pvVar.DefType)
            Try
                vcolAddTo.Add(pvNode, pvVar.Name)
            Catch
            End Try
        End If
    Next
End Sub
''' <summary>
''' Searches one Element, then its parent, with inputs and outputs only at the first level. At the
''' first level key mode looks in all the template's definitions by Key, and above it only in
''' properties; name mode tries properties, inputs, then outputs. Any lookup exception counts as not
''' found.
''' </summary>
Private Function pbFind(ByVal voElement As Element, ByVal vbIncludeIO As Boolean) As Boolean
Dim pvNode As Node
Dim pvReturn As Boolean
Dim pvTemplate As ScriptTemplate
    pvTemplate = voElement.Template
    If mbByKey Then
        Dim pvVD As ScriptTemplate.VarDefinitionRODictionary
        Dim pvVarDef As VarDefinition
        Try
            If vbIncludeIO Then
                pvVD = pvTemplate.VarDefinitions(enumKeyBy.Key)
                pvVarDef = pvVD.Item(msKey)
            Else
                pvVarDef = pvTemplate.Properties.ItemFromKey(msKey)
            End If
            If Not pvVarDef Is Nothing Then
                pvNode = voElement.Node(pvVarDef.Name, pvVarDef.DefType)
                pvReturn = Not (pvNode Is moIgnoreNode)
            End If
        Catch
        End Try
    Else
        Try
            pvNode = voElement.PropertyNode(msName)
            pvReturn = Not (pvNode Is moIgnoreNode)
        Catch
        End Try
        If Not pvReturn And vbIncludeIO Then
            Try
                pvNode = voElement.InputNode(msName)
                pvReturn = Not (pvNode Is moIgnoreNode)
            Catch
            End Try
        End If
        If Not pvReturn And vbIncludeIO Then
            Try
                pvNode = voElement.OutputNode(msName)
                pvReturn = Not (pvNode Is moIgnoreNode)
            Catch
            End Try
        End If
    End If
    ' moNodeFound is set only by the level that matched; outer levels just pass the True back.
    If Not pvReturn Then
        If Not voElement.ParentElements Is Nothing Then
            pvReturn = pbFind(voElement.ParentElements.ParentElement, False)
        End If
        If Not pvReturn Then
            'OK that's in local and parent template scope,
            'what if it's in the core library? So check that out
            Dim pvRP As RequiredItems
            ' This runs at each level that misses and always reads moElement's RequiredItems.
            ' Fetching each predefined property lets a LibNotLoadedException escape to fbFind
            ' while a BadReferenceException is ignored; pvReturn is unchanged.
            pvRP = moElement.Template.RequiredItems
            Dim pvProp As VarDefinition
            Dim pvLIB1 As BadReferenceException
            Dim pvLIB2 As LibNotLoadedException
            Dim lpCtr As Integer
            For lpCtr = 1 To pvRP.PredefinedPropertyCount
                Try
                    pvProp = pvRP.PredefinedPropertyItem(lpCtr)
                Catch pvLIB1
                    'cant do anything about this, no relevant log or Document
                    'to send it to - something will notice the error in property
                    'synchronisation, though.
                Catch pvLIB2
                    'ah this we throw on as this is important!
                    Throw pvLIB2
                End Try
            Next
            pvRP = Nothing
        End If
    Else
        moNodeFound = pvNode
    End If
    pbFind = pvReturn
End Function
''' <summary>
''' Cleared by fbFind when a key match is repeated by name.
''' </summary>
Private mbByKey As Boolean
Private mbAllowNamedOverride As Boolean
Private moEx As Exception
Private msName As String
Private msKey As String
Private moElement As Element
Private moParser As ParserBaseClass
Private moNodeFound As Node
Private moIgnoreNode As Node
End Class
