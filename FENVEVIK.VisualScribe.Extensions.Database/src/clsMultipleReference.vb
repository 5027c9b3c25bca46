Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' An ordered list of references to 'Database Table' items, kept as ITEM/@Key children of a
''' custom property. In a VarDefinitionReferenceDictionary the n-th reference stands under the key
''' "TABLEREF" &amp; n, the key under which the values find them again (TableRef(n)).
''' </summary>
Friend Class clsMultipleReference

    Private Const REF_PREFIX As String = "TABLEREF"

    Private moItems As CustomProperty
    Private mcolRefs As New ArrayList

    Public Sub New(ByVal voItems As CustomProperty)
        moItems = voItems
        If moItems.XMLNodeExists Then
            For Each loNode As Xml.XmlNode In moItems.XMLNode.SelectNodes("ITEM")
                Add(GetAttribute(loNode, "Key"))
            Next
        End If
    End Sub

    Public Sub Add(ByVal vsKey As String)
        mcolRefs.Add(New VarDefinitionReference(vsKey, "Database Table"))
    End Sub

    ''' <summary>
    ''' Returns the dictionary key of the reference at the (1-based) index.
    ''' </summary>
    Public Function ItemKey(ByVal vnIndex As Integer) As String
        Return REF_PREFIX & vnIndex
    End Function

    Public Function Count() As Integer
        Return mcolRefs.Count
    End Function

    Public Sub Remove(ByVal vsKey As String)
        For Each loRef As VarDefinitionReference In mcolRefs
            If loRef.ReferenceKey = vsKey Then
                mcolRefs.Remove(loRef)
                Exit For
            End If
        Next
    End Sub

    Public Sub Clear()
        mcolRefs.Clear()
    End Sub

    ''' <summary>
    ''' Puts the references, numbered afresh, into voRefs in place of the ones held there before.
    ''' voRefs holds the same objects as this list, so a reference key changed there is kept here.
    ''' </summary>
    Public Sub SynchroniseVarDefRefs(ByVal voRefs As VarDefinitionReferenceDictionary)
        Dim lnI As Integer = 1
        Do While voRefs.Item(REF_PREFIX & lnI) IsNot Nothing
            voRefs.Remove(REF_PREFIX & lnI)
            lnI += 1
        Loop
        For lnI = 1 To mcolRefs.Count
            voRefs.Add(CType(mcolRefs(lnI - 1), VarDefinitionReference), ItemKey(lnI))
        Next
    End Sub

    Public Sub Save()
        Dim loNode As Xml.XmlNode = moItems.XMLNode
        For Each loOld As Xml.XmlNode In loNode.SelectNodes("ITEM")
            loNode.RemoveChild(loOld)
        Next
        For Each loRef As VarDefinitionReference In mcolRefs
            SetAttribute(AddNode(loNode, "ITEM"), "Key", loRef.ReferenceKey)
        Next
    End Sub

End Class
