' Builds the nested drop-down completion menu for the script editor from engine variable
' definitions. Both IntellisenseMenu overloads start from the default built-ins: IF, RAISEERROR,
' WARNING, and ME with the functions of clsParserMe. They then add each definition in template
' scope through pBuildNodes, which attaches NODE entries and the function names of the parser for
' that definition's data type. pAddToSubItems splits dotted names into nested menu levels. The
' element path recurses up through parent elements with properties only. The template path also
' adds required predefined properties and one entry for each parent template.
Imports FENVEVIK.VisualScribe.Engine
Imports IxreVio.ScriptEditor
Imports System.Windows.Forms
Imports System.Collections
Public Class Intellisense


    ''' <summary>
    ''' Fills the default menu for the element's template, then adds the element's definitions and
    ''' its parents' properties. The filled menu object is what gets returned.
    ''' </summary>
    Public Shared Function IntellisenseMenu(ByVal voElement As Element) As DropDownItems
        Dim oMenu As DropDownItems
        Dim colTypesDone As Collection

        oMenu = poGetItems(voElement.Template())

        colTypesDone = New Collection
        ' False admits every kind of definition at this top level. Recursion into parent elements
        ' passes True, so the parents contribute properties only.
        IntellisenseMenu = poIntellisenseMenuForElement(voElement, oMenu, colTypesDone, False)
    End Function

    ''' <summary>
    ''' Returns the texts of the top-level built-in items (IF, RAISEERROR, WARNING, ME). Only the
    ''' top level is scanned, so the function names under ME are not included.
    ''' </summary>
    Public Shared Function colBuiltIns(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As BuiltInFunctions
        Dim oBIFs As BuiltInFunctions

        Dim oMenu As DropDownItems
        Dim oItem As DropDownItem
        Dim nPos As Integer
        oMenu = poGetDefaultItems(voContextTemplate)

        oBIFs = New BuiltInFunctions

        ' The menu collection is 0-based.
        For nPos = 0 To oMenu.Count() - 1
            oItem = oMenu.Item(nPos)
            If oItem.nItemType = DropDownType.ddtBuiltInItem Then
                Try
                    ' A failing Add, such as a duplicate name, is swallowed, so one bad entry does
                    ' not stop the rest of the loop.
                    Call oBIFs.Add(oItem.sText)
                Catch
                End Try
            End If
        Next

        Return oBIFs
    End Function

    Public Shared Function IntellisenseMenu(ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate) As DropDownItems
        Dim oMenu As DropDownItems
        Dim colTypesDone As Collection
        oMenu = poGetItems(voTemplate)

        colTypesDone = New Collection
        ' False here lets the template builder add required items and parent templates, which
        ' nested calls skip.
        IntellisenseMenu = poIntellisenseMenuForTemplate(voTemplate, oMenu, colTypesDone, False)
        'Provide for the standard build in functions AND  Globals for Template; Element (Node. properties); and Required Template items
    End Function

    'Provide for the standard build in functions AND  Globals for Template
    Private Shared Function poGetDefaultItems(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As DropDownItems
        ' A new collection is built on every call, so each caller can append to its own menu
        ' without affecting other menus.
        Dim oLocal As DropDownItems
        oLocal = New DropDownItems


        oLocal.Add(New DropDownItem("IF", , DropDownType.ddtBuiltInItem))
        oLocal.Add(New DropDownItem("RAISEERROR", , DropDownType.ddtBuiltInItem))
        oLocal.Add(New DropDownItem("WARNING", , DropDownType.ddtBuiltInItem))

        'Called only by Template that includes (ME)
        Dim ME_MenuItem As New DropDownItem("ME", , DropDownType.ddtBuiltInItem)
        Dim ME_SubItems As New DropDownItems()
        ' The ME submenu lists the function names that clsParserMe reports for the context
        ' template. A Nothing template is passed to the parser as is.
        pAddFunctions(ME_SubItems, New clsParserMe, voContextTemplate)
        ME_MenuItem.SubItems = ME_SubItems
        oLocal.Add(ME_MenuItem)

        Return oLocal

    End Function

    ''' <summary>
    ''' Returns a fresh default menu for the template, which the element and template builders then
    ''' append to.
    ''' </summary>
    Private Shared Function poGetItems(ByVal voTemplate As ScriptTemplate, Optional ByVal vnType As DropDownType = Nothing) As DropDownItems

        Dim oLocal As DropDownItems

        oLocal = poGetDefaultItems(voTemplate)

        Return oLocal

    End Function

    ''' <summary>
    ''' Adds the definitions in the element template's scope to voMenu in place. It then repeats for
    ''' the parent element, one level at a time, until ParentElements returns Nothing.
    ''' </summary>
    Private Shared Function poIntellisenseMenuForElement(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal voMenu As DropDownItems, ByVal vcolTypesDone As Collection, ByVal vbPropertiesOnly As Boolean) As DropDownItems
        Dim colDefs As Collection
        Dim nPos As Integer

        colDefs = Utility.VarDefsInTemplateScope(voElement.Template, Nothing, False)

        For nPos = 1 To colDefs.Count()
            Dim oDef As FENVEVIK.VisualScribe.Engine.VarDefinition
            oDef = colDefs(nPos)
            ' Example: with vbPropertiesOnly True and a vdtInput definition, the test is False Or
            ' False, so the definition is skipped. With vbPropertiesOnly False, every definition
            ' passes.
            If Not vbPropertiesOnly Or oDef.DefType = enumVarDefType.vdtProperty Then
                ' The element is passed so that pBuildNodes can use the data type of the element's
                ' actual node rather than the declared one.
                pBuildNodes(oDef, voMenu, vcolTypesDone, voElement)
            End If
        Next

        If Not voElement.ParentElements() Is Nothing Then
            'Add in parent node properties
            'Each Element connected to this node inherits the Node properties, so right now, we load them all in the current menu
            Dim oParElem As FENVEVIK.VisualScribe.Engine.Element  'parent element

            oParElem = voElement.ParentElements.ParentElement
            ' The return value is ignored because the call fills voMenu in place.
            Call poIntellisenseMenuForElement(oParElem, voMenu, vcolTypesDone, True)
        End If

        Return voMenu
    End Function
    ''' <summary>
    ''' Adds the template's scoped definitions. At the top level only, it also adds required
    ''' predefined properties and parent templates.
    ''' </summary>
    Private Shared Function poIntellisenseMenuForTemplate(ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate, ByVal voMenu As DropDownItems, ByVal vcolTypesDone As Collection, ByVal vbPropertiesOnly As Boolean) As DropDownItems
        Dim colDefs As Collection
        Dim nPos As Integer
        Dim oDef As VarDefinition

        colDefs = Utility.VarDefsInTemplateScope(voTemplate, Nothing, False)

        For nPos = 1 To colDefs.Count()
            oDef = colDefs(nPos)
            If Not vbPropertiesOnly Or oDef.DefType = enumVarDefType.vdtProperty Then
                pBuildNodes(oDef, voMenu, vcolTypesDone)
            End If
        Next

        Dim oPar As FENVEVIK.VisualScribe.Engine.ScriptTemplate
        Dim oItem As DropDownItem
        If Not vbPropertiesOnly Then  'The "If Not" avoids layered "RequiredTemplates." dropdown menu items
            'These are complex types (but not arrays) that are auto inserted into final script
            Dim oRI As FENVEVIK.VisualScribe.Engine.RequiredItems
            oRI = voTemplate.RequiredItems
            ' Predefined properties are read with 1-based indexes. An index that throws, or that
            ' yields Nothing, is skipped.
            For nPos = 1 To oRI.PredefinedPropertyCount
                oDef = Nothing
                Try
                    oDef = oRI.PredefinedPropertyItem(nPos)
                Catch
                End Try
                If Not oDef Is Nothing Then
                    pBuildNodes(oDef, voMenu, vcolTypesDone)
                End If
            Next
            Dim oEnum As System.Collections.IDictionaryEnumerator
            Dim oEntry As DictionaryEntry

            'Add in parent Templates too (merged required templates)
            '************************************************************
            'WARNING POSSIBLE LOOPING
            '************************************************************

            oEnum = CType(oRI.ParentTemplates(), System.Collections.DictionaryBase).GetEnumerator()
            ' Each parent template's properties are merged into the flat menu. A separate item,
            ' named by the dictionary key, then gets the RequiredTemplateParser functions as its
            ' sub-items.
            While oEnum.MoveNext()
                oEntry = CType(oEnum.Current(), DictionaryEntry)
                oPar = CType(oEntry.Value, FENVEVIK.VisualScribe.Engine.ScriptTemplate)
                If Not oPar Is Nothing Then
                    ' Passing True makes the nested call skip this required-items block, so
                    ' parents of parent templates are not expanded from here.
                    Call poIntellisenseMenuForTemplate(oPar, voMenu, vcolTypesDone, True)
                    oItem = New DropDownItem(CType(oEntry.Key, String))
                    voMenu.Add(oItem)
                    oItem.SubItems = New DropDownItems()
                    'For Required functions which are not accessible to the user
                    pAddFunctions(oItem.SubItems, New Engine.RequiredTemplateParser, voTemplate)
                End If
            End While

            oRI = Nothing
        End If
        Return voMenu
    End Function


    'New version (VS 1.1)
    Private Shared Sub pBuildNodes(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition, ByVal voItems As DropDownItems, ByVal vcolSubLists As Collection, Optional ByVal voForElement As FENVEVIK.VisualScribe.Engine.Element = Nothing)
        Dim oItem As DropDownItem
        Dim nPos As Integer
        Dim oParser As FENVEVIK.VisualScribe.Engine.ParserBaseClass

        Dim sDataType As String
        Dim oTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate
        Dim oNR As FENVEVIK.VisualScribe.Engine.NameResolver
        Dim oNode As FENVEVIK.VisualScribe.Engine.Node
        sDataType = ""
        ' Without an element, the declared DataType and the definition's own template are used.
        ' With an element, the type of the node found by the definition's name wins. It falls back
        ' to the declared type when FindNode returns Nothing or throws.
        If voForElement Is Nothing Then
            sDataType = voVarDef.DataType
            oTemplate = voVarDef.VarDefinitions.Template
        Else
            oTemplate = voForElement.Template
            Try
                oNR = voForElement.FindNode(voVarDef.Name)
                If Not oNR Is Nothing Then
                    oNode = oNR.oNode()
                End If
            Catch
            End Try
            If oNode Is Nothing Then
                sDataType = voVarDef.DataType
            Else
                sDataType = oNode.DataType()
            End If
        End If

        oItem = New DropDownItem
        oItem.sText = voVarDef.Name
        Try
            ' Adding a name that is already present raises ArgumentException, which is ignored, so
            ' a repeated name does not abort the build.
            voItems.Add(oItem)
        Catch ex As ArgumentException
            'Probably already in collection, do nothing
        End Try

        ' The parser is looked up by data type through the document's Finder, reached from the
        ' definition's template rather than oTemplate.
        oParser = voVarDef.VarDefinitions.Template().Templates().Library.Document.Finder(FENVEVIK.VisualScribe.Engine.FindObjectType.fotParser, sDataType)

        Dim oSubItems As DropDownItems
        oSubItems = Nothing 'Default if not yet defined in collection

        Try
            ' The key is the data type followed by CStr of the property test. For example, an
            ' Integer property gives "IntegerTrue" and an Integer input gives "IntegerFalse". A
            ' missing key throws, and the catch leaves oSubItems as Nothing.
            oSubItems = vcolSubLists(sDataType & CStr(voVarDef.DefType = enumVarDefType.vdtProperty))
        Catch
        End Try

        If Not oSubItems Is Nothing Then
            ' A collection found under the key is attached by reference as this item's submenu,
            ' and no entries are built.
            oItem.SubItems = oSubItems  'Already defined, point to it as a subitem and we are through
            Exit Sub
        End If
        nPos = 1
        'Create and insert subitems
        oSubItems = New DropDownItems
        oItem.SubItems = oSubItems
        ' Each dotted path becomes nested levels. For example, NODE.SOURCE.NAME produces NODE,
        ' then SOURCE, then NAME, all sharing the single NODE item.
        pAddToSubItems(oSubItems, "NODE.DATATYPE")  'For arrays (May never be used with non-array defs)
        pAddToSubItems(oSubItems, "NODE.NAME")
        pAddToSubItems(oSubItems, "NODE.DESCRIPTION")
        ' Source entries are offered only for input definitions.
        If voVarDef.DefType = enumVarDefType.vdtInput Then
            pAddToSubItems(oSubItems, "NODE.ISCONNECTED")
            pAddToSubItems(oSubItems, "NODE.SOURCE.NAME")
            pAddToSubItems(oSubItems, "NODE.SOURCE.DATATYPE")
            pAddToSubItems(oSubItems, "NODE.SOURCE.DESCRIPTION")
        End If

        ' Function entries are added only when a data type is known and the Finder returned a
        ' parser for it.
        If sDataType <> "" Then
            If Not oParser Is Nothing Then
                pAddFunctions(oSubItems, oParser, oTemplate)
            End If
        End If

    End Sub


    Private Shared Sub pAddFunctions(ByVal voSubItems As DropDownItems, ByVal voParser As FENVEVIK.VisualScribe.Engine.ParserBaseClass, Optional ByVal voContextTemplate As ScriptTemplate = Nothing)
        Dim nPos As Integer
        Dim colList As Collection

        ' The parser returns its function list for the context template. Nothing means there is
        ' nothing to add.
        colList = voParser.FunctionName(voContextTemplate)
        If colList Is Nothing Then
            Exit Sub
        End If
        For nPos = 1 To colList.Count()
            Dim oFunc As FENVEVIK.VisualScribe.Engine.ParserFunction
            oFunc = CType(colList(nPos), FENVEVIK.VisualScribe.Engine.ParserFunction)
            pAddToSubItems(voSubItems, oFunc.Name)
        Next

    End Sub


    ''' <summary>
    ''' Splits at the first dot, finds or creates the item for the head, then recurses on the rest.
    ''' For "NODE.SOURCE.NAME", nPos is 5, the head is "NODE" and the rest is "SOURCE.NAME", which
    ''' then splits into "SOURCE" and "NAME".
    ''' </summary>
    Private Shared Sub pAddToSubItems(ByVal voSubItems As DropDownItems, ByVal vsName As String)
        Dim nPos As Integer
        Dim oSubItem As DropDownItem

        nPos = InStr(vsName, ".")
        Dim sSmall As String

        If nPos > 0 Then
            sSmall = Left(vsName, nPos - 1)
        Else
            sSmall = vsName
        End If
        Try
            ' A lookup that throws for an unknown key is treated as missing, so a new item is
            ' created below.
            oSubItem = voSubItems.Item(sSmall)
        Catch
        End Try
        If oSubItem Is Nothing Then
            oSubItem = New DropDownItem
            oSubItem.sText = sSmall
            voSubItems.Add(oSubItem)
        End If
        If nPos > 0 Then
            ' A trailing dot, such as "A.", gives nPos equal to Len, so only "A" is added and
            ' there is no recursion.
            If nPos < Len(vsName) Then
                If oSubItem.SubItems Is Nothing Then
                    oSubItem.SubItems = New DropDownItems
                End If
                pAddToSubItems(oSubItem.SubItems, Mid(vsName, nPos + 1))
            End If
        End If
    End Sub
End Class
