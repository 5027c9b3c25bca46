' Records which part of a Document a snapshot covers, as a SnapShotType plus up to three key
' strings, and turns that record back into a live object. FindItem dispatches on Type to private
' lookups, each reading the keys in its own layout: element types use ItemKey, Elements uses
' ItemKey and ItemKey2, Library uses ItemKey, Template uses ItemKey and ItemKey2, and VarDef uses
' all three. WillAlsoUndo compares two records, calling FindItem on both to walk element ancestry.
' Option Compare Text makes every key comparison here ignore case.
Option Compare Text
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Provides key information about a particular SnapShot.
''' </summary>
''' <remarks></remarks>
<Description("Provides key information about a particular SnapShot.")> Public Class SnapShotInfo
    Private mnSnapShotType As SnapShotType
    ''' <summary>
    ''' Keys default to empty rather than Nothing; for element lookups an empty key selects the
    ''' document's root element.
    ''' </summary>
    Private msItemKey As String = ""
    Private msItemKey2 As String = ""
    Private msItemKey3 As String = ""

    ''' <summary>
    ''' Creatse a new instance.
    ''' </summary>
    ''' <param name="vnType"></param>
    ''' <param name="vsItemKey"></param>
    ''' <param name="vsItemKey2"></param>
    ''' <param name="vsItemKey3"></param>
    ''' <remarks></remarks>
    <Description("Creatse a new instance.")> Public Sub New(<Description("The SnapShot type.")> ByVal vnType As SnapShotType, _
       <Description("Item Key Value 1.")> Optional ByVal vsItemKey As String = "", _
       <Description("Item Key Value 2.")> Optional ByVal vsItemKey2 As String = "", _
       <Description("Item Key Value 3.")> Optional ByVal vsItemKey3 As String = "")
        mnSnapShotType = vnType
        msItemKey = vsItemKey
        msItemKey2 = vsItemKey2
        msItemKey3 = vsItemKey3
    End Sub

    ''' <summary>
    ''' Sets or Gets the value of Item Key 1.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <Description("Sets or Gets the value of Item Key 1.")> _
    Public Property ItemKey() As String
        Get
            Return msItemKey
        End Get
        Set(ByVal Value As String)
            msItemKey = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets or Gets the value of Item Key 2.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <Description("Sets or Gets the value of Item Key 2.")> _
    Public Property ItemKey2() As String
        Get
            Return msItemKey2
        End Get
        Set(ByVal Value As String)
            msItemKey2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets or Gets the value of Item Key 3.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <Description("Sets or Gets the value of Item Key 3.")> _
    Public Property ItemKey3() As String
        Get
            Return msItemKey3
        End Get
        Set(ByVal Value As String)
            msItemKey3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets or Gets SnapShot Type.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <Description("Sets or Gets SnapShot Type.")> Public Property Type() As SnapShotType
        Get
            Return mnSnapShotType
        End Get
        Set(ByVal Value As SnapShotType)
            mnSnapShotType = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the object within the specified Document representing the SnapShot item. 
    ''' </summary>
    ''' <param name="voDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns the object within the specified Document representing the SnapShot item.")> _
    Public Function FindItem(<Description("The Document object to search.")> ByVal voDoc As Document) As Object
        ' Document and any other type not listed fall to Case Else and throw.
        Select Case Type
            Case SnapShotType.Element, SnapShotType.ElementProperties, SnapShotType.ElementName
                Return poElement(msItemKey, voDoc)
            Case SnapShotType.Elements
                Return poElements(voDoc)
            Case SnapShotType.Library
                Return poLibrary(msItemKey, voDoc)
            Case SnapShotType.Template
                Return poTemplate(voDoc)
            Case SnapShotType.VarDef
                Return poVarDef(voDoc)
            Case Else
                Throw New ApplicationException("FindItem not implemented for this Object Type")
        End Select
    End Function
    Private Function poVarDef(ByVal voDoc As Document) As VarDefinition
        Dim voLib As Library
        Dim vat As ScriptTemplate
        Dim voVarDef As VarDefinition

        ' VarDef layout: ItemKey is the variable definition key, ItemKey2 the template key,
        ' ItemKey3 the library key.
        voLib = voDoc.Libraries.Item(ItemKey3)
        If voLib Is Nothing Then Err.Raise(&H80040000, , "Library not found that contains the desired template")
        vat = voLib.Templates.Item(ItemKey2)
        ' When no template matches ItemKey2, ItemKey is tried as a key into the library's
        ' predefined project properties, and only a miss there raises "Template not found".
        If vat Is Nothing Then
            voVarDef = voLib.PreDefinedProjectProperties.ItemFromKey(ItemKey)
            If voVarDef Is Nothing Then
                Err.Raise(&H80040000, , "Template not found")
            End If
        End If
        ' voVarDef is still Nothing exactly when the template was found, so the definition is then
        ' looked up by key in that template's VarDefinitions.
        If voVarDef Is Nothing Then voVarDef = vat.VarDefinitions(enumKeyBy.Key).Item(ItemKey)
        If voVarDef Is Nothing Then Err.Raise(&H80040000, , "Variable Definition not found")

        Return voVarDef
    End Function
    Private Function poTemplate(ByVal voDoc As Document) As ScriptTemplate
        Dim voLib As Library
        Dim vat As ScriptTemplate

        ' Template layout: ItemKey is the template key and ItemKey2 the library key.
        voLib = voDoc.Libraries.Item(ItemKey2)
        If voLib Is Nothing Then Err.Raise(&H80040000, , "Library not found that contains the desired template")
        vat = voLib.Templates.Item(ItemKey)
        If vat Is Nothing Then Err.Raise(&H80040000, , "Template not found")

        Return vat
    End Function
    Private Function poLibrary(ByVal vsKey As String, ByVal voDoc As Document) As Library
        Dim voLib As Library

        voLib = voDoc.Libraries.Item(vsKey)
        If voLib Is Nothing Then
            ' The Libraries collection does not return the internal library here, so the key is
            ' compared against its Name as a fallback.
            If voDoc.Libraries.InternalLibrary.Name = vsKey Then
                voLib = voDoc.Libraries.InternalLibrary
            Else
                Throw New ApplicationException("Library '" & vsKey & "' not found")
            End If
        End If
        Return voLib
    End Function
    Private Function poElement(ByVal vsKey As String, ByVal voDoc As Document) As Element
        Dim voElement As Element

        ' An empty key means the document's root element instead of a Finder lookup.
        If vsKey = "" Then
            voElement = voDoc.DocumentElement
        Else
            voElement = voDoc.Finder.Item(FindObjectType.fotElement, vsKey)
        End If
        If voElement Is Nothing Then Throw New ApplicationException("Element not found")
        Return voElement
    End Function
    Private Function poElements(ByVal voDoc As Document) As Elements
        Dim voParentElement As Element, voEles As Elements
        ' Elements layout: ItemKey names the SubElements collection and ItemKey2 is the key of its
        ' parent element, empty meaning the root element.
        If ItemKey2 = "" Then
            voParentElement = voDoc.DocumentElement
        Else
            voParentElement = voDoc.Finder.Item(FindObjectType.fotElement, ItemKey2)
        End If
        If voParentElement Is Nothing Then Throw New ApplicationException("Element not found containing the required Sub Elements")
        voEles = voParentElement.SubElements(ItemKey)
        If voEles Is Nothing Then Throw New ApplicationException("Sub Elements not found")
        Return voEles
    End Function
    ''' <summary>
    ''' Returns a value indicating if undoing the current SnapShot item will also undo the specified SnapShot item.
    ''' </summary>
    ''' <param name="voLaterSnapshotInfo"></param>
    ''' <param name="voDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("Returns a value indicating if undoing the current SnapShot item will also undo the specified SnapShot item.")> Public Function WillAlsoUndo( _
        <Description("The SnapShot to be tested.")> ByVal voLaterSnapshotInfo As SnapShotInfo, _
        <Description("The document containing the SnapShot objects.")> ByVal voDoc As Document) As Boolean
        Dim voThisElement, voNewElement As Element
        Dim voThisElements, voNewElements As Elements

        Try
            With voLaterSnapshotInfo
                ' An identical record is always covered.
                If (.Type = Type) AndAlso (.ItemKey = ItemKey) AndAlso (.ItemKey2 = ItemKey2) AndAlso (.ItemKey3 = ItemKey3) Then
                    Return True
                End If
                ' A Document snapshot covers every later snapshot.
                If Type = SnapShotType.Document Then Return True
                Select Case .Type
                    ' The later record is reduced to a single element; for an Elements record that
                    ' is the element owning the collection.
                    Case SnapShotType.Element, SnapShotType.ElementProperties, SnapShotType.ElementName, SnapShotType.Elements
                        If .Type = SnapShotType.Elements Then
                            voNewElements = .FindItem(voDoc)
                            voNewElement = voNewElements.ParentElement
                        Else
                            voNewElement = .FindItem(voDoc)
                        End If
                        ' Only when this record is also element-based can it cover the later one,
                        ' by being the later element or one of its ancestors.
                        Select Case Me.Type
                            Case SnapShotType.Element, SnapShotType.ElementProperties, SnapShotType.ElementName, SnapShotType.Elements
                                If Type = SnapShotType.Elements Then
                                    voThisElements = FindItem(voDoc)
                                    voThisElement = voThisElements.ParentElement
                                Else
                                    voThisElement = FindItem(voDoc)
                                End If
                                ' Walks up the parent chain. Example: this record is element A and
                                ' the later one is element C with chain C to B to A; the loop
                                ' compares C, then B, then A and returns True on the third pass.
                                Do While Not voNewElement Is Nothing
                                    If voNewElement Is voThisElement Then
                                        Return True
                                    End If

                                    ' The root element has no parent collection, which ends the
                                    ' walk without a match.
                                    If voNewElement.ParentElements Is Nothing Then Exit Do
                                    voNewElement = voNewElement.ParentElements.ParentElement
                                Loop
                        End Select
                    Case SnapShotType.Template, SnapShotType.VarDef
                        ' A Library snapshot covers a Template whose library key (ItemKey2) or a
                        ' VarDef whose library key (ItemKey3) equals this library's key.
                        If Type = SnapShotType.Library Then
                            Select Case .Type
                                Case SnapShotType.Template
                                    If ItemKey = .ItemKey2 Then Return True
                                Case SnapShotType.VarDef
                                    If ItemKey = .ItemKey3 Then Return True
                            End Select
                        ElseIf Type = SnapShotType.Template Then
                            ' A Template snapshot covers a VarDef only when both the library key
                            ' and the template key match.
                            If (.Type = SnapShotType.VarDef) AndAlso (ItemKey2 = .ItemKey3) AndAlso (ItemKey = .ItemKey2) Then
                                Return True
                            End If
                        End If
                End Select
            End With
            Return False
        Catch
            Return False
        End Try

    End Function
End Class
