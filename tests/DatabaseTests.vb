Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' The database plug-ins (Database, with StandardDBServers' MySQL handlers) used as the host uses them, against the
''' MariaDB test database that .ci/run loads (tests/data/testdb.sql): a template with a database
''' connection (DB), a database type selection (G) and database tables (T) generated in memory.
''' </summary>
Public Class DatabaseTests

    Private moDoc As Document
    Private moTemplate As ScriptTemplate

    Public Sub New()
        EnsureTrialInstalled()
        moDoc = New Document
        moDoc.InitNew("")
        moTemplate = moDoc.Libraries.Add("Sample").Templates.Add("Standard Template")
        moTemplate.Properties.Add("DB").DataType = "OLEDBConnection"
        moTemplate.Properties.Add("G").DataType = "DBSelection"
        moTemplate.Properties.Item("G").Configuration.XMLNode.InnerXml = "<ITEMS><ITEM Display=""MySQL"" ItemValue=""MySQL 4.0""/></ITEMS>"
        moTemplate.Properties.Add("T").DataType = "DBTables"
        Dim loRefs As VarDefinitionReferenceDictionary = moTemplate.Properties.Item("T").DesignTimeSettings.References
        loRefs.Item("DB").ReferenceKey = moTemplate.Properties.Item("DB").Key
        loRefs.Item("GENTYPE").ReferenceKey = moTemplate.Properties.Item("G").Key
        loRefs.Save()
    End Sub

    ' An element whose DB is set to the connection string, as the engine sets a property's text.
    Private Function poConnected(ByVal vsScript As String) As Element
        Dim loXML As New Xml.XmlDocument
        loXML.LoadXml("<SCRIPT>" & vsScript & "</SCRIPT>")
        moTemplate.Script(1) = loXML.DocumentElement
        Dim loElem As Element = moDoc.DocumentElement.SubElements("").Add(moTemplate.Key)
        CType(loElem.PropertyNode("DB"), TextSettableNode).TextValue = TestConnectionString
        Return loElem
    End Function

    ' Generating for MySQL, T gets every table of the database, as frmDatabaseTablesDefine's Add does.
    Private Function poImported(ByVal vsScript As String) As Element
        Dim loElem As Element = poConnected(vsScript)
        Dim loGenFor As Object = loElem.PropertyNode("G").ValueObject("")
        loGenFor.SetSelectedValue("MySQL 4.0")
        loGenFor.Save()
        Dim loTables As Object = loElem.PropertyNode("T").ValueObject("")
        Dim loDB As Object = loTables.DBConnection
        loTables.Tables = loDB.ImportTables(loDB.ImportHandler.ExistingTables(loDB.DatabaseConnection))
        loTables.Save()
        Return loElem
    End Function

    <Fact>
    Public Sub Connection_GeneratesItsFunctions()
        Assert.Matches("^True\|vstest on [^|]+\|libmaodbc\.so\|\d+\.\d+", GeneratedText(moDoc, poConnected( _
            "<TOKEN Name=""DB.ISCONNECTED""/><T>|</T><TOKEN Name=""DB.DBNAME""/><T>|</T><TOKEN Name=""DB.PROVIDER""/><T>|</T><TOKEN Name=""DB.SERVERVERSION""/>")))
    End Sub

    <Fact>
    Public Sub Connection_WrongPassword_ReportsTheDriversError()
        Dim loNode As TextSettableNode = CType(poConnected("").PropertyNode("DB"), TextSettableNode)
        Dim loError As Exception = Assert.ThrowsAny(Of Common.DbException)(Sub() loNode.TextValue = Text.RegularExpressions.Regex.Replace(TestConnectionString, "Pwd=[^;]*", "Pwd=wrong"))
        Assert.Contains("Access denied", loError.Message)
    End Sub

    <Fact>
    Public Sub SavedConnection_SurvivesAReloadOfTheSettingsFile()
        Dim loNode As Node = poConnected("").PropertyNode("DB")
        Dim loList As Object = CObj(loNode.ValueObject("")).ConnectionList
        Dim loItem As Object = Activator.CreateInstance(loList.GetType.Assembly.GetType("FENVEVIK.VisualScribe.Extensions.Database.DBConnectionItem"), "vstest " & Guid.NewGuid.ToString, TestConnectionString)
        loList.Add(loItem)
        loList.ConnectionForNode(loNode) = loItem
        loList.Save()
        Try
            Dim loReloaded As Object = Activator.CreateInstance(loList.GetType).ConnectionForNode(loNode)
            Assert.Equal(loItem.Name, loReloaded.Name)
            Assert.Equal(TestConnectionString, loReloaded.ConnectionStr)
        Finally
            loList.Remove(loItem)
            loList.Save()
        End Try
    End Sub

    <Fact>
    Public Sub Import_GivesBothTablesWithTheirKeysAndIndexes()
        Dim loSet As DataSet = CObj(poImported("").PropertyNode("T").ValueObject("")).Tables
        Dim loCustomer As DataTable = loSet.Tables("vstest.customer")
        Dim loOrders As DataTable = loSet.Tables("vstest.orders")
        Assert.Equal("customer_id", loCustomer.PrimaryKey.Single.ColumnName)
        Assert.Equal("order_id", loOrders.PrimaryKey.Single.ColumnName)
        Assert.Equal("name", CType(loCustomer.Constraints("ix_customer_name"), UniqueConstraint).Columns.Single.ColumnName)
        Dim loFK As ForeignKeyConstraint = CType(loOrders.Constraints("fk_orders_customer"), ForeignKeyConstraint)
        Assert.Same(loCustomer.Columns("customer_id"), loFK.RelatedColumns.Single)
        Assert.Same(loOrders.Columns("customer_id"), loFK.Columns.Single)
        Assert.Equal({GetType(Integer), GetType(Integer), GetType(Date), GetType(Decimal)}, loOrders.Columns.Cast(Of DataColumn).Select(Function(c) c.DataType))
    End Sub

    <Fact>
    Public Sub TableFunctions_GenerateFromTheImportedTables()
        Assert.Equal("vstest.customer(`customer_id` int AUTO_INCREMENT NOT NULL, name varchar(50) NOT NULL, email varchar(100), ) pk `customer_id` uk `ix_customer_name` fk  ix ; " & _
                     "vstest.orders(`order_id` int AUTO_INCREMENT NOT NULL, `customer_id` int NOT NULL, ordered date NOT NULL, amount decimal(10, 2) NOT NULL DEFAULT 0.00, ) " & _
                     "pk `order_id` uk  fk `customer_id`->vstest.customer ix `ix_orders_ordered`; ", GeneratedText(moDoc, poImported( _
            "<TOKEN Name=""T.TABLES""><SCRIPT><TOKEN Name=""T.TABLE.NAME""/><T>(</T>" & _
            "<TOKEN Name=""T.TABLE.FIELDS""><SCRIPT><TOKEN Name=""T.TABLE.FIELD.FIELDDEF""/><T>, </T></SCRIPT></TOKEN>" & _
            "<T>) pk </T><TOKEN Name=""T.TABLE.PRIMARYKEY""><SCRIPT><TOKEN Name=""T.TABLE.KEY.COLUMNLIST""/></SCRIPT></TOKEN>" & _
            "<T> uk </T><TOKEN Name=""T.TABLE.UNIQUEKEYS""><SCRIPT><TOKEN Name=""T.TABLE.KEY.KEYNAME""/></SCRIPT></TOKEN>" & _
            "<T> fk </T><TOKEN Name=""T.FOREIGNKEYS""><SCRIPT><TOKEN Name=""T.FOREIGNKEY.COLUMNLIST""/><T>-&gt;</T><TOKEN Name=""T.FOREIGNKEY.RELATEDTABLENAME""/></SCRIPT></TOKEN>" & _
            "<T> ix </T><TOKEN Name=""T.TABLE.INDEXES""><SCRIPT><TOKEN Name=""T.TABLE.INDEX.NAME""/></SCRIPT></TOKEN><T>; </T></SCRIPT></TOKEN>")))
        Assert.Equal("--vstest.customer;--vstest.orders;", GeneratedText(moDoc, poImported( _
            "<TOKEN Name=""T.TABLES""><SCRIPT><TOKEN Name=""T.TABLESREV""><SCRIPT><T>-</T></SCRIPT></TOKEN><TOKEN Name=""T.TABLE.NAME""/><T>;</T></SCRIPT></TOKEN>")))
    End Sub

End Class
