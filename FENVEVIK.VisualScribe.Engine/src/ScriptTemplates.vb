Imports System.ComponentModel
Imports System.Xml

''' <summary>
''' Maintains a collection of Script Template objects.
''' </summary>
''' <remarks></remarks>
<Description("Maintains a collection of Script Template objects.")> Public Class ScriptTemplates
    ''' <summary>
    ''' Holds the loaded templates keyed by each template's Key attribute. fReload replaces this
    ''' instance, so callers must not hold on to it.
    ''' </summary>
    Private mcolT As clsCollection
    Private moXML As XmlNode
    Private moLib As Library
    ''' <summary>
    ''' When True, every change made through this collection (Add, CopyTemplate, MoveFrom, Remove)
    ''' raises an error in pCheckLock. Reads are unaffected.
    ''' </summary>
    Private mbLockTemplates As Boolean = False
    ''' <summary>
    ''' False when at least one SCRIPTTEMPLATE node failed to load. The templates that did load are
    ''' still in the collection.
    ''' </summary>
    Private mbLoadedSucessfully As Boolean
    <Description("Fired when the Script Templates collection is reloaded.")> _
    Public Event Reloaded(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Returns the Library to which this Script Template collection belongs.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Library to which this Script Template collection belongs.")> _
    Public Function Library() As Library
        Return moLib
    End Function

    Friend WriteOnly Property fLockTemplates() As Boolean
        Set(ByVal Value As Boolean)
            mbLockTemplates = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the number of Script Templates in the collection.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the number of Script Templates in the collection.")> Public Function Count() As Short
        Return mcolT.Count
    End Function
    ''' <summary>
    ''' Raises an error if this class has been "lockeddown" and no longer accepts changes.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pCheckLock()
        ' Each changing entry point calls this before it touches the XML, so a locked set is left
        ' unchanged.
        If mbLockTemplates Then
            Err.Raise(&H80040000, , "Unable to alter this set of Templates.")
        End If
    End Sub
    ''' <summary>
    ''' Creates a new template based on the supplied template
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Creates a new template based on the supplied template")> _
    Public Function CopyTemplate(<Description("The script template that forms the basis of the new template.")> ByVal voSourceTemplate As ScriptTemplate) As ScriptTemplate
        Return poCopyFrom(voSourceTemplate, True)
    End Function
    ''' <summary>
    ''' Handles the Copying or Moving of a ScriptTemplate.  If vbCOpy is true, a copy will result, otherwise a Move.
    ''' </summary>
    ''' <param name="voSourceTemplate"></param>
    ''' <param name="vbCopy"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function poCopyFrom(ByVal voSourceTemplate As ScriptTemplate, ByVal vbCopy As Boolean) As ScriptTemplate
        Dim voNode As XmlNode, voImportedNode As XmlNode
        Dim vat As ScriptTemplate
        Dim vsGUID As String, vsName As String
        Dim vnVarDefNum As Integer

        pCheckLock()
        ' Checked before any XML is imported, so incompatible maps leave both libraries unchanged.
        If voSourceTemplate.Templates.Library.OutputMap.Signature <> Me.Library.OutputMap.Signature Then
            Throw New ApplicationException("Unable to create new Script Template from supplied Script Templat - Output Maps are incompatible")
        End If
        If Not vbCopy Then
            ' Refused here because Remove on the source throws for a referenced template, which
            ' would happen only after the copy had been added.
            If voSourceTemplate.IsReferenced Then
                Throw New ApplicationException("The Script Template '" & voSourceTemplate.Name & "' is being referenced and cannot be moved")
            End If
        End If

        ' Read once. It decides both the name-clash check below and which property-library call
        ' follows the add.
        Dim vbSourceIsInternal As Boolean = voSourceTemplate.Templates.Library.IsInternalLibrary

        ''Get the VarDefinitions from the Predefined Project Properties.
        ''If they already exist in the destionation Library then they must contain
        ''the same definition, else throw an error.
        If vbSourceIsInternal Then
            Dim voVarDef As VarDefinition
            Dim voLibraryVardef As VarDefinition
            Dim vnCount As Integer
            For vnCount = 1 To voSourceTemplate.RequiredItems.PredefinedPropertyCount
                voVarDef = Nothing
                ' A property item that cannot be fetched is skipped rather than failing the copy.
                Try
                    voVarDef = voSourceTemplate.RequiredItems.PredefinedPropertyItem(vnCount)
                Catch
                End Try
                If Not voVarDef Is Nothing Then
                    ' Only properties defined by the source library itself are checked.
                    If voVarDef.VarDefinitions.Template.Templates.Library Is voSourceTemplate.Templates.Library Then
                        voLibraryVardef = Me.Library.PreDefinedProjectProperties.Item(voVarDef.Name)
                        If Not voLibraryVardef Is Nothing Then
                            ' The same name with the same Key is the same property and is allowed.
                            ' Only a different Key under that name is a clash.
                            If voLibraryVardef.Key <> voVarDef.Key Then
                                Throw New System.Data.DuplicateNameException( _
                                    "Unable to Copy / Move Script Template - A Project Property already exists in the " & _
                                    "destination library with the same name ('" & voVarDef.Name & "').  If you wish " & _
                                    "to Copy / Move the Script Template(s) to the destination library, then you must " & _
                                    "first rename the conflicting Project Property in either the Source or Destination " & _
                                    "libraries.")
                            End If
                        End If
                    End If
                End If
            Next
        End If

        voNode = voSourceTemplate.foXML
        ' A deep import clones the source node into this document and never changes the source
        ' XML. A move therefore removes the source separately.
        voImportedNode = moXML.OwnerDocument.ImportNode(voNode, True)
        If vbCopy Then
            ' The copy needs a new Key so it can exist alongside its source.
            vsGUID = Utility.GetGUID()
            modXML.SetAttribute(voImportedNode, "Key", vsGUID)

            ''When copying a Script Template we want to adjust the name so that it does not
            ''conflict with an existing Script Template name in the destination library.  The
            ''algorithm is to find the next available Name in this format 
            ''"Copy of " & <Template Name>, "Copy(1) of " & <Template Name>, 
            ''"Copy(2) of " & <Template Name>, etc.
            Dim voTestNames As New Collection
            ' Collection.Add throws on a repeated key, so duplicate template names are swallowed.
            ' Collection keys also compare without regard to case.
            For vnVarDefNum = 1 To mcolT.Count
                vat = mcolT(vnVarDefNum)
                Try
                    voTestNames.Add(vat.Name, vat.Name)
                Catch
                End Try
            Next vnVarDefNum

            ' Produces "Copy of X", then "Copy (2) of X", "Copy (3) of X" and so on. No "(1)" form
            ' is ever produced.
            vnVarDefNum = 1
            Do While True
                vsName = "Copy " & _
                            IIf(vnVarDefNum = 1, "", "(" & vnVarDefNum.ToString & ") ") & _
                            "of " & voSourceTemplate.Name
                Try
                    Dim s As String
                    ' Item throws for an unknown key, so reaching the Catch means vsName is free.
                    s = voTestNames.Item(vsName)
                    vnVarDefNum = vnVarDefNum + 1
                Catch
                    Exit Do
                End Try
            Loop
        Else
            ' A move keeps the Key and the Name. Only a Key clash is rejected; a duplicate name is
            ' allowed.
            vsGUID = voSourceTemplate.Key
            vsName = voSourceTemplate.Name
            ''Ensure there is no GUID clash
            Dim voTestAT As ScriptTemplate = Me.Item(vsGUID)
            If Not voTestAT Is Nothing Then
                Throw New ApplicationException("A Script Template with the same unique identifier already exists")
            End If
        End If

        ' The node is appended before the template object exists. Any failure below is rolled back
        ' by pCleanUpAdd, which removes the node, the collection entry and the Finder entry.
        moXML.AppendChild(voImportedNode)
        Try
            vat = New ScriptTemplate(voImportedNode, Me)
            ' Set after construction because the imported node still carries the source's name.
            If vat.Name <> vsName Then vat.Name = vsName
            mcolT.Add(vat, vsGUID)
            If IncludeTemplatesInFinder() Then
                moLib.Document.Finder.fAdd(FindObjectType.fotScriptTemplate, vsGUID, vat)
            End If

            If vbSourceIsInternal Then
                vat.RequiredItems.fbCopyDefaultPropertyLibs(voSourceTemplate.Templates.Library)
            Else
                vat.RequiredItems.fbExplicityNamePropertyLibs(voSourceTemplate.Templates.Library, True)
            End If

            poCopyFrom = vat

        Catch ex As Exception
            If Not voImportedNode Is Nothing Then
                pCleanUpAdd(voImportedNode, vsGUID)
            End If
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Moves the specified Script Template into this collection of Script Templates.
    ''' </summary>
    ''' <param name="voSourceTemplate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Moves the specified Script Template into this collection of Script Templates.")> _
    Public Function MoveFrom(<Description("The script template to be moved.")> ByVal voSourceTemplate As ScriptTemplate) As ScriptTemplate
        If voSourceTemplate.Templates Is Me Then
            Throw New InvalidOperationException("Unable to move Script Template - source and destination are the same")
        End If

        ' The copy is made first and the source removed afterwards. If the removal fails, the new
        ' copy is removed again, errors from that rollback are ignored, and the original error is
        ' rethrown.
        Dim vatNew As ScriptTemplate = poCopyFrom(voSourceTemplate, False)
        Try
            voSourceTemplate.Templates.Remove(voSourceTemplate.Key)
            Return vatNew
        Catch ex As Exception
            Try
                Me.Remove(vatNew.Key)
            Catch ex2 As Exception
            End Try
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Creates a new script Template.
    ''' </summary>
    ''' <param name="vsType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Creates a new script Template.")> _
    Public Function Add(<Description("The Script Template Type.")> ByVal vsType As String) As ScriptTemplate
        Dim voXML As XmlNode
        Dim vsGUID As String
        Dim vat As ScriptTemplate

        pCheckLock()
        Try
            ' The "_Root" type always gets the fixed key "." and skips the output map check. Every
            ' other type gets a new GUID.
            If vsType = "_Root" Then
                vsGUID = "."
            Else
                vsGUID = Utility.GetGUID()
                ' Validated before any node is created, so an invalid map adds nothing.
                moLib.OutputMap.fCheckMapValid()
            End If
            voXML = modXML.AddNode(moXML, "SCRIPTTEMPLATE")
            modXML.SetAttribute(voXML, "Key", vsGUID)
            modXML.SetAttribute(voXML, "Type", vsType)
            vat = New ScriptTemplate(voXML, Me)
            mcolT.Add(vat, vsGUID)
            If IncludeTemplatesInFinder() Then moLib.Document.Finder.fAdd(FindObjectType.fotScriptTemplate, vsGUID, vat)
            Add = vat
        Catch ex As Exception
            If Not voXML Is Nothing Then
                pCleanUpAdd(voXML, vsGUID)
            End If
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' InternalScriptTemplates overrides this to return False, so its templates are never
    ''' registered in the Finder.
    ''' </summary>
    Protected Overridable Function IncludeTemplatesInFinder() As Boolean
        Return True
    End Function

    Private Sub pCleanUpAdd(ByVal voAddedNode As XmlNode, ByVal vsGUID As String)
        ' When an add fails, some of these steps may not have happened yet. Each step is therefore
        ' best-effort, and its errors are ignored.
        On Error Resume Next
        voAddedNode.ParentNode.RemoveChild(voAddedNode)
        mcolT.Remove(vsGUID)
        If IncludeTemplatesInFinder() Then moLib.Document.Finder.fRemove(FindObjectType.fotScriptTemplate, vsGUID)
    End Sub
    ''' <summary>
    ''' Deletes the specified Template from the collection.
    ''' </summary>
    ''' <param name="vvKey"></param>
    ''' <remarks></remarks>
    <Description("Deletes the specified Template from the collection.")> _
    Public Sub Remove(<Description("The (1-based) index or Script Template key.")> ByVal vvKey As Object)
        pCheckLock()
        Dim at As ScriptTemplate
        Dim voXML As System.Xml.XmlNode
        ' vvKey may be a 1-based index or a Key. If nothing is returned, Remove does nothing.
        at = mcolT(vvKey)
        If Not at Is Nothing Then
            If at.IsReferenced Then
                Throw New ReferencedException("Unable to Remove Template - An Element within the project is referencing this Template")
            End If
            ' Called while the node is still attached to the XML.
            at.fBeforeDelete()
            voXML = at.foXML
            If Not voXML Is Nothing Then
                voXML.ParentNode.RemoveChild(voXML)
            End If
            mcolT.Remove(vvKey)
            ''This is necessary when deleting the Template as it ensures that any internal
            ''Libraries that overide this Template get updated in the finder
            If IncludeTemplatesInFinder() Then moLib.Document.Libraries.fPopulateTemplatesFinder()
        End If
    End Sub
    ''' <summary>
    ''' Returns the specified Script Template.
    ''' </summary>
    ''' <param name="vvKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the specified Script Template.")> Public Function Item(<Description("The (1-based) index or Script Template key.")> ByVal vvKey As Object) As ScriptTemplate
        Return mcolT(vvKey)
    End Function
    ''' <summary>
    ''' Returns the Script Template key of the specified Script Template.
    ''' </summary>
    ''' <param name="vnIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the Script Template key of the specified Script Template.")> Public Function Key(<Description("The (1-based) index.")> ByVal vnIndex As Short) As String
        Return mcolT.Key(vnIndex)
    End Function

    Friend Sub fReload(ByVal voNode As XmlNode)
        Dim voOldCol As clsCollection

        ''Cause all Templates to be reloaded
        voOldCol = mcolT
        ' pbLoad builds a collection only when mcolT is Nothing, so clearing it here forces a full
        ' rebuild from voNode.
        mcolT = Nothing
        moXML = voNode
        mbLoadedSucessfully = pbLoad()

        ''The CollectionChanged event must be fired for the TemplateUIForm to
        ''reload the dropdowns.
        Dim vnCount As Integer
        Dim vnNumOut As Integer
        Dim voDestTemp As ScriptTemplate
        Dim voSourceTemp As ScriptTemplate
        ' Only old templates whose Key also exists in the new set are notified, and errors from
        ' the notification are ignored. Templates that disappeared get no call.
        vnNumOut = voOldCol.Count
        For vnCount = 1 To vnNumOut
            voSourceTemp = voOldCol(vnCount)
            voDestTemp = mcolT.Item(voSourceTemp.Key)
            If Not voDestTemp Is Nothing Then
                Try
                    voSourceTemp.fReplaceWithNotify(voDestTemp)
                Catch
                End Try
            End If
            voDestTemp = Nothing
        Next vnCount
        ' Raised after all replacements have been made, so handlers see the finished collection.
        RaiseEvent Reloaded(Me, System.EventArgs.Empty)

    End Sub
    Friend Sub New(ByVal voNode As XmlNode, ByVal voLibrary As Library)
        moXML = voNode
        moLib = voLibrary

        mbLoadedSucessfully = pbLoad()
    End Sub
    Friend Function fbLoadedSucessfully() As Boolean
        Return mbLoadedSucessfully
    End Function
    Private Function pbLoad() As Boolean
        Dim voNode As XmlNode
        Dim csT As ScriptTemplate
        Dim vsGUID As String
        Dim voNodes As XmlNodeList
        Dim vbOK As Boolean = True

        ' A node that fails to load is reported through fMessage and skipped, and the result
        ' becomes False. The other nodes still load.
        pbLoad = True
        If mcolT Is Nothing Then
            mcolT = New clsCollection
            voNodes = moXML.SelectNodes("SCRIPTTEMPLATE")
            For Each voNode In voNodes
                vbOK = True
                Try
                    csT = New ScriptTemplate(voNode, Me)
                Catch vex As Exception
                    moLib.Document.fMessage("Unable to load Script Template: " & vex.Message, Document.DocMessageType.dmtError)
                    vbOK = False
                    pbLoad = False
                End Try
                If vbOK Then
                    mcolT.Add(csT, csT.Key)
                    If IncludeTemplatesInFinder() Then
                        moLib.Document.Finder.fAdd(FindObjectType.fotScriptTemplate, csT.Key, csT)
                    End If
                End If
            Next voNode
        End If

        Return pbLoad
    End Function

End Class

#Region "ScriptTemplates.InternalScriptTemplates class"
''' <summary>
''' A collection of ScriptTemplate objects, containing internal ScriptTemplate objects only.
''' </summary>
''' <remarks></remarks>
<Description("A collection of ScriptTemplate objects, containing internal ScriptTemplate objects only.")> _
Public Class InternalScriptTemplates
    Inherits ScriptTemplates

    Friend Sub New(ByVal voNode As XmlNode, ByVal voLibrary As Library)
        MyBase.New(voNode, voLibrary)
    End Sub

    Protected Overrides Function IncludeTemplatesInFinder() As Boolean
        Return False
    End Function

End Class
#End Region
