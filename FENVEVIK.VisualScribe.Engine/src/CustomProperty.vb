' Wraps an XML element as a tree of named properties whose text values are stored in attributes. A
' root item is built over an existing node. Child items come from SubItem, either plain (the first
' child element with that name) or keyed (the child element whose Key attribute matches). Items
' bind lazily: reading Value or calling XMLNodeExists never creates XML, while setting Value or
' calling XMLNode creates the node and every missing ancestor through GetNode. Children are cached
' in mcolSub and dropped from the cache once their node is detached.
Option Explicit On
Option Strict On

Imports System.ComponentModel

<Description("Provides a simple interface to build data on an XML Node")> _
Public Class CustomProperty

    'Set when built from an existing node:
    Private moNode As System.Xml.XmlNode

    'Set during a new node add:

    Private moParent As CustomProperty

    Private msName As String
    ''' <summary>
    ''' Cache of child items, keyed by psCacheKey so that plain and keyed lookups, and keys
    ''' differing only in case, never collide.
    ''' </summary>
    Private mcolSub As New Collection
    Private msKey As String = ""
    ''' <summary>
    ''' True for items made by the keyed SubItem; an empty msKey then blocks both lookup and
    ''' creation.
    ''' </summary>
    Private mbHasKey As Boolean = False


    Friend Sub New(ByVal voXMLNode As System.Xml.XmlNode)
        moNode = voXMLNode
    End Sub

    ''' <summary>
    ''' Keyed child: binds at once only if the parent's node already exists and holds a matching
    ''' child; otherwise it stays unbound until XMLNodeExists or GetNode resolves it.
    ''' </summary>
    Friend Sub New(ByVal voParent As CustomProperty, ByVal vsName As String, ByVal vsKey As String)
        moParent = voParent
        mbHasKey = True
        msName = vsName
        msKey = vsKey

        If moParent.XMLNodeExists Then
            ' For name Item and key a'b the query becomes Item[@Key="a'b"], which selects only the
            ' first matching child.
            Dim loNode As System.Xml.XmlNode = moParent.XMLNode.SelectSingleNode(vsName & "[@Key=" & psXPathLiteral(vsKey) & "]")
            If loNode IsNot Nothing Then
                moNode = loNode
            End If
        End If
    End Sub

    Friend Sub New(ByVal voParent As CustomProperty, ByVal vsName As String)
        moParent = voParent
        msName = vsName

        If moParent.XMLNodeExists Then
            Dim loNode As System.Xml.XmlNode = moParent.XMLNode.SelectSingleNode(vsName)
            If loNode IsNot Nothing Then
                moNode = loNode
            End If
        End If
    End Sub

    <Description("Gets or sets a text value")> _
    Public Property Value(<Description("A key to store the value against")> Optional ByVal vsAttribKey As String = "Value") As String
        Get
            If moNode Is Nothing Then
                Return ""
            Else
                Return modXML.GetAttribute(moNode, vsAttribKey)
            End If
        End Get
        Set(ByVal value As String)
            ' Creates this element, and any missing ancestors, before the attribute is written.
            GetNode()
            modXML.SetAttribute(moNode, vsAttribKey, value)
        End Set
    End Property


    <Description("Returns a Sub Item of the current item")> _
    Public Function SubItem(<Description("A unique value that identifies a single sub item")> ByVal vsSubItemKey As String) As CustomProperty
        '-- Returns a sub item using a key to uniquely identify the sub item

        'On error resume next
        On Error Resume Next

        Dim loItem As CustomProperty

        loItem = CType(poGetValidCachedSubItem(psCacheKey(vsSubItemKey)), CustomProperty)

        ' A missing or stale cache entry comes back as Nothing, so a new item is made and cached
        ' under the same key.
        If loItem Is Nothing Then
            loItem = New CustomProperty(Me, vsSubItemKey)
            mcolSub.Add(loItem, psCacheKey(vsSubItemKey))
        End If

        Return loItem
    End Function


    <Description("Returns a Sub Item of the current item")> _
    Public Function SubItem(<Description("A key or Category name that identifies a set of sub items")> ByVal vsSubItemKey As String, <Description("A string that represents a unique item within the set of sub items")> ByVal vsUniqueValue As String) As CustomProperty
        '-- Returns a sub item using a Category identifier and a Unique value ( uniquely identifies an item in the category)

        'On error resume next
        On Error Resume Next

        Dim loItem As CustomProperty

        ' Keyed and plain items use distinct cache keys that keep case apart.
        loItem = CType(poGetValidCachedSubItem(psCacheKey(vsSubItemKey, vsUniqueValue)), CustomProperty)

        If loItem Is Nothing Then
            loItem = New CustomProperty(Me, vsSubItemKey, vsUniqueValue)
            mcolSub.Add(loItem, psCacheKey(vsSubItemKey, vsUniqueValue))
        End If

        Return loItem
    End Function

    ''' <summary>
    ''' Builds a case-preserving cache key: each part gets a leading bar, and each character its hex
    ''' code plus a dot. So ("Ab") gives |41.62. while ("A","b") gives |41.|62., which keeps the
    ''' Collection's case-insensitive keys from merging them.
    ''' </summary>
    Private Shared Function psCacheKey(ByVal ParamArray vsParts() As String) As String
        Dim loKey As New System.Text.StringBuilder
        For Each lsPart As String In vsParts
            loKey.Append("|")
            For Each lcChar As Char In lsPart
                loKey.Append(Hex(AscW(lcChar))).Append(".")
            Next
        Next
        Return loKey.ToString()
    End Function

    ''' <summary>
    ''' Quotes a value for XPath. With no apostrophe it uses single quotes; otherwise, with no
    ''' double quote, it uses double quotes; otherwise concat splits on apostrophes, so a'b"c
    ''' becomes concat('a',"'",'b"c').
    ''' </summary>
    Private Shared Function psXPathLiteral(ByVal vsValue As String) As String
        If vsValue.IndexOf("'"c) < 0 Then Return "'" & vsValue & "'"
        If vsValue.IndexOf(""""c) < 0 Then Return """" & vsValue & """"
        Return "concat('" & vsValue.Replace("'", "',""'"",'") & "')"
    End Function

    ''' <summary>
    ''' Returns the cached child or Nothing. The Collection error for a missing key is skipped, and
    ''' an entry whose node has been detached is removed so that the caller rebuilds it.
    ''' </summary>
    Private Function poGetValidCachedSubItem(ByVal vsKey As String) As Object

        'On error resume next
        On Error Resume Next

        Dim loItem As CustomProperty

        loItem = CType(mcolSub(vsKey), CustomProperty)

        If loItem IsNot Nothing Then
            If loItem.fIsValid = False Then
                mcolSub.Remove(vsKey)
                loItem = Nothing
            End If
        End If

        Return loItem

    End Function

    <Description("Returns the XML node represented by the current object")> _
    Public Function XMLNode() As System.Xml.XmlNode
        GetNode()
        Return moNode
    End Function

    ''' <summary>
    ''' An unbound item counts as valid. A bound item is invalid once its node has no parent, and
    ''' otherwise is valid only if every ancestor item is.
    ''' </summary>
    Friend Function fIsValid() As Boolean
        If moNode Is Nothing Then
            Return True
        ElseIf moNode.ParentNode Is Nothing Then
            Return False
        ElseIf moParent Is Nothing Then
            Return True
        Else
            Return moParent.fIsValid
        End If
    End Function

    <Description("Returns true if the current custom property already exists as XML")> _
    Public Function XMLNodeExists() As Boolean
        If moNode Is Nothing Then
            If moParent Is Nothing Or msName = "" Then
                Return False
            ElseIf moParent.XMLNodeExists() Then
                Dim lsXPath As String
                If mbHasKey = True Then
                    If msKey = "" Then
                        Return False
                    Else
                        lsXPath = msName & "[@Key = " & psXPathLiteral(msKey) & "]"
                    End If
                Else
                    lsXPath = msName
                End If

                ' Binds moNode once the element has appeared, so later calls return True without
                ' querying again.
                moNode = moParent.XMLNode.SelectSingleNode(lsXPath)

                Return (moNode IsNot Nothing)
            Else
                Return False
            End If

        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Ensures moNode exists, asking the parent's XMLNode first so that creation cascades down from
    ''' the nearest existing ancestor. A root without a node, or a keyed item with an empty key,
    ''' raises an error instead.
    ''' </summary>
    Private Sub GetNode()
        If moNode Is Nothing Then
            If moParent Is Nothing Or msName = "" Then
                Err.Raise(-2147221504, , "Unable to set value - no context provided")
            End If

            Dim loParentNode As System.Xml.XmlNode = moParent.XMLNode

            If mbHasKey Then
                If msKey = "" Then
                    Err.Raise(-2147221504, , "Unable to set value - no Unique Key provided")
                End If

                moNode = modXML.AddUniqueNode(loParentNode, msName, "Key", msKey)
            Else
                moNode = modXML.AddSingleNode(loParentNode, msName)
            End If

        End If
    End Sub

End Class
