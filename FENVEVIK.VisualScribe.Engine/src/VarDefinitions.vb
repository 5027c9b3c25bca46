Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.RegLib

''' <summary>Provides a collection of VarDefinition objects</summary>
<Description("Provides a collection of VarDefinition objects")> _
Public Class VarDefinitions
    Inherits DictionaryBase

    ' Defines the collection to keep track of the defs
    ' We keep this for ordered access - the dictionary class
    ' doesn't maintain order.
    ' We also need to know the name (in order) with a index.
    Private mcolItems As clsCollection = Nothing

    ''' <summary>
    ''' Gates both Add overloads. When False, Add raises NotSupportedException.
    ''' </summary>
    Private mbAllowed As Boolean
    ''' <summary>
    ''' Parent node whose VARDEFINITION children are the definitions.
    ''' </summary>
    Private moXML As XmlNode
    ''' <summary>
    ''' Optional checker for names outside this collection. An old name of "" marks a brand new
    ''' name rather than a rename.
    ''' </summary>
    Private moUniqueCheck As clsUniqueCheck
    Private mnType As enumVarDefType
    Private moTemplate As ScriptTemplate

    ' Temp Index to name variable
    Private mcolIndexToName As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Passed to DefDeleted. The definition is already gone, so only its name is kept.
    ''' </summary>
    Public Class VarDefOldNameEventArgs
        Inherits EventArgs

        Private msOldName As String

        ''' <summary>The old name of the VarDefinition</summary>
        <Description("The old name of the VarDefinition")> _
        Public ReadOnly Property OldName() As String
            Get
                Return msOldName
            End Get
        End Property

        ''' <summary>Creates a new instance</summary>
        <Description("Creates a new instance")> _
        Public Sub New(<Description("The old name of the VarDefinition")> ByVal vsOldName As String)
            msOldName = vsOldName
        End Sub
    End Class

    ''' <summary>
    ''' Carries the old name. The new name is read from VarDef.
    ''' </summary>
    Public Class VarDefRenameEventArgs
        Inherits VarDefOldNameEventArgs

        Private moVarDef As VarDefinition

        ''' <summary>The VarDefinition</summary>
        <Description("The VarDefinition")> _
        Public ReadOnly Property VarDef() As VarDefinition
            Get
                Return moVarDef
            End Get
        End Property

        ''' <summary>Creates a new instance</summary>
        <Description("Creates a new instance")> _
        Public Sub New(<Description("The old name of the VarDefinition")> ByVal vsOldName As String, <Description("The VarDefinition")> ByVal voVarDef As VarDefinition)
            MyBase.New(vsOldName)
            moVarDef = voVarDef
        End Sub
    End Class
    Public Class VarDefNewNameEventArgs
        Inherits EventArgs

        Private msNewName As String

        ''' <summary>The new name of the VarDefinition</summary>
        <Description("The new name of the VarDefinition")> _
        Public ReadOnly Property NewName() As String
            Get
                Return msNewName
            End Get
        End Property

        ''' <summary>Creates a new instance</summary>
        <Description("Creates a new instance")> _
        Public Sub New(<Description("The new name of the VarDefinition")> ByVal vsNewName As String)
            msNewName = vsNewName
        End Sub

    End Class
    Public Delegate Sub DefRenamedEventHandler(ByVal sender As Object, ByVal e As VarDefRenameEventArgs)
    Public Delegate Sub DefDeletedEventHandler(ByVal sender As Object, ByVal e As VarDefOldNameEventArgs)
    Public Delegate Sub DefAddedEventHandler(ByVal sender As Object, ByVal e As VarDefNewNameEventArgs)
    Public Delegate Sub DefDataTypeChangedEventHandler(ByVal sender As Object, ByVal e As VarDefinition.VarDefArgs)

    ''' <summary>Fired when one of the VarDefinition objects in the collection is renamed</summary>
    <Description("Fired when one of the VarDefinition objects in the collection is renamed")> _
    Public Event DefRenamed As DefRenamedEventHandler

    ''' <summary>Fired when one of the VarDefinition objects in the collection is deleted</summary>
    <Description("Fired when one of the VarDefinition objects in the collection is deleted")> _
    Public Event DefDeleted As DefDeletedEventHandler

    ''' <summary>Fired when a VarDefinition object is added to the collection</summary>
    <Description("Fired when a VarDefinition object is added to the collection")> _
    Public Event DefAdded As DefAddedEventHandler

    ''' <summary>Fired when the data type of one of the VarDefinition objects in the collection is changed</summary>
    <Description("Fired when the data type of one of the VarDefinition objects in the collection is changed")> _
    Public Event DefDataTypeChanged As DefDataTypeChangedEventHandler

    ''' <summary>Returns the number of VarDefinition objects in the collection</summary>
    <Description("Returns the number of VarDefinition objects in the collection")> _
    Public Shadows ReadOnly Property Count() As Integer
        Get
            ' Dictionary holds one entry per definition, keyed by Key, so its count is the
            ' item count once loaded.
            pLoad()
            Return Dictionary.Count
        End Get
    End Property

    ''' <summary>
    ''' A definition whose key is already present is not added again. A name clash with an
    ''' existing item raises AlreadyInCollectionException.
    ''' </summary>
    Friend Function fAddLinkedDef(ByVal voVarDef As VarDefinition) As VarDefinition
        Dim voXML As XmlNode
        Dim NewVarDef As VarDefinition

        pLoad()

        If Dictionary.Contains(voVarDef.Key) = False Then
            If mcolItems.Exists(voVarDef.Name) Then
                Throw New AlreadyInCollectionException("A property with the name '" & voVarDef.Name & "' already exists")
            End If
            Try
                ' Reset our index to name collection
                mcolIndexToName = Nothing

                ' Create the Definition XML
                voXML = ModXML.AddNode(moXML, "VARDEFINITION")
                ModXML.SetAttribute(voXML, "Name", voVarDef.Name)
                ModXML.SetAttribute(voXML, "LinkDefKey", voVarDef.Key)
                ' Order is 1-based and new items go last; with 3 items the new one gets Order
                ' 4.
                ModXML.SetAttribute(voXML, "Order", mcolItems.Count + 1)

                ' Create the new Variable
                NewVarDef = poAddLinkedVar(voXML, voVarDef)

                RaiseEvent DefAdded(Me, New VarDefNewNameEventArgs(NewVarDef.Name))

            Catch ex As Exception
                ' Rolls back the node and any name list and dictionary entries made for it,
                ' then rethrows the exception to the caller.
                Try
                    ' Add failed - try to remove the node
                    If voXML IsNot Nothing Then
                        ' Make sure it is not there
                        moXML.RemoveChild(voXML)
                        ' Clean up any entries made for it in our internal lists
                        If mcolItems.Exists(voVarDef.Name) Then
                            mcolItems.Remove(voVarDef.Name)
                        End If
                        Dictionary.Remove(voVarDef.Key)
                        mcolIndexToName = Nothing
                    End If
                Catch
                End Try
                Throw
            End Try
            Return NewVarDef
        Else
            Return Me.ItemFromKey(voVarDef.Key)
        End If
    End Function


    ''' <summary>
    ''' A missing voVarDef means the link is being loaded from XML. LinkDefKey is looked up in
    ''' the internal library first, then in libraries 1 to Count, and the first match wins. If
    ''' none matches, ItemMissingException is raised, which pLoad turns into a warning and
    ''' removal of the node.
    ''' </summary>
    Private Function poAddLinkedVar(ByVal voNode As XmlNode, Optional ByVal voVarDef As VarDefinition = Nothing) As VarDefinition
        Dim loLinkedVarDef As VarDefinitionLinked
        If voVarDef Is Nothing Then
            Dim lsLinkDefKey As String = ModXML.GetAttribute(voNode, "LinkDefKey")
            Dim lnLoop As Integer
            Dim doc As Document

            doc = moTemplate.Templates.Library.Document
            voVarDef = foGetPredefVarDef(lsLinkDefKey, doc.Libraries.InternalLibrary)
            If voVarDef Is Nothing Then
                For lnLoop = 1 To doc.Libraries.Count
                    voVarDef = foGetPredefVarDef(lsLinkDefKey, doc.Libraries.Item(lnLoop))
                    If voVarDef IsNot Nothing Then
                        Exit For
                    End If
                Next
            End If
            If voVarDef Is Nothing Then
                Throw New ItemMissingException("Linked Property could not be loaded - Linking to Non-existent Property")
            End If
            doc = Nothing
        End If
        loLinkedVarDef = New VarDefinitionLinked(voNode, Me, voVarDef)

        ' The name list is updated before the dictionary.
        mcolItems.Add(loLinkedVarDef, loLinkedVarDef.Name)

        ' Add to dictionary for GUID lookup
        Dictionary(loLinkedVarDef.Key) = loLinkedVarDef

        mcolIndexToName = Nothing
        Return loLinkedVarDef
    End Function


    ''' <summary>
    ''' Searches only the library's predefined project properties. Callers treat Nothing as not
    ''' found.
    ''' </summary>
    Private Function foGetPredefVarDef(ByVal vsKey As String, ByVal voLib As Library) As Object


        ' We need to check local properties first - which are in Libraries
        Return voLib.PreDefinedProjectProperties.ItemFromKey(vsKey)

    End Function

    ''' <summary>Adds a new VarDefinition to the collection by copying an existing definition</summary>
    <Description("Adds a new VarDefinition to the collection by copying an existing definition")> _
    Public Function Add(<Description("The VarDefinition to be copied ")> ByVal voFromVarDef As VarDefinition) As VarDefinition
        Dim loXML As XmlNode
        Dim loVarDef As VarDefinition
        Dim lsName As String
        Dim newNode As XmlNode

        If mbAllowed = False Then
            Throw New NotSupportedException("Unable to add items")
        End If

        ' Copies are limited to templates in the same document.
        If voFromVarDef.VarDefinitions.Template.Templates.Library.Document IsNot Template.Templates.Library.Document Then
            Throw New ApplicationException("Copying only from a template within the same document is allowed")
        End If

        pLoad()
        lsName = voFromVarDef.Name
        ' For a clash the trailing zeros are stripped, then the bare name, name1, name2 and so
        ' on are tried. For example, with "Width0" and "Width" taken, "Width0" yields
        ' "Width1". "Item10" becomes "Item1" before numbering starts.
        If Me.Item(lsName) IsNot Nothing Then
            ' Try stripping any trailing zeros
            lsName = lsName.TrimEnd("0"c)
            Dim x As Integer = 0
            ' Otherwise, add numbers 1,2,3,... to the end to generate a unique name
            Dim incrementer As String = ""
            While True
                If Me.Item(lsName & incrementer) Is Nothing Then
                    lsName &= incrementer
                    Exit While
                End If
                x = x + 1
                incrementer = x.ToString()
            End While
        End If

        If moUniqueCheck IsNot Nothing Then
            ' Check for unique names
            moUniqueCheck.IsOKToChange("", lsName)
        End If

        ' Create the Definition XML
        ' We need to copy the XML now, instead of letting the foXML routine do it
        ' Because the name is not yet linked in any way to unique checking and the
        ' dictionary
        loXML = voFromVarDef.foDataXML
        ' Deep copy into this collection's document. Name, a fresh Key and Order are then
        ' overwritten so the copy never shares the source's key.
        newNode = moXML.OwnerDocument.ImportNode(loXML, True)
        ModXML.SetAttribute(newNode, "Name", lsName)
        ModXML.SetAttribute(newNode, "Key", Utility.GetGUID)
        ModXML.SetAttribute(newNode, "Order", mcolItems.Count + 1)
        moXML.AppendChild(newNode)

        loVarDef = New VarDefinition(newNode, Me)

        mcolItems.Add(loVarDef, loVarDef.Name)

        ' Add to dictionary for GUID lookup
        Dictionary(loVarDef.Key) = loVarDef

        mcolIndexToName = Nothing

        RaiseEvent DefAdded(Me, New VarDefNewNameEventArgs(loVarDef.Name))
        Return loVarDef
    End Function

    ''' <summary>Adds a new VarDefinition to the collection</summary>
    <Description("Adds a new VarDefinition to the collection")> _
    Public Function Add(<Description("The name of the new VarDefinition to create")> ByVal vsName As String) As VarDefinition
        Dim loXML As XmlNode
        Dim loVarDef As VarDefinition

        If mbAllowed = False Then
            Throw New NotSupportedException("Unable to add items")
        End If

        ' The external name check runs before loading. A clash inside this collection raises
        ' DuplicateNameException instead.
        If moUniqueCheck IsNot Nothing Then
            ' check for unique names
            moUniqueCheck.IsOKToChange("", vsName)
        End If

        pLoad()

        If mcolItems.Exists(vsName) = True Then
            Throw New DuplicateNameException("A definition with this name already exists")
        End If

        ' Create the Definition XML
        loXML = ModXML.AddNode(moXML, "VARDEFINITION")
        ModXML.SetAttribute(loXML, "Name", vsName)
        ModXML.SetAttribute(loXML, "Key", Utility.GetGUID)
        ModXML.SetAttribute(loXML, "Order", mcolItems.Count + 1)

        ' Create the new Variable
        loVarDef = New VarDefinition(loXML, Me)

        mcolItems.Add(loVarDef, loVarDef.Name)

        ' Add to dictionary for GUID lookup
        Dictionary(loVarDef.Key) = loVarDef

        mcolIndexToName = Nothing

        RaiseEvent DefAdded(Me, New VarDefNewNameEventArgs(loVarDef.Name))
        Return loVarDef
    End Function

    ''' <summary>
    ''' Unlike Add, the source's Name and Key are kept and only Order is reset. A key already
    ''' present raises AlreadyInCollectionException.
    ''' </summary>
    Friend Function foCopyFrom(ByVal voVar As VarDefinition) As VarDefinition
        Dim loDef As VarDefinition = ItemFromKey(voVar.Key)

        If loDef IsNot Nothing Then
            Throw New AlreadyInCollectionException("Property Definition already exists")
        End If

        Dim lnewNode = moXML.OwnerDocument.ImportNode(voVar.foDataXML, True)
        moXML.AppendChild(lnewNode)
        ModXML.SetAttribute(lnewNode, "Order", mcolItems.Count + 1)
        loDef = New VarDefinition(lnewNode, Me)
        mcolItems.Add(loDef, loDef.Name)
        Dictionary(loDef.Key) = loDef
        mcolIndexToName = Nothing
        RaiseEvent DefAdded(Me, New VarDefNewNameEventArgs(loDef.Name))
        Return loDef
    End Function

    ''' <summary>Deletes the specified VarDefinition from the collection</summary>
    <Description("Deletes the specified VarDefinition from the collection")> _
    Public Sub Remove(<Description("The VarDefinition Unique Name")> ByVal vsName As String)
        fRemove(vsName, True)
    End Sub
    ''' <summary>
    ''' With vbCheckIfLegal False, fbOkToDelete is ignored. An unknown name is ignored without
    ''' error.
    ''' </summary>
    Friend Sub fRemove(ByVal vsName As String, ByVal vbCheckIfLegal As Boolean)
        Dim Ent As DictionaryEntry
        Dim Item As VarDefinition
        Dim loOther As VarDefinition
        Dim loXML As XmlNode
        Dim lnOldOrder As Integer
        ' Make sure we've loaded
        pLoad()

        ' Get the item
        Item = mcolItems.Item(vsName)

        ' Check if the item has dependancies
        If Item IsNot Nothing Then
            ' Or does not short-circuit, so fbOkToDelete is evaluated even when the check is
            ' skipped.
            If Not vbCheckIfLegal Or Item.fbOkToDelete Then
                ' Remove XML
                loXML = Item.foXML
                lnOldOrder = Item.fOrder
                If loXML IsNot Nothing Then loXML.ParentNode.RemoveChild(loXML)

                ' Remove the item
                mcolItems.Remove(vsName)

                ' Remove from dictionary
                Dictionary.Remove(Item.Key)

                ' Closes the gap in Order: removing Order 2 of 4 turns 3 and 4 into 2 and 3.
                For Each Ent In Me
                    loOther = Ent.Value
                    If loOther.fOrder > lnOldOrder Then
                        loOther.fOrder -= 1
                    End If
                Next

                mcolIndexToName = Nothing
                ' The removed definition is told it has no replacement only after it has left
                ' the XML, the list and the dictionary.
                Item.fVarDefReplaced(Nothing)

                RaiseEvent DefDeleted(Me, New VarDefOldNameEventArgs(vsName))
            Else
                Throw New ReferencedException("This Property Definition is referenced by a Project Property")
            End If
        End If
    End Sub

    ' Sets up the table for index returns
    Private Function psIndexToName(ByVal vnIndex As Integer) As String
        ' The map is keyed by CStr(Order), so Order values must be unique or Collection.Add
        ' raises. The loop counter is Short, so at most 32,767 items can be mapped. An index
        ' with no entry gives "".
        Dim lnID As Short
        Dim voVar As VarDefinition
        Dim bOK As Boolean = False
        Dim lsName As String

        ' Setup the collection if our method hasn't
        ' been called before
        If mcolIndexToName Is Nothing Then
            mcolIndexToName = New Microsoft.VisualBasic.Collection
            For lnID = 1 To mcolItems.Count
                voVar = mcolItems.Item(lnID)
                mcolIndexToName.Add(voVar.Name, CStr(voVar.fOrder))
            Next
        End If
        lsName = ""

        ' Get the corresponding name
        Try
            ' Any index without a matching Order, including 0 or one past the end, is caught
            ' and returns "".
            lsName = mcolIndexToName.Item(CStr(vnIndex))
        Catch
            Return ""
        End Try

        Return lsName
    End Function

    ''' <summary>Returns the specified VarDefinition</summary>
    <Description("Returns the specified VarDefinition")> _
    Public Function Item(<Description("The unique name of the VarDefinition")> ByVal vsName As String) As VarDefinition
        pLoad()
        Return mcolItems.Item(vsName)
    End Function

    ''' <summary>Returns the specified VarDefinition</summary>
    <Description("Returns the specified VarDefinition")> _
    Public Function Item(<Description("The (1-based) index into the collection")> ByVal vnIndex As Integer) As VarDefinition
        ' The index is the Order value, not the insertion position.
        pLoad()
        ' Faster to use collection
        Return mcolItems.Item(psIndexToName(vnIndex))
    End Function

    ''' <summary>Returns the type of VarDefinitions this collection represents</summary>
    <Description("Returns the type of VarDefinitions this collection represents")> _
    Public ReadOnly Property DefType() As enumVarDefType
        Get
            Return mnType
        End Get
    End Property

    ''' <summary>Returns the specified VarDefinition</summary>
    <Description("Returns the specified VarDefinition")> _
    Public Function ItemFromKey(<Description("The Key (GUID) of the required VarDefinition to retrieve")> ByVal vsKey As String) As VarDefinition
        pLoad()
        ' The Hashtable-backed dictionary returns Nothing for an unknown key.
        Return Dictionary(vsKey)
    End Function

    Friend WriteOnly Property fAddRemoveAllowed() As Boolean
        Set(ByVal vbSet As Boolean)
            mbAllowed = vbSet
        End Set
    End Property

    Friend WriteOnly Property fUniqueChecker() As clsUniqueCheck
        Set(ByVal voVal As clsUniqueCheck)
            moUniqueCheck = voVal
        End Set
    End Property

    ''' <summary>Returns the Script Template to which this collection belongs</summary>
    <Description("Returns the Script Template to which this collection belongs")> _
    Public ReadOnly Property Template() As ScriptTemplate
        Get
            Return moTemplate
        End Get
    End Property

    Friend Sub New(ByVal voTemplate As ScriptTemplate, ByVal voNode As XmlNode, ByVal vnType As enumVarDefType)

        moXML = voNode
        mnType = vnType
        moTemplate = voTemplate
    End Sub

    ''' <summary>
    ''' Loads once, lazily. mcolItems is assigned before the loop so that nested calls made
    ''' while definitions are built return at once instead of reloading.
    ''' </summary>
    Private Sub pLoad()

        If mcolItems Is Nothing Then
            mcolItems = New clsCollection()
            Dim loList As XmlNodeList = moXML.SelectNodes("VARDEFINITION")

            For i As Short = 0 To loList.Count - 1
                Dim ln As XmlNode = loList.Item(i)
                Dim loVarDef As VarDefinition
                ' Check if it's a linked property
                If ModXML.GetAttribute(ln, "LinkDefKey") <> "" Then
                    Try
                        loVarDef = poAddLinkedVar(ln)
                    Catch ex As ItemMissingException

                        moTemplate.Templates.Library.Document.fMessage(ex.Message & " - Property Removed", Document.DocMessageType.dmtWarning)
                        ln.ParentNode.RemoveChild(ln)
                        loVarDef = Nothing
                    End Try
                Else
                    loVarDef = New VarDefinition(ln, Me)
                End If
                If (loVarDef IsNot Nothing) Then
                    mcolItems.Add(loVarDef, loVarDef.Name)

                    ' Add to dictionary for GUID lookup
                    Dictionary(loVarDef.Key) = loVarDef
                End If
            Next

            mcolIndexToName = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A clash inside this collection raises first; the external checker runs only if the name
    ''' is free locally.
    ''' </summary>
    Friend Sub fCheckUnique(ByVal vsOldKey As String, ByVal vsNewKey As String)
        pLoad()
        If mcolItems.Exists(vsNewKey) Then
            Err.Raise(-2147221504, , "Item with this name already exists")
        End If

        If moUniqueCheck IsNot Nothing Then
            moUniqueCheck.IsOKToChange(vsOldKey, vsNewKey)
        End If
    End Sub

    ''' <summary>
    ''' The dictionary is keyed by Key, not name, so only the name list and the external checker
    ''' are rekeyed. The name is set on the definition afterwards, without checks, and
    ''' DefRenamed fires last.
    ''' </summary>
    Friend Sub fRekey(ByVal vsOldKey As String, ByVal vsNewKey As String)
        Dim loVar As VarDefinition

        pLoad()

        loVar = mcolItems.Item(vsOldKey)
        If loVar Is Nothing Then
            Err.Raise(-2147221504, , "Unable to rename Variable - Variable not found")
        End If

        If moUniqueCheck IsNot Nothing Then
            moUniqueCheck.ReKey(vsOldKey, vsNewKey, Me)
        End If

        mcolItems.ReKey(vsOldKey, vsNewKey)
        loVar.fNameNoCheck = vsNewKey

        mcolIndexToName = Nothing

        RaiseEvent DefRenamed(Me, New VarDefRenameEventArgs(vsOldKey, loVar))

    End Sub

    Friend Sub fDataTypeChanged(ByVal voVarDef As VarDefinition)
        RaiseEvent DefDataTypeChanged(Me, New VarDefinition.VarDefArgs(voVarDef))
    End Sub

    ''' <summary>
    ''' Swaps Order with the neighbour: moving Order 3 up gives the item at 2 Order 3 and this
    ''' item Order 2. A move past either end is silently ignored.
    ''' </summary>
    Friend Sub fReorder(ByVal voVarDef As VarDefinition, ByVal vbUp As Boolean)
        Dim lnNewPos As Integer
        Dim lnOldPos As Integer

        ' Reorder the named collection
        lnOldPos = voVarDef.fOrder
        If vbUp Then
            lnNewPos = lnOldPos - 1
        Else
            lnNewPos = lnOldPos + 1
        End If

        ' Make sure we're in bounds
        If lnNewPos > 0 And lnNewPos <= mcolItems.Count And _
            lnOldPos > 0 And lnOldPos <= mcolItems.Count Then

            ' Looks up the neighbour through the index cache, which must still reflect the
            ' current orders, so the cache is reset only after the swap.
            Dim loVar As VarDefinition = Item(lnNewPos)
            loVar.fOrder = lnOldPos
            voVarDef.fOrder = lnNewPos

            mcolIndexToName = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Yields DictionaryEntry pairs with VarDefinition values, in hash order rather than by
    ''' Order.
    ''' </summary>
    Public Overloads Function GetEnumerator() As System.Collections.IEnumerator
        pLoad()
        Return MyBase.GetEnumerator
    End Function
End Class
