Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' DDL from tables (the sample library's "Database Tables" template, MySQL handler), a table
''' defined by hand in the structure editor, and a SELECT result set, on the MariaDB test database.
''' </summary>
Public Class DatabaseDDLTests

    Private moDoc As Document
    Private moLib As Library

    Public Sub New()
        EnsureTrialInstalled()
        moDoc = New Document
        moDoc.InitNew("")
        moLib = moDoc.Libraries.Add("Sample")
    End Sub

    ' An element of a new template with a connection DB, a MySQL selection G and the given
    ' properties (name, type ...), each referring to DB, G and the one before it (SQLSOURCE).
    Private Function poElement(ByVal vsScript As String, ByVal ParamArray vasProps() As String) As Element
        Dim loTemplate As ScriptTemplate = moLib.Templates.Add("Standard Template")
        loTemplate.Properties.Add("DB").DataType = "OLEDBConnection"
        loTemplate.Properties.Add("G").DataType = "DBSelection"
        loTemplate.Properties.Item("G").Configuration.XMLNode.InnerXml = "<ITEMS><ITEM Display=""MySQL"" ItemValue=""MySQL 4.0""/></ITEMS>"
        For lnProp As Integer = 0 To vasProps.Length - 1 Step 2
            loTemplate.Properties.Add(vasProps(lnProp)).DataType = vasProps(lnProp + 1)
            Dim loRefs As VarDefinitionReferenceDictionary = loTemplate.Properties.Item(vasProps(lnProp)).DesignTimeSettings.References
            Dim loTargets As New Dictionary(Of String, String) From {{"DB", "DB"}, {"GENTYPE", "G"}, {"SQLSOURCE", vasProps(Math.Max(lnProp - 2, 0))}}
            For Each loEntry As DictionaryEntry In loRefs
                loRefs.Item(CStr(loEntry.Key)).ReferenceKey = loTemplate.Properties.Item(loTargets(CStr(loEntry.Key))).Key
            Next
            loRefs.Save()
        Next
        Dim loXML As New Xml.XmlDocument
        loXML.LoadXml("<SCRIPT>" & vsScript & "</SCRIPT>")
        loTemplate.Script(1) = loXML.DocumentElement
        Return poConnected(loTemplate)
    End Function

    ' An element of the template, connected to the test database and generating for MySQL.
    Private Function poConnected(ByVal voTemplate As ScriptTemplate) As Element
        Dim loElem As Element = moDoc.DocumentElement.SubElements("").Add(voTemplate.Key)
        CType(loElem.PropertyNode("DB"), TextSettableNode).TextValue = TestConnectionString
        Dim loGenFor As Object = loElem.PropertyNode(voTemplate.Properties.Item(2).Name).ValueObject("")
        loGenFor.SetSelectedValue("MySQL 4.0")
        loGenFor.Save()
        Return loElem
    End Function

    <Fact>
    Public Sub SampleTemplate_WritesCreateTableForMySQL()
        Dim loElem As Element = poConnected(Enumerable.Range(1, moLib.Templates.Count).Select(Function(i) moLib.Templates.Item(i)).Single(Function(t) t.Name = "Database Tables"))
        Dim loTables As Object = loElem.PropertyNode("Tables").ValueObject("")
        Dim loDB As Object = loTables.DBConnection
        loTables.Tables = loDB.ImportTables(loDB.ImportHandler.ExistingTables(loDB.DatabaseConnection))
        loTables.Save()
        Dim lsScript As String = GeneratedText(moDoc, loElem)
        Assert.Matches("^-- vstest on 127\.0\.0\.1, server version \d+\.\d+", lsScript)
        Assert.Equal(String.Join(vbCrLf, {"CREATE TABLE vstest.customer (", _
            "  `customer_id` int AUTO_INCREMENT NOT NULL,", "  name varchar(50) NOT NULL,", "  email varchar(100),", _
            "  PRIMARY KEY (`customer_id`),", "  UNIQUE KEY `ix_customer_name` (name)", ");", _
            "CREATE TABLE vstest.orders (", _
            "  `order_id` int AUTO_INCREMENT NOT NULL,", "  `customer_id` int NOT NULL,", "  ordered date NOT NULL,", "  amount decimal(10, 2) NOT NULL DEFAULT 0.00,", _
            "  PRIMARY KEY (`order_id`),", "  INDEX `ix_orders_ordered` (ordered),", _
            "  CONSTRAINT `fk_orders_customer` FOREIGN KEY (`customer_id`) REFERENCES vstest.customer (`customer_id`)", ");", ""}), lsScript.Substring(lsScript.IndexOf(vbCrLf) + 2))
    End Sub

    <Fact>
    Public Sub ManualTable_StructureEditorGivesItsFieldDefinitions()
        Dim loElem As Element = poElement("<TOKEN Name=""T.TABLES""><SCRIPT><TOKEN Name=""T.TABLE.NAME""/><T>(</T><TOKEN Name=""T.TABLE.FIELDS""><SCRIPT><TOKEN Name=""T.TABLE.FIELD.FIELDDEF""/><T>; </T></SCRIPT></TOKEN><T>)</T></SCRIPT></TOKEN>", "T", "DBTables")
        Dim loTables As Object = loElem.PropertyNode("T").ValueObject("")
        Dim loSet As New DataSet
        loSet.Tables.Add(ptTypedInStructureEditor(loTables).Clone())
        loTables.Tables = loSet
        loTables.Save()
        Assert.Equal("note(`note_id` int AUTO_INCREMENT NOT NULL; body varchar(200) DEFAULT 'x'; )", GeneratedText(moDoc, loElem))
    End Sub

    ' The table "note" as typed into the structure editor (ucTableDesign), cell by cell as the grid
    ' enters them (its ColumnChanged fills in length and column ID).
    Private Function ptTypedInStructureEditor(ByVal voPlugInObject As Object) As DataTable
        Dim loDesign As Object = Activator.CreateInstance(CObj(voPlugInObject).GetType.Assembly.GetType("FENVEVIK.VisualScribe.Extensions.Database.ucTableDesign"))
        Try
            loDesign.Init(Nothing, New DataTable("NewTable"))
            Dim loFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim loSchema As DataTable = CObj(loDesign.GetType.GetProperty("dgTable", loFlags).GetValue(loDesign)).Table
            For Each loCells As Object() In {New Object() {"note_id", "System.Int32", "AllowNulls", False, "Identity", True}, New Object() {"body", "System.String", "Length", 200, "Default", "'x'"}}
                Dim loRow As DataRow = loSchema.NewRow
                loRow("ColumnName") = loCells(0)
                loRow("DataType") = loCells(1)
                loRow(CStr(loCells(2))) = loCells(3)
                loRow(CStr(loCells(4))) = loCells(5)
                loSchema.Rows.Add(loRow)
            Next
            CType(loDesign.GetType.GetProperty("txtTableName", loFlags).GetValue(loDesign), TextBox).Text = "note"
            Return loDesign.Table()
        Finally
            loDesign.Dispose()
        End Try
    End Function

    ' A name typed on the structure editor's new-row line (Edit Table) starts a new field: the last
    ' field keeps its name.
    <Fact>
    Public Sub StructureEditor_NameOnTheNewRowLine_LeavesTheLastFieldAlone()
        Dim loTable As New DataTable("customer")
        loTable.Columns.Add("id", GetType(Integer))
        loTable.Columns.Add("email", GetType(String))
        Dim loDesign As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(IO.Path.Combine(RunFolder, "Visual Scribe Components", _
            "FENVEVIK.VisualScribe.Extensions.Database.dll")).GetType("FENVEVIK.VisualScribe.Extensions.Database.ucTableDesign"))
        Using loForm As New Form
            loForm.Controls.Add(loDesign)
            loDesign.Init(Nothing, loTable)
            loForm.Show()
            Dim loGrid As DataGridView = loDesign.GetType.GetProperty("dgTable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(loDesign)
            Dim lnName As Integer = loGrid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "ColumnName").Index
            loGrid.CurrentCell = loGrid(lnName, loGrid.NewRowIndex)
            loGrid.BeginEdit(True)
            loGrid.EditingControl.Text = "phone"
            loGrid.CurrentCell = loGrid(lnName + 1, loGrid.NewRowIndex)
            Assert.Equal("id,email", String.Join(",", CType(CObj(loGrid).Table, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("ColumnName"))))
        End Using
    End Sub

    <Fact>
    Public Sub DesignTimeTable_GeneratesTheTableSetInTheTemplate()
        Dim loElem As Element = poElement("<TOKEN Name=""T.NAME""/><T>(</T><TOKEN Name=""T.FIELDS""><SCRIPT><TOKEN Name=""T.FIELD.FIELDDEF""/><T>; </T></SCRIPT></TOKEN><T>)</T>", "T", "DBTableDT")
        ' As the template editor's Edit Schema button stores the structure editor's table.
        Dim loSettings As Object = moLib.Templates.Item(moLib.Templates.Count).Properties.Item("T").DesignTimeSettings
        loSettings.Table = ptTypedInStructureEditor(loSettings)
        loSettings.Save()
        Assert.Equal("note(`note_id` int AUTO_INCREMENT NOT NULL; body varchar(200) DEFAULT 'x'; )", GeneratedText(moDoc, loElem))
    End Sub

    <Fact>
    Public Sub SelectResultSet_GivesRowsAndFields_AndRefusesOtherStatements()
        Dim loElem As Element = poElement("<TOKEN Name=""S.ROWCOUNT""/><T>:</T><TOKEN Name=""S.ROWS""><SCRIPT><TOKEN Name=""S.FIELDS""><SCRIPT><TOKEN Name=""S.FIELD.VALUE""/><T>,</T></SCRIPT></TOKEN><T>;</T></SCRIPT></TOKEN>", "Q", "SimpleText", "S", "SQLSelect")
        CType(loElem.PropertyNode("Q"), TextSettableNode).TextValue = "select name, email from customer order by customer_id"
        Assert.Equal("2:Ann,ann@example.org,;Bob,,;", GeneratedText(moDoc, loElem))
        CType(loElem.PropertyNode("Q"), TextSettableNode).TextValue = "show tables"
        Assert.Contains("not a SELECT statement", GeneratedText(moDoc, loElem))
        loElem = poElement("<TOKEN Name=""S.ROWS""><SCRIPT><TOKEN Name=""S.FIELDS""><SCRIPT><TOKEN Name=""S.FIELD.SQLVALUE""/></SCRIPT></TOKEN></SCRIPT></TOKEN>", "Q", "SimpleText", "S", "SQLSelect")
        CType(loElem.PropertyNode("Q"), TextSettableNode).TextValue = "select cast('14:30:05' as time) t"
        Assert.Equal("'14:30:05'", GeneratedText(moDoc, loElem))
    End Sub

End Class
