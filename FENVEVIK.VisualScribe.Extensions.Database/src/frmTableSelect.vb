' Lets the user pick a table from an OLE DB connection and returns an empty DataTable whose
' columns copy that table's schema. GetTable chooses a provider-specific handler, fills the combo
' box and shows the form modally. Pressing OK runs pGetTable, which stores the built table in
' moTable, and GetTable returns it after the dialog closes. moInpHandler must be set before
' pPopulateTables, psFixString or pCorrectType run, because each one delegates to it.
Partial Public Class frmTableSelect

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The result of the dialog, reset to Nothing on each GetTable call and filled only by
    ''' pGetTable, so a cancelled dialog returns Nothing.
    ''' </summary>
    Dim moTable As DataTable
    Dim moDB As OleDb.OleDbConnection
    Dim moInpHandler As DBServerHandler

    ''' <summary>
    ''' Errors during setup are shown in a message box, but the dialog is still shown, so the user
    ''' can cancel it.
    ''' </summary>
    Function GetTable(ByVal vfrmParent As System.Windows.Forms.Form, ByVal voDB As OleDb.OleDbConnection, _
                        ByVal vsExistingTableName As String) As DataTable

        Try
            moDB = voDB
            moTable = Nothing

            'Ensure that we are using a cached xmlfile that contains the current settings
            DBServerHandlerManager.ClearCachedXMLFile()

            Dim oMngr As New DBServerHandlerManager()

            ' The handler is looked up by the connection's provider string. When no handler
            ' matches, the warning panel is shown and the null handler is used, so later
            ' delegating calls always have an object to call.
            moInpHandler = oMngr.ImportServerTypes().Item(voDB.Provider)

            If moInpHandler Is Nothing Then
                txtWarning.Text = "You are attempting to Import Database Table data from an OLE DB driver that has not " & _
                        "been tested with Visual Scribe. The OLE DB Driver being used is:" & vbCrLf & "    " & voDB.Provider & vbCrLf & vbCrLf & _
                        "To prevent this message from appearing again, see the 'How To' section of the Visual Scribe Database Extensions Help."
                pnlWarning.Visible = True
                moInpHandler = oMngr.NullImportServerType()
            End If

            pPopulateTables(vsExistingTableName)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' ShowDialog blocks until the form closes, so moTable holds whatever cmdOK_Click built
        ' before it called Close.
        Me.ShowDialog(vfrmParent)

        Return moTable

    End Function

    ''' <summary>
    ''' Lists only rows of type TABLE from the Tables schema rowset. The connection is open only for
    ''' that query. The raw name is added to the list, but the handler-corrected name is compared
    ''' with vsCurTable to choose the initial selection.
    ''' </summary>
    Private Sub pPopulateTables(ByVal vsCurTable As String)

        Dim nCount As Integer
        Dim oTables As DataTable
        Dim lsTable As String
        Dim lnPos As Integer
        Dim lsComp As String

        moDB.Open()
        Try
            oTables = moDB.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, _
                        New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Finally
            moDB.Close()
        End Try

        cmbTables.Items.Clear()

        For nCount = 0 To oTables.Rows.Count - 1
            ' Column 2 of the OLE DB Tables schema rowset is TABLE_NAME.
            lsTable = oTables.Rows(nCount).ItemArray.GetValue(2).ToString()
            lsComp = psFixString(lsTable)
            lnPos = cmbTables.Items.Add(lsTable)

            If lsComp = vsCurTable Then
                cmbTables.SelectedIndex = lnPos
            End If
        Next

    End Sub

    Private Sub cmbTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTables.SelectedIndexChanged

        Try
            ' OK is enabled only while a table is selected.
            cmdOK.Enabled = Not (cmbTables.SelectedItem Is Nothing)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim lsTable As String
        Dim lsCheck As String

        Try
            If Not cmbTables.SelectedItem Is Nothing Then
                lsTable = CStr(cmbTables.SelectedItem)
                lsTable = psFixString(lsTable)

                If lsTable <> "" Then
                    lsCheck = lsTable

                    ' A name with a space is bracketed unless it already starts with "[", so Order
                    ' Lines becomes [Order Lines] in the SELECT statement.
                    If lsCheck.IndexOf(" ") > -1 Then
                        If Not lsCheck.StartsWith("[") Then
                            lsTable = "[" & lsTable & "]"
                        End If
                    End If

                    pGetTable(lsTable, Nothing)
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A SchemaOnly reader returns column metadata but no rows. Each schema row becomes one
    ''' DataColumn with the corrected type, nullability, size, precision and scale, and the columns
    ''' are added to moTable.
    ''' </summary>
    Private Sub pGetTable(ByVal vsTableName As String, Optional ByVal vcolOnlyFields As Collection = Nothing)

        'Gets a table schema based on the specified name
        Dim nCounter As Integer
        Dim lsCommand As String
        Dim lsFields As String = ""
        Dim oDataSet As New DataSet
        Dim oCommand As OleDb.OleDbCommand
        Dim oReader As OleDb.OleDbDataReader
        Dim lnDataTypeMappedValue As Integer
        Dim lnPrecision As Integer
        Dim lnScale As Integer
        Dim lnColSize As Integer
        Dim loColumn As DataColumn
        Dim loType As Type
        Dim loCorrectType As Type
        Dim lbAllowNulls As Boolean
        Dim lbWorkAroundProblems As Boolean = False
        Dim loTable As DataTable
        Dim loColsCol As Collection
        Dim loDS As DataSet
        Dim loSchemaRow As DataRow

        'Build multipart command to recreate original command object
        If vcolOnlyFields Is Nothing Then
            lsFields = "*"
        Else
            For nCounter = 1 To vcolOnlyFields.Count
                lsFields += IIf(nCounter = 1, "", ",") & vcolOnlyFields.Item(nCounter)
            Next
        End If

        ' For example, "SELECT * FROM [Order Lines]", or "SELECT A,B FROM T" on the retry with an
        ' explicit field list.
        lsCommand = "SELECT " & lsFields & " FROM " & vsTableName
        oCommand = New OleDb.OleDbCommand(lsCommand, moDB)
        moDB.Open()

        Try

            'This call can return an error code which we can work with
            oReader = oCommand.ExecuteReader(CommandBehavior.SchemaOnly)

            'This will pull back all the schema information
            loTable = oReader.GetSchemaTable()

            oDataSet.Tables.Add(loTable)
            moTable = New DataTable(vsTableName)

        Catch e As OleDb.OleDbException

            ' The fallback runs only on the first attempt, which selects *. It reads the Columns
            ' schema rowset and retries with only those columns whose item 13 is non-numeric or
            ' -1. If the retry also fails, it rethrows, because vcolOnlyFields is then set.
            Try
                'This is a cheesy hack to account for a Coolgen Driver bug
                'It allows a table with calculated fields to be pulled back

                If vcolOnlyFields Is Nothing = False Then Throw e

                lbWorkAroundProblems = True
                loTable = moDB.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, _
                            New Object() {Nothing, Nothing, vsTableName.Trim("["c, "]"c), Nothing})

                ' The recursive call opens the connection itself, so it must be closed here first.
                moDB.Close()

                'Compile a list of the columns to select
                loColsCol = New Collection

                For Each loSchemaRow In loTable.Rows
                    If pnGetNumericValue(loSchemaRow.Item(13), -1) = -1 Then
                        loColsCol.Add(psFixString(loSchemaRow.Item(3).ToString()), Nothing, Nothing, Nothing)
                    End If
                Next

                ' The recursive call creates and fills moTable. The outer call then continues
                ' below with lbWorkAroundProblems set and loTable holding every column.
                pGetTable(vsTableName, loColsCol)

            Catch ez As Exception
                Try
                    moDB.Close()
                Catch
                End Try
                Throw ez
            End Try

        Catch ex As Exception
            Try
                moDB.Close()
            Catch
            End Try
            Throw ex

        End Try


        moDB.Close()

        For Each loSchemaRow In loTable.Rows

            With loSchemaRow

                ' In the fallback pass, columns the retry already created are found by name and
                ' skipped. Any other column starts as String and is corrected by the handler using
                ' the size, precision and scale from the rowset.
                If lbWorkAroundProblems = True Then

                    'Get data from schema
                    lnColSize = pnGetNumericValue(.Item(13), -1) 'CHARACTER_MAXIMUM_LENGTH
                    loColumn = moTable.Columns(psFixString(.Item(3).ToString())) 'The column Name

                    If loColumn Is Nothing Then
                        loColumn = New DataColumn(psFixString(.Item(3).ToString()))
                        lnPrecision = pnGetNumericValue(.Item(15), -1) 'NUMERIC_PRECISION
                        lnScale = pnGetNumericValue(.Item(16), -1) 'NUMERIC_SCALE
                        lnDataTypeMappedValue = pnGetNumericValue(.Item(11), -1) 'DATA_TYPE
                        lbAllowNulls = CBool(.Item(10)) 'IS_NULLABLE
                        loType = GetType(String)

                        'Corrects the type and paramters etc
                        loCorrectType = loType
                        pCorrectType(loCorrectType, lnPrecision, lnScale, lnColSize)

                    Else
                        loColumn = Nothing

                    End If

                Else
                    'Get data from schema

                    loColumn = New DataColumn(psFixString(.Item("ColumnName")))

                    lnPrecision = CInt(.Item("NumericPrecision"))
                    lnScale = CInt(.Item("NumericScale"))
                    lnColSize = CInt(.Item("ColumnSize"))
                    lnDataTypeMappedValue = CInt(.Item("ProviderType"))
                    loType = CType(.Item("DataType"), Type)

                    lbAllowNulls = CBool(.Item("AllowDBNull"))
                    loCorrectType = loType
                    pCorrectType(loCorrectType, lnPrecision, lnScale, lnColSize)
                End If


                ' When loColumn is Nothing, the column already exists in moTable, and adding it
                ' again would fail.
                If Not loColumn Is Nothing Then

                    loColumn.DataType = loCorrectType
                    loColumn.AllowDBNull = lbAllowNulls

                    ' A failure to set the column size is ignored, so the column is still added.
                    Try
                        modDalnoRex.ColumnSize(loColumn) = lnColSize
                    Catch
                    End Try

                    ' Precision and scale have no DataColumn property, so they are stored as
                    ' extended properties.
                    loColumn.ExtendedProperties.Add("Precision", lnPrecision)
                    loColumn.ExtendedProperties.Add("Scale", lnScale)
                    moTable.Columns.Add(loColumn)
                End If

            End With

        Next

        ' A new DataSet is created only when the table does not already belong to one.
        If moTable.DataSet Is Nothing Then
            loDS = New DataSet
            loDS.Tables.Add(moTable)
        End If

    End Sub

    Private Sub pCorrectType(ByRef roType As Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer)

        moInpHandler.CorrectType(roType, rnPrecision, rnScale, rnColSize)

    End Sub

    ''' <summary>
    ''' Passes the name through the handler's CorrectTableName and returns the local copy, so a
    ''' change is visible only if that method writes back through its parameter.
    ''' </summary>
    Private Function psFixString(ByVal vsDodgyString As String) As String

        moInpHandler.CorrectTableName(vsDodgyString)

        Return vsDodgyString

    End Function


    ''' <summary>
    ''' Any value CInt rejects, such as DBNull, yields vnDefault. The callers pass -1 as the "no
    ''' value" marker.
    ''' </summary>
    Private Function pnGetNumericValue(ByVal voValue As Object, ByVal vnDefault As Integer) As Integer

        Try
            pnGetNumericValue = CInt(voValue)
        Catch
            pnGetNumericValue = vnDefault
        End Try

    End Function

    ''' <summary>
    ''' The height is the bottom of pnlMain minus pnlBottom's height plus 100. For example, a top of
    ''' 10, a height of 300 and a bottom panel of 40 give 370.
    ''' </summary>
    Private Sub frmTableSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Size = New Size(Me.ClientSize.Width, _
            pnlMain.Top + pnlMain.Height - Me.pnlBottom.Height + 100)

    End Sub
End Class 'frmTableSelect
