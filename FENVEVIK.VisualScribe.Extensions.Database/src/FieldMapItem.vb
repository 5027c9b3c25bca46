Option Compare Text

Imports System.Xml

''' <summary>
''' Ordered list of LHS/RHS field mappings, held in a 1-based VB Collection. Add keeps each LHS
''' name and each RHS name in at most one mapping.
''' </summary>
Friend Class clsFieldMapList

    Private mcolItems As New Collection
    Private moXML As XmlNode

    'The constructor will deserialise an objects data
    'from the relevant XML Node and create a
    'FieldMapList Object from it
    Public Sub New(ByVal voXML As XmlNode)

        Dim loItem As clsFieldMapItem
        Dim loNode As XmlNode

        ' Every MAP node needs both LHS and RHS attributes. If one is missing, GetNamedItem
        ' gives Nothing and reading Value throws.
        For Each loNode In voXML.SelectNodes("MAPS/MAP")

            loItem = New clsFieldMapItem(loNode.Attributes.GetNamedItem("LHS").Value, _
                                        loNode.Attributes.GetNamedItem("RHS").Value)
            mcolItems.Add(loItem)

        Next

        ' Kept so that SynchroniseXML writes the MAPS list back under the node it was read
        ' from.
        moXML = voXML

    End Sub

    'This serialises the data in the object
    'in an XML Node that can be saved in the
    'XML Document
    Public Sub SynchroniseXML()

        Dim loMapsNode As XmlNode
        Dim loMapItem As clsFieldMapItem
        Dim loNode As XmlNode

        loMapsNode = modXML.AddSingleNode(moXML, "MAPS")
        ' RemoveAll drops the old MAP children and any attributes, so the saved list matches
        ' mcolItems exactly.
        loMapsNode.RemoveAll()

        For Each loMapItem In mcolItems

            loNode = modXML.AddNode(loMapsNode, "MAP")

            modXML.SetAttribute(loNode, "LHS", loMapItem.LHSName)
            modXML.SetAttribute(loNode, "RHS", loMapItem.RHSName)

        Next

    End Sub

    'Adds a new update to the list of updates that need to occur
    Public Function Add(ByVal voItem As clsFieldMapItem) As Integer

        Dim lnIndex As Integer
        Dim loItem As clsFieldMapItem

        'Ensure that this field isn't going to f-up an existing mapping
        lnIndex = 1
        ' The index only advances when nothing is removed, because Remove shifts later items
        ' down. Names compare without case in this file. For example, with (A,X) and (B,Y)
        ' listed, adding (a,Y) removes both and leaves one item.
        While lnIndex <= mcolItems.Count
            loItem = DirectCast(mcolItems.Item(lnIndex), clsFieldMapItem)
            If loItem.LHSName = voItem.LHSName Or loItem.RHSName = voItem.RHSName Then
                mcolItems.Remove(lnIndex)
            Else
                lnIndex = lnIndex + 1
            End If

        End While

        mcolItems.Add(voItem)
        ' The new item is always last, so this is its 1-based index.
        Add = mcolItems.Count

    End Function

    'Removes an Item from the List
    Public Sub Remove(ByVal nIndex As Integer)

        mcolItems.Remove(nIndex)

    End Sub

    'Removes all items in the list
    Public Sub Clear()

        mcolItems = New Collection

    End Sub

    'Returns an item in the list
    Public Function Item(ByVal nIndex As Integer) As clsFieldMapItem

        Item = DirectCast(mcolItems.Item(nIndex), clsFieldMapItem)

    End Function

    'Returns the number of items in the list
    Public ReadOnly Property Count() As Integer
        Get
            Count = mcolItems.Count()
        End Get
    End Property

    'Removes any references to columns or tables that no
    'longer exist.
    Public Sub RemoveInvalidColumns(ByVal voLeftTable As DataTable, _
                                    ByVal voRightTable As DataTable)

        Dim lnIndex As Integer
        Dim loItem As clsFieldMapItem
        Dim loColumn1 As DataColumn
        Dim loColumn2 As DataColumn

        lnIndex = 1
        ' A name missing from its table makes Columns() give Nothing, so that mapping is
        ' dropped. The index advances only when an item is kept.
        While lnIndex <= mcolItems.Count
            loItem = DirectCast(mcolItems.Item(lnIndex), clsFieldMapItem)
            loColumn1 = voLeftTable.Columns(loItem.LHSName)
            loColumn2 = voRightTable.Columns(loItem.RHSName)

            If loColumn1 Is Nothing Or loColumn2 Is Nothing Then
                Remove(lnIndex)
            Else
                lnIndex = lnIndex + 1
            End If

        End While

    End Sub

End Class


Friend Class clsFieldMapItem

    Public LHSName As String
    Public RHSName As String

    Public Sub New(ByVal vsLHName As String, ByVal vsRHName As String)

        LHSName = vsLHName
        RHSName = vsRHName

    End Sub

    Public Function GetColumn(ByVal vbLeft As Boolean, _
                              ByVal voFromTable As DataTable) As DataColumn

        GetColumn = voFromTable.Columns(IIf(vbLeft, LHSName, RHSName))

    End Function

End Class
