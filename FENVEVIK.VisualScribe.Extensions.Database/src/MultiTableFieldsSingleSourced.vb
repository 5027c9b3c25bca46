' Keeps a field selection spanning several database tables in a SELECTED child of a property's
' XML. The constructor first loads every table the value object references, keyed by reference
' key, and then locates SELECTED. Both must be done before fields are read back, because each
' saved field is resolved against those tables. Save rewrites SELECTED as one FIELD element per
' selected field. InitSelectedFields reads it back and drops entries whose table, column or field
' can no longer be found, using FieldNotFoundException only to skip such entries.
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utilities

Friend Class MultiTableFieldsSingleSourced
    Inherits MultiTableFields

    ' ----------------------------------------------------------------
    ' The XML Node that represents the selection segment
    ' ----------------------------------------------------------------
    Private moCurField As XmlNode

    ''' <summary>
    ''' Property XML root holding the SELECTED child; Save replaces that child under it.
    ''' </summary>
    Private moRoot As XmlNode
    Private moSelected As XmlNode

    ''' <summary>
    ''' Value object whose numbered table references pGetTables walks.
    ''' </summary>
    Private moInfo As ParserValueObjectWithTableSelect

    ' ----------------------------------------------------------------
    ' Initialise new instance
    ' ----------------------------------------------------------------
    Sub New(ByVal voInfo As ParserValueObjectWithTableSelect, ByVal voPropertyXML As XmlNode)

        MyBase.New()
        moRoot = voPropertyXML
        moInfo = voInfo
        ' Tables are loaded before the XML node is located, and both before any selected field is
        ' looked up.
        pInitTables()
        pInit()
    End Sub

    ' ----------------------------------------------------------------
    ' Initialise from XML
    ' ----------------------------------------------------------------
    Private Sub pInit()


        moSelected = AddSingleNode(moRoot, "SELECTED")

    End Sub

    ' ----------------------------------------------------------------
    ' Save selection to XML
    ' ----------------------------------------------------------------
    Public Overrides Sub Save()

        ' Dropping and recreating SELECTED keeps stale FIELD entries from surviving; e.g.
        ' deselecting a field and saving leaves no FIELD for it.
        moRoot.RemoveChild(moSelected)
        pInit()

        Dim loField As FieldInfo
        Dim loXMLNode As XmlNode

        For Each loField In SelectedFields()
            loXMLNode = AddNode(moSelected, "FIELD")
            SetAttribute(loXMLNode, "Table", loField.TableKey)
            ' Names are stored lower-cased; reading back still finds the column because
            ' DataColumnCollection lookup by name falls back to a case-insensitive match.
            SetAttribute(loXMLNode, "Name", LCase(loField.Column.ColumnName))
        Next

    End Sub

    ' ----------------------------------------------------------------
    ' Return the XML node to collect the data from
    ' ----------------------------------------------------------------
    Protected Overridable Function DataXML() As XmlNode
        ' Overridable so a subclass can read selections from another node; Save still writes to
        ' moSelected.
        Return moSelected
    End Function

    ' ----------------------------------------------------------------
    ' Initialise from XML Data
    ' ----------------------------------------------------------------
    Protected Overrides Sub InitSelectedFields()

        pGetSelectedFields()

    End Sub

    ' ----------------------------------------------------------------
    ' Identify the list of selected fields
    ' ----------------------------------------------------------------
    Private Sub pGetSelectedFields()

        Dim loWorkCol As New Collection
        Dim loXMLNode As XmlNode

        SelectedFields.Clear()

        ' First pass: each saved FIELD is turned into a FieldInfo and collected by its unique id;
        ' a failure to find its table, column or field skips that entry.
        For Each loXMLNode In DataXML.SelectNodes("FIELD")
            Dim lsTableKey As String
            Dim loTable As DataTable
            Dim loException As Exception
            Dim loColumn As DataColumn
            Dim loFI As FieldInfo

            lsTableKey = GetAttribute(loXMLNode, "Table")

            Try
                loTable = Nothing
                ' An exception here, or a Nothing result, leaves loTable Nothing and the entry is
                ' skipped.
                loTable = Tables().Item(lsTableKey)
            Catch loException
                ' skip
            End Try

            If Not loTable Is Nothing Then
                Try
                    loColumn = loTable.Columns.Item(GetAttribute(loXMLNode, "Name"))

                    If Not loColumn Is Nothing Then
                        loFI = TableField(lsTableKey, loColumn.Ordinal)
                        If loFI Is Nothing Then
                            ' Thrown only to reach the catch below and skip this entry.
                            Throw New FieldNotFoundException("Field not found")
                        Else
                            loWorkCol.Add(loFI, loFI.UniqueId)
                        End If
                    End If
                Catch loNotFoundException As FieldNotFoundException
                    ' skip
                End Try
            End If
        Next

        ' assert loWorkCol contains _all_ and ONLY valid fields in correct order of selection
        Dim dtable As System.Collections.DictionaryEntry
        Dim dtab As System.Data.DataTable
        Dim dcol As System.Data.DataColumn
        Dim tableKey As String
        Dim fi As FieldInfo

        ' Second pass: every table and column is walked in the order Tables() enumerates them, and
        ' only ids present in loWorkCol are kept, so the result follows that order, not the XML's.
        ' E.g. FIELD entries B.x then A.y, with A enumerated first, give A.y then B.x. The key
        ' built by FieldInfo.UniqueId must equal loFI.UniqueId; a missing key makes the Collection
        ' lookup throw, which skips the column.
        For Each dtable In Tables()
            dtab = dtable.Value
            For Each dcol In dtab.Columns

                tableKey = FieldInfo.UniqueId(dtable.Key, dcol.ColumnName)
                fi = Nothing
                Try
                    fi = loWorkCol(tableKey)
                    SelectedFields.Add(fi)
                Catch
                    ' skip
                End Try

            Next
        Next


    End Sub

    ' ----------------------------------------------------------------
    ' Initialise all tables
    ' ----------------------------------------------------------------
    Private Sub pInitTables()

        pGetTables(moInfo)

    End Sub

    ' ----------------------------------------------------------------
    ' Recurse through nested data
    ' ----------------------------------------------------------------
    Private Sub pGetTables(ByVal voInfo As ParserValueObjectWithTableSelect)


        Dim liTableRefIndex As Integer
        Dim loTableRef As NodeReference
        Dim loTable As DBTableInfo

        liTableRefIndex = 0


        ' Reference indexes start at 1, and the loop ends at the first index where TableRef throws
        ' or returns Nothing; e.g. with refs 1 and 2 present and 3 missing, two passes add tables
        ' and the third exits, and refs after a gap are never reached.
        Do While True

            loTableRef = Nothing
            Try
                liTableRefIndex = liTableRefIndex + 1
                loTableRef = voInfo.TableRef(liTableRefIndex)
            Catch loEx As Exception
                ' if OOR - no more refs then drop out
            End Try

            ' out of bounds means no more
            If loTableRef Is Nothing Then
                ' drop out
                Exit Do
            End If

            loTable = Nothing
            Try
                ' A reference whose node yields no 'DBTable' is skipped, but the loop carries on
                ' with the next index.
                loTable = loTableRef.FindNodeRef.ValueObject("DBTable")
            Catch loEx As Exception
                ' skip
            End Try

            If Not loTable Is Nothing Then
                ' Lookup by the nodereference variable key, not by name
                Dim NodeName As String
                ' The reference key is what Tables().Item and TableField receive when FIELD
                ' entries are read back.
                NodeName = loTableRef.VarDefinitionReference.ReferenceKey
                Tables().Add(loTable.Table, NodeName)
            End If

        Loop


    End Sub
End Class

''' <summary>
''' Carries only a message; pGetSelectedFields throws and catches it to skip one saved entry.
''' </summary>
Friend Class FieldNotFoundException
    Inherits ApplicationException

    Sub New(ByVal vsMessage As String)
        MyBase.New(vsMessage)
    End Sub

End Class
