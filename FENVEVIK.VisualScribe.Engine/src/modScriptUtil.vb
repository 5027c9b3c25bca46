Option Compare Text
Option Explicit On

Friend Module modScriptUtil

Public Const ROOT_ITEMPLATE = "_Root"

Public Const SCRIPT_ROOT_NODE = "SCRIPTLIBRARY"


''' <summary>
''' Only VarDefinitionLinked properties can be removed. Other root properties are never touched.
''' Matching against vcolReqProps is by Key in both directions.
''' </summary>
Public Sub SynchroniseRootProperties(ByVal voRootElement As Element, ByVal vcolReqProps As Microsoft.VisualBasic.Collection, ByVal vbShowWarnings As Boolean)
'---------------------------------------------------------------
' PURPOSE:  Updates the _Root Properties automatically to retian
' sync with whats required / not required.
' ACCEPTS: Properties required
' RETURNS: Nothing
' EFFECTS: Root element deffo gets some properties added / deleted
'---------------------------------------------------------------
Dim pvVarDef As VarDefinition
Dim i As Integer
Dim pvPropCurrent As VarDefinition
Dim pvError As String

    With voRootElement.Template
        'check that the current ones are OK, else remove them
        i = 1
        ' i advances only when the current item stays, because a removal shifts the next item into
        ' index i. It also advances when a removal fails, so the loop cannot retry the same item
        ' forever.
        Do While i <= .Properties.Count
            pvPropCurrent = .Properties.Item(i)
            If TypeOf pvPropCurrent Is VarDefinitionLinked Then
                Try
                    pvError = ""
                    ' Collection.Item throws on an unknown key. That throw is how "not required"
                    ' is detected.
                    pvVarDef = vcolReqProps.Item(pvPropCurrent.Key)
                    i = i + 1
                Catch
                    'not required, so remove it
                    If vbShowWarnings Then
                        pvError = "Project Property '" & pvPropCurrent.Name _
                            & "' is not required and was automatically removed"
                    End If
                    Try
                        .Properties.fRemove(pvPropCurrent.Name, False)
                        If vbShowWarnings Then voRootElement.Document.fMessage(pvError, Document.DocMessageType.dmtWarning)
                    Catch ex As Exception
                        i = i + 1
                        voRootElement.Document.fMessage("Error auto-removing property '" & pvPropCurrent.Name & "' : " & ex.Message, Document.DocMessageType.dmtError)
                    End Try
                End Try
            Else
                i = i + 1
            End If
        Loop
        'and add any that are needed
        For Each pvVarDef In vcolReqProps
            Try
                ' Reset first, so a failed ItemFromKey leaves Nothing rather than the previous
                ' iteration's property.
                pvPropCurrent = Nothing
                pvPropCurrent = .Properties.ItemFromKey(pvVarDef.Key)
            Catch
            End Try
            If pvPropCurrent Is Nothing Then
                Try
                    .Properties.fAddLinkedDef(pvVarDef)
                    If vbShowWarnings Then
                        voRootElement.Document.fMessage("Project Property '" & pvVarDef.Name & "' automatically added", Document.DocMessageType.dmtInfo)
                    End If
                Catch ex As AlreadyInCollectionException
                    If vbShowWarnings Then
                        voRootElement.Document.fMessage("Required Project Property '" & pvVarDef.Name & "' could not be created - a different property with the same name already exists", Document.DocMessageType.dmtWarning)
                    End If
                End Try
            End If
        Next
    End With
End Sub

''' <summary>
''' The result is keyed by VarDefinition.Key, and the first occurrence wins. Templates come first,
''' then loaded libraries, then the internal library last, so its entries never displace an earlier
''' one with the same key. Items that fail to read are skipped.
''' </summary>
Public Function colRequiredProperties(ByVal vcolTemplates As Microsoft.VisualBasic.Collection, ByVal voLibaries As Libraries) As Microsoft.VisualBasic.Collection
'---------------------------------------------------------------
' PURPOSE:  Super quick lookup to allow
' the required properties to be defined -
' suitable mainly for the Create code Stubs
' ASSUMPTIONS: We're inclueding inheritance here - i.e. the
' prop is required here or needed to inherit
'---------------------------------------------------------------
Dim lpCtr As Integer
Dim pvProp As VarDefinition
Dim pvRP As RequiredItems
Dim pcolTemp As New Microsoft.VisualBasic.Collection
Dim pvTemplate As ScriptTemplate
Dim pvLib As Library

    'loop each template gather in the required properties for
    'those functions. note that these cant be moved at the moment
    'so no need to update these collections
    For Each pvTemplate In vcolTemplates
        pvRP = pvTemplate.RequiredItems
        For lpCtr = 1 To pvRP.PredefinedPropertyCount
            Try
                pvProp = pvRP.PredefinedPropertyItem(lpCtr)
                Try
                    pcolTemp.Add(pvProp, pvProp.Key)
                Catch
                End Try
            Catch
                'not sure why it failed really
            End Try
        Next
        pvRP = Nothing
    Next
    For lpCtr = 1 To voLibaries.Count
        pvLib = voLibaries.Item(lpCtr)
        'nb this call nb ALSO adds the ones already in the col
        'if they arent there, else they r not included as is normal colls
        pAddPredefProjPropertiesForLib(pcolTemp, pvLib)
    Next
    pAddPredefProjPropertiesForLib(pcolTemp, voLibaries.InternalLibrary)
    colRequiredProperties = pcolTemp
End Function
Private Sub pAddPredefProjPropertiesForLib(ByVal vcolProps As Microsoft.VisualBasic.Collection, ByVal voLib As Library)
Dim i As Integer
Dim pvVarDef As VarDefinition

    ' Only definitions marked AutoLoadOnLibraryLoad are collected. Duplicate keys are dropped
    ' silently.
    For i = 1 To voLib.PreDefinedProjectProperties.Count
        Try
            pvVarDef = voLib.PreDefinedProjectProperties.Item(i)
            If pvVarDef.AutoLoadOnLibraryLoad Then
                Try
                    vcolProps.Add(pvVarDef, pvVarDef.Key)
                Catch
                End Try
            End If
        Catch
            'cant think of what is happening if we get here!
            'possibly a consistency error.
        End Try
    Next
End Sub
''' <summary>
''' Each template appears once, keyed by Key, in the order first met during a depth-first walk from
''' the document element.
''' </summary>
Public Function colUsedTemplates(ByVal voDoc As Document, Optional ByVal voExcludingElement As Element = Nothing) As Microsoft.VisualBasic.Collection
'---------------------------------------------------------------
' PURPOSE:  returns the current templates used in the script
'---------------------------------------------------------------
Dim pcolUsed As New Microsoft.VisualBasic.Collection
    pGetUsedTemplates(pcolUsed, voDoc.DocumentElement, voExcludingElement)
    colUsedTemplates = pcolUsed
End Function
Private Sub pGetUsedTemplates(ByVal vcolUsed As Microsoft.VisualBasic.Collection, ByVal voElement As Element, ByVal voExcludingElement As Element)
'---------------------------------------------------------------
' PURPOSE:  recursive call is just easiest
'---------------------------------------------------------------
Dim pvTempl As ScriptTemplate
Dim colSE As Microsoft.VisualBasic.Collection
Dim oSET As SubElementsItem
Dim pvSEs As Elements
Dim i As Integer

    pvTempl = voElement.Template
    ' The excluded element's whole subtree is skipped. A template used only inside it is therefore
    ' left out.
    If voElement IsNot voExcludingElement Then
        Try
            vcolUsed.Add(pvTempl, pvTempl.Key)
        Catch
            'was already there
        End Try
        ' Only containers are descended into. Sub-element keys with no Elements are skipped.
        If pvTempl.fTemplate().IsContainer Then
            colSE = pvTempl.fTemplate().SubElementsList(voElement)
            For Each oSET In colSE
                pvSEs = voElement.SubElements(oSET.Key)
                If Not pvSEs Is Nothing Then
                    For i = 1 To pvSEs.Count
                        pGetUsedTemplates(vcolUsed, pvSEs.Item(i), voExcludingElement)
                    Next
                End If
            Next
        End If
    End If
End Sub
End Module
