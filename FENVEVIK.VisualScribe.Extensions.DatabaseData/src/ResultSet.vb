' Extends the database table parser so a query result can be walked in script: .ROWS runs its one
' inner script once per DataRow, and the FIELD.* and ROW.* functions read the row held in
' moRowProc. moRowProc is set only while such a loop runs and is restored afterwards, so loops can
' nest. Whole-set functions (.XML, .SCHEMA, .XMLWITHSCHEMA, .ROWCOUNT) read TableInfo.Table
' directly, and any other function name goes to the base parser. Casting turns the data into
' SimpleText as DataSet XML or rewraps the base table type, and routes other types through the
' base class first. Option Compare Text makes every function and type name here match without
' regard to case, so "rows" selects the .ROWS branch.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic

Imports FENVEVIK.VisualScribe.Engine

<Description("Parser class for 'Result Set' data type.")> _
Public Class ResultSet
	Inherits Extensions.Database.DBTable

	''' <summary>
	''' Loop state of the innermost running .ROWS call, holding the current DataRow and its
	''' position. It is swapped out and restored around each loop, so it is Nothing whenever no
	''' .ROWS loop of this parser is running.
	''' </summary>
	Private moRowProc As FENVEVIK.VisualScribe.Utility.LoopProcessor

	Public Sub New()
	
		MyBase.New()
		
		KeyValid.CheckCurrentLicence()
	End Sub
	
    ''' <summary>
    ''' Protected accessors for derived parsers. They read moRowProc, so they are only meaningful
    ''' while a .ROWS loop is generating its inner script.
    ''' </summary>
    <Description("Returns the (1-based) current row number when inside the .ROWS loop.")> _
    Protected Function CurrentRowPosition() As Long
        Return moRowProc.Position
    End Function

    <Description("Returns the current row when inside the .ROWS loop.")> _
    Protected Function CurrentRow() As DataRow
        Return CType(moRowProc.CurrentItem, DataRow)
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("rset")
    End Function

    Public Overrides Function HelpFile() As String
        Return DraviLiaHelpFile()
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        ' This string is the key that casts match on, and a derived parser's MyBase.NativeType()
        ' returns it.
        Return "DBTableWithData"
    End Function

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Result Set"
    End Function

    Public Overrides Function DesignDataObject() As Object
        Return Nothing
    End Function

    Public Overrides Function DisplayDataObject() As Object
        ' A new selection control is built on every call. No design or edit control is offered.
        Return New ucSelectResultSet
    End Function

    Public Overrides Function EditDataObject() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Extends the base list, so scripts can still use every base function. Names added here are
    ''' dispatched in Generate, and the rest fall to its Case Else.
    ''' </summary>
    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        Dim oColl As Collection
        oColl = MyBase.FunctionName(voContextTemplate)

        oColl.Add(New ParserFunction("ROWS", "Loops through each record returned by the query"))
        oColl.Add(New ParserFunction("FIELD.VALUE", _
            "Returns the value of the current Field for the current row."))
        oColl.Add(New ParserFunction("FIELD.ISNULL", _
            "Returns 'True' if the current value is a null value."))
        oColl.Add(New ParserFunction("FIELD.SQLVALUE", _
            "Returns the value in SQL format of the current Field for the current row."))
        oColl.Add(New ParserFunction("ROW.ISLAST", "Returns 'True' if this is the last row in the .ROWS loop."))
        oColl.Add(New ParserFunction("XML", "Returns an XML string representing the entire result set."))
        oColl.Add(New ParserFunction("XMLWITHSCHEMA", "Returns an XML string representing the data and schema of the result set."))
        oColl.Add(New ParserFunction("SCHEMA", "Returns an XML string representing the schema of the result set."))
        oColl.Add(New ParserFunction("ROW.POSITION", "Returns the position of the current row within the Result Set."))
        oColl.Add(New ParserFunction("ROWCOUNT", "Returns the number of rows in the Result Set."))

        Return oColl
    End Function

    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
        <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
        <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
        <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
        <Description("The target Output Script.")> ByVal voScript As ScriptOutput)

        ' Both the info object and its Table are checked, since every function below reads the
        ' table.
        If TableInfo Is Nothing OrElse TableInfo.Table Is Nothing Then
            'No table is available
            voScript.ScriptError("No table is available")
        End If

        Dim oTable As DataTable = TableInfo.Table

        ' Paired with ResetWarningScript in the outer Finally. That Finally also runs on each Exit
        ' Sub inside the Try and on exceptions, so the setting made here does not outlive this
        ' call.
        TableInfo.GenerateFor().SetWarningScript(voScript)

        Try
            Select Case vsFunction
                ' GetXml serialises the whole DataSet that owns the table, not only this table.
                ' .SCHEMA gives the XSD of the same DataSet.
                Case "XML"
                    voScript.ScriptWrite(oTable.DataSet.GetXml)
                    Exit Sub
                Case "SCHEMA"
                    voScript.ScriptWrite(oTable.DataSet.GetXmlSchema)
                    Exit Sub
                Case "XMLWITHSCHEMA"
                    ' WriteSchema puts the inline XSD ahead of the data in one document, so the
                    ' column types travel with the rows.
                    Dim oWriter As New System.IO.StringWriter
                    oTable.DataSet.WriteXml(oWriter, XmlWriteMode.WriteSchema)
                    voScript.ScriptWrite(oWriter.ToString)
                    Exit Sub
                Case "ROWS"
                    ' The loop body is the single inner script, and vcolScripts(1) is the one
                    ' generated for each row.
                    If vcolScripts.Count <> 1 Then
                        voScript.ScriptError( _
                            "Function ." & vsFunction & " requires one sub-Script Parameter")
                    End If
                    Select Case vsFunction
                        Case "ROWS"
                            Dim oOldProc As FENVEVIK.VisualScribe.Utility.LoopProcessor
                            Dim oRow As DataRow

                            ' Saving the outer loop state lets a .ROWS nested inside another .ROWS
                            ' run and then hand the outer row back. FIELD.* and ROW.* calls after
                            ' the inner loop then see the outer row again.
                            oOldProc = moRowProc

                            moRowProc = New FENVEVIK.VisualScribe.Utility.LoopProcessor( _
                                voScript, "Result Set rows")
                            ' MaxCount is the table's row count, for example 3 for a three-row
                            ' result. MoveToNextItem then records each row before its body is
                            ' generated.
                            moRowProc.MaxCount = oTable.Rows.Count
                            moRowProc.Start()
                            Try
                                For Each oRow In oTable.Rows
                                    moRowProc.MoveToNextItem(oRow)

                                    ' The inner script is generated once per row and reaches the
                                    ' current row through moRowProc, for example via .FIELD.VALUE
                                    ' or .ROW.POSITION.
                                    voContextElement.GenerateScript(CType(vcolScripts(1), XmlNode))
                                Next
                            Catch ex As Exception
                                Throw ex
                            Finally
                                ' Runs even if generating a row throws, so the loop is stopped and
                                ' the outer loop state restored on every exit.
                                moRowProc.StopIt()
                                moRowProc = oOldProc
                            End Try
                    End Select
                Case "ROW.ISLAST"
                    If moRowProc Is Nothing Then
                        voScript.ScriptError( _
                            "." & vsFunction & " must be used inside a .ROWS function")
                    End If
                    Dim oRow As DataRow

                    ' The test compares object references: the current item is last when it is the
                    ' same object as the final row of its own table. For a 3-row table it is true
                    ' only on Rows(2), the third pass.
                    oRow = CType(moRowProc.CurrentItem, DataRow)

                    If moRowProc.CurrentItem Is _
                        oRow.Table.Rows(oRow.Table.Rows.Count - 1) Then

                        ' CStr on a Boolean writes the text True or False.
                        voScript.ScriptWrite(CStr(True))
                    Else
                        voScript.ScriptWrite(CStr(False))
                    End If
                    oRow = Nothing
                    Exit Sub
                Case "ROW.POSITION"
                    If moRowProc Is Nothing Then
                        voScript.ScriptError( _
                            "." & vsFunction & " must be used inside a .ROWS function")
                    End If

                    ' The position comes from the innermost running loop, so inside nested loops
                    ' it counts the inner table's rows.
                    voScript.ScriptWrite(CStr(moRowProc.Position))

                    Exit Sub
                Case "ROWCOUNT"
                    'Does not iterate through rows, since that depends only on the Table
                    voScript.ScriptWrite(CStr(oTable.Rows.Count))

                    Exit Sub
                ' All three need both loops: CurrentField, from the base parser's .FIELDS loop,
                ' picks the column, and moRowProc picks the row.
                Case "FIELD.VALUE", "FIELD.SQLVALUE", "FIELD.ISNULL"
                    If CurrentField() Is Nothing Then
                        voScript.ScriptError( _
                            "." & vsFunction & " must be used inside a .FIELDS function")
                    End If
                    If moRowProc Is Nothing Then
                        voScript.ScriptError( _
                            "." & vsFunction & " must be used inside a .ROWS function")
                    End If

                    Select Case vsFunction
                        ' Formatting of the cell is left to the GenerateFor object. FIELD.SQLVALUE
                        ' instead uses its ServerManager's SQL formatting, so the same cell can be
                        ' written as display text or as an SQL value.
                        Case "FIELD.VALUE"
                            voScript.ScriptWrite( _
                                TableInfo.GenerateFor().DataString( _
                                    CType(moRowProc.CurrentItem, DataRow), CurrentField()))
                            Exit Sub
                        Case "FIELD.ISNULL"
                            voScript.ScriptWrite( _
                                CStr(IsDBNull(CType(moRowProc.CurrentItem, DataRow).Item(CurrentField()))))
                            Exit Sub
                        Case "FIELD.SQLVALUE"
                            voScript.ScriptWrite(TableInfo.GenerateFor().ServerManager.SQLDataString(CType(moRowProc.CurrentItem, DataRow), CurrentField()))
                            Exit Sub
                    End Select

                Case Else
                    ' Functions not handled here, including the base parser's own, are generated
                    ' by DBTable.
                    MyBase.Generate( _
                        voContextElement, _
                        voContextVarDef, _
                        vsFunction, vcolScripts, _
                        voScript)
            End Select

        Catch ex As Exception
            Throw ex
        Finally
            TableInfo.GenerateFor().ResetWarningScript()
        End Try
    End Sub

    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        ' A result set can become SimpleText (its DataSet XML, see CastTo) or the base table type.
        ' Anything else is decided by the base class.
        Select Case vsDataType
            Case "SimpleText"
                Return True
            Case MyBase.NativeType()
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select
    End Function

    Protected Overrides Function CanCastFrom(ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            Case MyBase.NativeType()
                Return True
            Case Else
                Return MyBase.CanCastFrom(vsDataType)
        End Select
    End Function

    <Description("Casts Data from the specified format to the native format.")> _
    Protected Overrides Sub CastFrom( _
        <Description("The type from which to cast the data.")> ByVal vsDataType As String, _
        <Description("The Object data in the specified format.")> ByVal voCastForeignObject As ParserValueObject, _
        <Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As ParserValueObject, _
        <Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)

        Select Case vsDataType
            Case MyBase.NativeType()
                Dim oSource As Database.DBTableInfo
                Dim oTarget As Database.DBTableInfo

                ' CType requires the foreign object to be a DBTableInfo. The new info is tied to
                ' the casting context's element, gets a clone of the source's GenerateFor node
                ' reference, and is given the source's Table.
                oSource = CType(voCastForeignObject, Database.DBTableInfo)
                oTarget = New Database.DBTableInfo _
                    (voCastingContext.NodeOfElement, oSource.GenerateForNodeRef.Clone)
                oTarget.Table = oSource.Table
                roCastNativeObject = oTarget
            Case Else
                ' Other types go in two steps: the base class converts them to its own native
                ' form, then Me.CastFrom is called again with that type. For a ResultSet instance,
                ' that second call takes the branch above and rebuilds the result as a DBTableInfo
                ' for this context.
                Call MyBase.CastFrom(vsDataType, voCastForeignObject, _
                    roCastNativeObject, voCastingContext)

                Call Me.CastFrom(MyBase.NativeType(), _
                    roCastNativeObject, roCastNativeObject, voCastingContext)
        End Select
    End Sub

    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo( _
        <Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
        <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
        <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
        <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)

        Dim oTextObject As Extensions.ElmeLia.SimpleTextInfo

        Select Case vsDataType
            Case "SimpleText"
                ' The text value is the XML of the whole DataSet, the same string .XML writes.
                oTextObject = New Extensions.ElmeLia.SimpleTextInfo(voCastingContext.NodeOfElement)
                oTextObject.TextValue = CType(voCastFromObject, Database.DBTableInfo).Table.DataSet.GetXml
                roCastObject = oTextObject
            Case MyBase.NativeType()
                roCastObject = voCastFromObject
            Case Else
                ' The base class casts first. Me.CastTo then dispatches to the runtime type's
                ' override, which for a ResultSet instance takes the pass-through branch and
                ' leaves the result as is.
                Call MyBase.CastTo(vsDataType, _
                    voCastFromObject, roCastObject, voCastingContext)

                Call Me.CastTo(MyBase.NativeType(), _
                    roCastObject, roCastObject, voCastingContext)
        End Select
    End Sub

    <Description("Makes a copy of the specified table.")> _
    Protected Overrides Function CloneTable(<Description("The table to copy.")> ByVal voTable As DataTable) As DataTable
        ' DataTable.Copy duplicates both structure and rows, so changes to the copy leave the
        ' source table as it was.
        Return voTable.Copy
    End Function

	<Description("Performs a calculation on two operands using the specified operator.")> _
	Public Overrides Sub Combine(<Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
		<Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, _
		<Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
		<Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
		<Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, _
		<Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
		<Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
		<Description("The context in which the Combination is taking place.")> ByVal voContext As Node)

		Select Case vsOperator
			Case "+"
				If Me.CanCastDataFrom(voParser1) _
					AndAlso Me.CanCastDataFrom(voParser2) _
				Then

				Else
					' Unless both operand parsers can be cast from, the combination is handled by
					' the base class.
					MyBase.Combine(voFinder, voObject1, voParser1, vsOperator, _
						voObject2, voParser2, roObjectOut, voContext)

					Exit Sub
				End If
		End Select
	End Sub
End Class
