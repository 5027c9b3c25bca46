' Maintains an ordered list of combination items in a configuration XML node. Each item is a
' COMBOITEM with an Order number, a variable key and, from the second item on, an operator joining
' it to the item before. Items are addressed by a 1-based index matched against the Order
' attribute, so Add and Remove keep the orders contiguous from 1 to the count. Item references are
' stored as variable keys but exposed as names. They are translated through lazily built
' collections of the template variables that can be cast to the output's data type.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Class clsStdOutputCalc
    Private moCust As CustomProperty ' the "COUTPUTCALC"
    Private moXML As System.Xml.XmlNode
    Private moTemplate As ScriptTemplate
    Private moForOutputVar As VarDefinition
    ''' <summary>
    ''' Each collection is built on first use and kept for the life of the instance.
    ''' </summary>
    Private mcolVarsByKey As Collection, mcolVarsByName As Collection

    Public Sub New(ByVal voConfig As CustomProperty, _
                   ByVal voTemplate As ScriptTemplate, _
                   ByVal vsOutputName As String)

        moCust = voConfig
        moXML = moCust.XMLNode()

        moTemplate = voTemplate
        ' Looks up the output variable by name. Its data type decides which template variables are
        ' candidates for the items.
        moForOutputVar = moTemplate.Outputs.Item(vsOutputName)

    End Sub

    Public Function nCount() As Integer

        ' Counts the item nodes regardless of their Order values.
        nCount = moXML.SelectNodes("COMBOITEMS/COMBOITEM").Count

    End Function
    Default Property sOperator(ByVal vnIndex As Integer) As String

        Get
            '---
            Dim lo As System.Xml.XmlNode

            lo = poGetItem(vnIndex)
            ' The first item never has an operator, so index 1 returns empty. A missing Operator
            ' attribute also yields empty through the Catch.
            If Not lo Is Nothing And vnIndex > 1 Then
                Try
                    sOperator = lo.Attributes.GetNamedItem("Operator").Value
                Catch
                    sOperator = ""
                End Try
            Else
                sOperator = ""
            End If
            '---
        End Get
        Set(ByVal Value As String)
            ' poGetItem raises an error before anything is written if the index is out of range.
            modXML.SetAttribute(poGetItem(vnIndex), "Operator", Value)
        End Set
    End Property

    Property sItem(ByVal vnIndex As Integer) As String

        Get
            '---
            Dim lo As System.Xml.XmlNode
            lo = poGetItem(vnIndex)

            If Not lo Is Nothing Then
                Dim lsItemKey As String

                Try
                    lsItemKey = lo.Attributes.GetNamedItem("Item").Value
                    ' Translates the stored key to a variable name. An unknown key gives an empty
                    ' name.
                    sItem = psItemKeyToName(lsItemKey)
                Catch
                    sItem = ""
                End Try
            Else
                sItem = ""
            End If

            '---
        End Get
        Set(ByVal Value As String)
            Dim lo As System.Xml.XmlNode
            Dim lsKey As String
            lo = poGetItem(vnIndex)
            lsKey = psNameToKey(Value)
            ' A name with no matching candidate raises an error before anything is written.
            If lsKey = "" Then
                Err.Raise(vbObjectError, , "Item name not found")
            End If
            modXML.SetAttribute(lo, "Item", lsKey)
        End Set
    End Property

    Private Function poGetItem(ByVal vnIndex As Integer) As System.Xml.XmlNode

        ' Valid indexes run from 1 to the current count.
        If (vnIndex < 1 Or vnIndex > nCount()) Then
            Err.Raise(vbObjectError, , "Invalid Item index")

        End If

        ' Items are found by their Order attribute, not by their position in the XML, which is why
        ' Remove renumbers the remaining items.
        poGetItem = moXML.SelectSingleNode("COMBOITEMS/COMBOITEM[@Order='" & vnIndex & "']")

    End Function

    Public Function Add() As Integer
        '---
        Dim lnIndex As Integer, lo As System.Xml.XmlNode

        ' The new item takes the next order number. For example, with three items it gets 4, and 4
        ' is returned.
        lnIndex = nCount() + 1
        lo = modXML.AddUniqueNode(modXML.AddSingleNode(moXML, "COMBOITEMS"), _
                          "COMBOITEM", "Order", lnIndex)
        Add = lnIndex
        '---
    End Function
    Public Sub Remove(ByVal vnIndex As Integer)
        Dim lnCur As Integer, los As System.Xml.XmlNodeList, lo As System.Xml.XmlNode

        lo = poGetItem(vnIndex)
        If (Not lo Is Nothing) Then
            lo.ParentNode.RemoveChild(lo)
            los = moXML.SelectNodes("COMBOITEMS/COMBOITEM")
            For Each lo In los
                lnCur = Val(lo.Attributes.GetNamedItem("Order").Value)
                ' Closes the gap left by the removed item. For example, removing 2 from orders 1,
                ' 2, 3 turns 3 into 2.
                If lnCur > vnIndex Then
                    modXML.SetAttribute(lo, "Order", lnCur - 1)

                End If
            Next
        End If

    End Sub
    Public Overrides Function ToString() As String
        Dim i As Integer, lsValue As String

        lsValue = ""
        For i = 1 To nCount()
            ' Builds the text as operator and item pairs with a leading space. For example, items
            ' A and B joined by AND give " A AND B".
            If i > 1 Then lsValue = lsValue & " " & Me.sOperator(i)
            lsValue = lsValue & " " & Me.sItem(i)

        Next
        ToString = lsValue
    End Function

    Private Function psItemKeyToName(ByVal vsKey As String) As String
        Dim loVar As VarDefinition
        Dim lcolVars As Collection

        ' The key-indexed collection is built once from the castable candidates, each added under
        ' its Key.
        If mcolVarsByKey Is Nothing Then
            Dim loUtil As New FENVEVIK.VisualScribe.Utility.Utility
            Dim loMatch As VarDefinition

            lcolVars = New Collection
            For Each loMatch In loUtil.MatchingTypesCollection( _
                                            moTemplate, _
                                            Me.moForOutputVar.DataType, MatchTypeMethod.AbleToCast)
                    lcolVars.Add(loMatch, loMatch.Key)
            Next
            mcolVarsByKey = lcolVars
        End If

        ' A key not in the collection throws. The Catch swallows this, so loVar stays Nothing and
        ' an empty name is returned.
        Try
            loVar = mcolVarsByKey.Item(vsKey)
        Catch
        End Try

        If Not loVar Is Nothing Then
            psItemKeyToName = loVar.Name
        Else
            psItemKeyToName = ""
        End If


    End Function

    Private Function psNameToKey(ByVal vsName As String) As String
        Dim loVar As VarDefinition

        ' Unlike the key cache, this uses the collection from MatchingTypesCollection as returned
        ' and looks vsName up as one of its keys.
        If mcolVarsByName Is Nothing Then
            Dim loUtil As New FENVEVIK.VisualScribe.Utility.Utility
            mcolVarsByName = loUtil.MatchingTypesCollection( _
                                            moTemplate, _
                                            Me.moForOutputVar.DataType, MatchTypeMethod.AbleToCast)
        End If

        ' A failed lookup is swallowed and gives an empty key, which the sItem setter turns into
        ' an error.
        Try
            loVar = mcolVarsByName.Item(vsName)
        Catch
        End Try

        If Not loVar Is Nothing Then
            psNameToKey = loVar.Key
        Else
            psNameToKey = ""
        End If


    End Function

End Class
