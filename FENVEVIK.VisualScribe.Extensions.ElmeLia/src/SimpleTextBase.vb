' Exposes a text value to the script generator as a parser type, with the value itself held in a
' SimpleTextBaseInfo object that can hand out a TextReader over the text. Generate dispatches on
' each script function name: .ROWS reads the text line by line through that reader, and .CHARS
' walks the characters of the current row or of the whole text. Each loop runs its single inner
' script once per item. During those loops the current row, character and 1-based positions live
' in private fields, so the CURRENTROW and CURRENTCHAR functions, and derived parsers through the
' protected accessors, read whatever the innermost active loop last set. Option Compare Text makes
' every string comparison here case-insensitive, including the Select Case on function names and
' operators.
Option Compare Text

Imports System.Text
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

<System.ComponentModel.Description("Base class for all Parser classes that primarily exhibit Text-like characteristics.")> _
Public MustInherit Class SimpleTextBase
    Inherits ElmeLiaParser

    ''' <summary>
    ''' Value object for this parser, set by InitFromValues and handed back by ObjectValue; Generate
    ''' reaches the text and the reader through it.
    ''' </summary>
    Private moInfo As SimpleTextInfo

    ''' <summary>
    ''' Text of the row being processed; .ROWS sets it from each ReadLine and .CHARS replaces it
    ''' with the text it iterates, so CURRENTCHAR.ISLAST measures against whatever was set last.
    ''' </summary>
    Private msCurLine As String
    Private msCurChar As Char
    ''' <summary>
    ''' Copy of the row taken in the .ROWS loop, so a nested .CHARS iterates the current row rather
    ''' than the whole text value.
    ''' </summary>
    Private msFullLine As String   '' Makes it possible to use .currentrow inside a .chars loop

    ''' <summary>
    ''' 1-based row counter: set to 1 before the first ReadLine, advanced after each inner script
    ''' run, and reset to 0 when the loop ends.
    ''' </summary>
    Private mnCurLinePos As Integer
    ''' <summary>
    ''' 1-based character counter: reset to 1 at each new row and at the start of .CHARS, and to 0
    ''' when .CHARS ends.
    ''' </summary>
    Private mnCurCharPos As Integer

    ''' <summary>
    ''' These flags are set only while a loop runs and are cleared in its Finally block, so an
    ''' exception in the inner script cannot leave the parser marked as looping; the CURRENTROW and
    ''' CURRENTCHAR functions check them to report use outside a loop.
    ''' </summary>
    Private mbLoopingRows As Boolean = False
    Private mbLoopingChars As Boolean = False

    ''' <summary>
    ''' The protected accessors let derived parsers read the same loop state that the CURRENTROW and
    ''' CURRENTCHAR script functions use; after a loop ends the positions read 0.
    ''' </summary>
    <System.ComponentModel.Description("Returns the current line Position (1-based) when using the .ROWS loop.")> _
    Protected Function CurrentLinePos() As Integer
        'Begin VS extensibility section
        Return mnCurLinePos
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Returns the current char Position (1-based) within the current row when using the .CHARS loop.")> _
    Protected Function CurrentRowPos() As Integer
        'Begin VS extensibility section
        Return mnCurCharPos
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Returns the text of the current line with using the .ROWS loop.")> _
    Protected Function CurrentLine() As String
        'Begin VS extensibility section
        Return msCurLine
        'End VS extensibility section
    End Function

    ''' <summary>
    ''' Holds the last character assigned by the For Each in .CHARS, which writes straight into
    ''' msCurChar.
    ''' </summary>
    <System.ComponentModel.Description("Returns the text of the current character when using the .CHARS loop.")> _
    Protected Function CurrentChar() As Char
        'Begin VS extensibility section
        Return msCurChar
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Returns true when inside a .ROWS loop.")> _
    Protected Function bLoopingRows() As Boolean
        'Begin VS extensibility section
        Return mbLoopingRows
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Returns true when inside a .CHARS loop.")> _
    Protected Function bLoopingChars() As Boolean
        'Begin VS extensibility section
        Return mbLoopingChars
        'End VS extensibility section
    End Function


    Public Overrides Function DisplayName() As String
        'Begin VS extensibility section
        Return "Simple Text"
        'End VS extensibility section
    End Function

    ''' <summary>
    ''' Each call creates a new control instance for the host to use.
    ''' </summary>
    Public Overrides Function DesignDataObject() As Object
        'Begin VS extensibility section
        Return New ucSimpleTextDesignControl()
        'End VS extensibility section
    End Function

    Public Overrides Function DisplayDataObject() As Object
        'Begin VS extensibility section
        Return New ucSimpleTextDisplay()
        'End VS extensibility section
    End Function

    Public Overrides Function EditDataObject() As Object
        'Begin VS extensibility section
        Return New ucSimpleTextEdit()
        'End VS extensibility section
    End Function

    ''' <summary>
    ''' Starts from the base class's function list and appends the text functions; each name added
    ''' has a matching Case in Generate, which also accepts CURRENTCHAR, CURRENTROW and an empty
    ''' name as aliases.
    ''' </summary>
    <System.ComponentModel.Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName( _
          <System.ComponentModel.Description("Provides a Script Template context to allow dynamic functions.")> _
          Optional ByVal voContextTemplate As Engine.ScriptTemplate = Nothing _
          ) As Collection
        'Begin VS extensibility section
        FunctionName = MyBase.FunctionName(voContextTemplate)
        FunctionName.Add(New ParserFunction("TEXT", "The entire text value"))
        FunctionName.Add(New ParserFunction("ISNUMBER", "Returns 'true' if the text is numeric"))
        FunctionName.Add(New ParserFunction("ISBLANK", "Returns 'true' if the text is blank / empty"))

        FunctionName.Add(New ParserFunction("ROWS", "Loops through each row in the text"))
        FunctionName.Add(New ParserFunction("CHARS", "Loops through each character in the text or current row"))

        FunctionName.Add(New ParserFunction("CURRENTCHAR.CHAR", "Returns the current character inside a CHARS loop"))
        FunctionName.Add(New ParserFunction("CURRENTROW.TEXT", "Returns the current row inside a ROWS loop"))

        FunctionName.Add(New ParserFunction("CURRENTROW.POSITION", "Returns the current position of the row inside a ROWS loop"))

        FunctionName.Add(New ParserFunction("CURRENTROW.ISFIRST", "Returns true if the current row is the first row in the ROWS loop"))
        FunctionName.Add(New ParserFunction("CURRENTROW.ISLAST", "Returns true if the current row is the last row in the ROWS loop"))

        FunctionName.Add(New ParserFunction("CURRENTCHAR.ASCII", "Returns the ASCII value of current character inside a CHARS loop"))

        FunctionName.Add(New ParserFunction("CURRENTCHAR.POSITION", "Returns the position of the current character in the row / text"))
        FunctionName.Add(New ParserFunction("CURRENTCHAR.ISFIRST", "Returns true if the current character is the first character in the CHARS loop"))
        FunctionName.Add(New ParserFunction("CURRENTCHAR.ISLAST", "Returns true if the current character is the last character in the CHARS loop"))
        'End VS extensibility section
    End Function

    ''' <summary>
    ''' Value functions write straight to voScript, while ROWS and CHARS call back into
    ''' voContextElement.GenerateScript with the inner script; that script may in turn call Generate
    ''' for CURRENTROW or CURRENTCHAR functions, which read the fields set here.
    ''' </summary>
    <System.ComponentModel.Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate( _
          <System.ComponentModel.Description("The context in which the Generation is to take place.")> _
          ByVal voContextElement As Engine.Element, _
          <System.ComponentModel.Description("The Property or Node that identifies the current Parser.")> _
          ByVal voContextVarDef As Engine.VarDefinition, _
          <System.ComponentModel.Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> _
          ByVal vsFunction As String, _
          <System.ComponentModel.Description("The collection of XMLNodes that represent inner scripts of the function.")> _
          ByVal vcolScripts As Collection, _
          <System.ComponentModel.Description("The target Output Script.")> _
          ByVal voScript As Engine.ScriptOutput _
          )
        'Begin VS extensibility section
        Dim oInfo As SimpleTextBaseInfo = ObjectValue
        ' The text is read once per call; the loops use their own sources (the reader, msFullLine
        ' or TextValue) rather than this copy.
        Dim sText As String = oInfo.TextValue

        Select Case vsFunction
            ' An empty function name is treated as TEXT, so referring to the property with no
            ' function writes the whole text.
            Case "TEXT", ""
                voScript.ScriptWrite(sText)

            Case "ISNUMBER"
                ' IsNumeric accepts text that parses as a number, so "12.5" writes True and "12a"
                ' writes False.
                voScript.ScriptWrite(IsNumeric(sText))

            Case "ISBLANK"
                ' In Visual Basic a Nothing string compares equal to "", so a missing text value
                ' also counts as blank.
                voScript.ScriptWrite(sText = "")

            Case "ROWS"
                If oInfo.Reader Is Nothing Then
                    voScript.ScriptWrite("Unable to loop through the ROWS - file is not yet OPEN")
                End If

                ' Exactly one inner script is required; with none or several, a message is written
                ' to the output and the loop is skipped.
                If vcolScripts.Count <> 1 Then
                    voScript.ScriptWrite("No inner script provided with .ROWS")
                    Exit Select
                End If

                ' A nested .ROWS on the same parser would share and overwrite the row fields and
                ' the reader, so it is reported as a script error.
                If mbLoopingRows Then
                    voScript.ScriptError("Unable to loop through the rows - already looping")
                End If

                mbLoopingRows = True
                ' Dropping the reader makes the Reader property build a fresh StringReader over
                ' TextValue, so each .ROWS pass starts from the first line instead of where an
                ' earlier pass stopped.
                oInfo.ReInitReader()

                mnCurLinePos = 1
                Try
                    Do
                        ' ReadLine strips the line terminator and returns Nothing at the end: for
                        ' "ab" & vbCrLf & "cd" the inner script runs with "ab" at position 1 and
                        ' "cd" at position 2, then the third read ends the loop.
                        msCurLine = oInfo.Reader.ReadLine()
                        msFullLine = msCurLine  '' in case we use .currentrow inside a .chars loop

                        ' Each row restarts character numbering, so a nested .CHARS sees positions
                        ' starting from 1.
                        mnCurCharPos = 1

                        If msCurLine Is Nothing Then
                            Exit Do
                        End If

                        voContextElement.GenerateScript(vcolScripts.Item(1))

                        ' The position advances only after the inner script has run, so
                        ' CURRENTROW.POSITION reads the current row's number during it.
                        mnCurLinePos += 1
                    Loop
                Catch ex As Exception
                    ' Exceptions are handed to LogAndThrow, and the Finally block still runs to
                    ' clear the loop state.
                    LogAndThrow(ex)
                Finally
                    mbLoopingRows = False
                    mnCurLinePos = 0
                End Try

            Case "CHARS"
                If oInfo.Reader Is Nothing Then
                    voScript.ScriptWrite("Unable to loop through the CHARS - file is not yet OPEN")
                End If

                If vcolScripts.Count <> 1 Then
                    voScript.ScriptWrite("No inner script provided with .ROWS")
                    Exit Select
                End If

                If mbLoopingChars Then
                    voScript.ScriptError("Unable to loop through the chars - already looping")
                End If

                ' Inside a .ROWS loop the characters of the current row are walked; otherwise the
                ' whole text value is walked, including any line breaks it contains.
                If mbLoopingRows Then
                    msCurLine = msFullLine
                Else
                    msCurLine = oInfo.TextValue
                End If

                mnCurCharPos = 1

                Try
                    mbLoopingChars = True
                    ' For Each assigns each character directly to the msCurChar field, so
                    ' CURRENTCHAR functions called from the inner script see it; for "ab" the
                    ' script runs with 'a' at position 1 and 'b' at position 2, and an empty
                    ' string runs it zero times.
                    For Each msCurChar In msCurLine
                        voContextElement.GenerateScript(vcolScripts.Item(1))

                        mnCurCharPos += 1
                    Next
                Catch ex As Exception
                    LogAndThrow(ex)
                Finally
                    mbLoopingChars = False
                    mnCurCharPos = 0
                End Try

            ' The CURRENTCHAR functions read the fields set by the .CHARS loop in the enclosing
            ' Generate call; outside that loop they report a script error.
            Case "CURRENTCHAR", "CURRENTCHAR.CHAR"
                If mbLoopingChars = False Then
                    voScript.ScriptError("." & vsFunction & " can only be used inside a .CHARS loop")
                End If
                voScript.ScriptWrite(msCurChar)

            Case "CURRENTCHAR.ASCII"
                If mbLoopingChars = False Then
                    voScript.ScriptError("." & vsFunction & " can only be used inside a .CHARS loop")
                End If
                ' Asc gives the character code, so 'A' writes 65.
                voScript.ScriptWrite(Microsoft.VisualBasic.Asc(msCurChar).ToString)

            Case "CURRENTCHAR.POSITION"
                If mbLoopingChars = False Then
                    voScript.ScriptError("." & vsFunction & " can only be used inside a .CHARS loop")
                End If
                voScript.ScriptWrite(mnCurCharPos)


            Case "CURRENTROW.TEXT", "CURRENTROW"
                If mbLoopingRows = False Then
                    voScript.ScriptError(".CURRENTROW.TEXT can only be used inside a .ROWS loop")
                End If
                voScript.ScriptWrite(msCurLine)

            Case "CURRENTROW.POSITION"
                If mbLoopingRows = False Then
                    voScript.ScriptError(".CURRENTROW.POSITION can only be used inside a .ROWS loop")
                End If
                ' Within .ROWS this is the 1-based number of the row being processed.
                voScript.ScriptWrite(mnCurLinePos)

            Case "CURRENTROW.ISFIRST"
                If mbLoopingRows = False Then
                    voScript.ScriptError(".CURRENTROW.ISFIRST can only be used inside a .ROWS loop")
                End If
                voScript.ScriptWrite(mnCurLinePos = 1)

            Case "CURRENTROW.ISLAST"
                If mbLoopingRows = False Then
                    voScript.ScriptError(".CURRENTROW.ISLAST can only be used inside a .ROWS loop")
                End If
                ' ReadLine has already consumed the current line, so Peek returning -1 means
                ' nothing is left to read; for "ab" & vbLf & "cd" this is True only while "cd" is
                ' current. A single trailing line break also leaves nothing to read, so it does
                ' not add an empty last row.
                voScript.ScriptWrite(oInfo.Reader.Peek = -1)

            Case "CURRENTCHAR.ISFIRST"
                If mbLoopingChars = False Then
                    voScript.ScriptError(".CURRENTCHAR.ISFIRST can only be used inside a .CHARS loop")
                End If
                voScript.ScriptWrite(mnCurCharPos = 1)

            Case "CURRENTCHAR.ISLAST"
                If mbLoopingChars = False Then
                    voScript.ScriptError(".CURRENTCHAR.ISLAST can only be used inside a .CHARS loop")
                End If
                ' Compares against the length of the text being iterated, so for "abc" only
                ' position 3 is last.
                voScript.ScriptWrite(mnCurCharPos = Len(msCurLine))

            Case "TEXT"
                If mbLoopingRows Or mbLoopingChars Then
                    voScript.ScriptError(".ALL can only be used outside a .ROWS or .CHARS loop")
                End If
                voScript.ScriptWrite(oInfo.TextValue)

            Case Else
                ' Names not matched above are reported as script errors rather than ignored.
                voScript.ScriptError("Unknown property '" & vsFunction & "'")
        End Select
        'End VS extensibility section
    End Sub

    <System.ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        'Begin VS extensibility section
        Return "SimpleText"
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Collection
        'Begin VS extensibility section
        CanCalculateFromOperator = MyBase.CanCalculateFromOperator()
        ' Adds concatenation to the operators accepted by the base class; Combine handles only
        ' "+".
        CanCalculateFromOperator.Add("+")
        'End VS extensibility section
    End Function

    <System.ComponentModel.Description("Performs a calculation on two operands using the specified operator.")> _
    Public Overrides Sub Combine( _
          <System.ComponentModel.Description("The set of all loaded objects for the current project.")> _
          ByVal voFinder As Engine.FindObject, _
          <System.ComponentModel.Description("The custom object representing the Data for the left operand.")> _
          ByVal voObject1 As Engine.ParserValueObject, _
          <System.ComponentModel.Description("The Parser that identifies the Data Type of the left operand.")> _
          ByVal voParser1 As Engine.ParserBaseClass, _
          <System.ComponentModel.Description("The operator to determine the type of Combination operation on the operands.")> _
          ByVal vsOperator As String, _
          <System.ComponentModel.Description("The custom object representing the Data for the right operand.")> _
          ByVal voObject2 As Engine.ParserValueObject, _
          <System.ComponentModel.Description("The Parser that identifies the Data Type of the right operand.")> _
          ByVal voParser2 As Engine.ParserBaseClass, _
          <System.ComponentModel.Description("The result as the custom object for the current Parser.")> _
          ByRef roObjectOut As Engine.ParserValueObject, _
          <System.ComponentModel.Description("The context in which the Combination is taking place.")> _
          ByVal voContext As Engine.Node _
          )
        'Begin VS extensibility section
        Dim oObject1 As SimpleTextInfo
        Dim oObject2 As SimpleTextInfo
        Dim oObjectOut As SimpleTextInfo

        Select Case vsOperator
            Case "+"
                ' CastDataFrom is relied on to turn each operand, whatever parser it came from,
                ' into the SimpleTextInfo variable passed to it.
                Me.CastDataFrom(voObject1, voParser1, oObject1, voContext)
                Me.CastDataFrom(voObject2, voParser2, oObject2, voContext)

                oObjectOut = New SimpleTextInfo(voContext.NodeOfElement)

                ' The operands' texts are joined, so "ab" + "cd" gives "abcd" in a new value
                ' object tied to the context node's element.
                oObjectOut.TextValue = oObject1.TextValue & oObject2.TextValue

                roObjectOut = oObjectOut

            Case Else
                ' Any other operator raises a Visual Basic error numbered vbObjectError.
                Err.Raise(vbObjectError, Description:="Unrecognised Operator '" & vsOperator & "'")
        End Select
        'End VS extensibility section
    End Sub

    <System.ComponentModel.Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues( _
          <System.ComponentModel.Description("The custom object defined by this Parser.")> _
          ByVal voObject As Engine.ParserValueObject _
          )
        'Begin VS extensibility section
        MyBase.InitFromValues(voObject)
        ' Keeps the supplied value object, which ObjectValue then returns to Generate and other
        ' callers.
        moInfo = voObject
        'End VS extensibility section
    End Sub

    <System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As Engine.ParserValueObject
        Get
            'Begin VS extensibility section
            Return moInfo
            'End VS extensibility section
        End Get
    End Property

    <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init( _
          <System.ComponentModel.Description("The Element of which the Parser represents a Property.")> _
          ByVal voSourceElement As Element, _
          <System.ComponentModel.Description("The Property represented by this Parser.")> _
          ByVal voVarDef As VarDefinition _
          )
        'Begin VS extensibility section
        MyBase.Init(voSourceElement, voVarDef)
        moInfo = ObjectValue
        'End VS extensibility section
    End Sub
End Class

''' <summary>
''' Derived classes decide where TextValue is stored, while this base supplies a reader over it for
''' line-by-line access.
''' </summary>
<System.ComponentModel.Description("The base class for all Parser Value Object classes that primarily exhibit Text-style characteristics.")> _
Public MustInherit Class SimpleTextBaseInfo
    Inherits ParserValueObject

    Private moReader As System.IO.TextReader

    <System.ComponentModel.Description("Creates a new instance.")> _
    Public Sub New( _
          <System.ComponentModel.Description("The Element to which this value belongs.")> _
          ByVal voBelongsToElement As Element _
          )
        MyBase.New(voBelongsToElement, Nothing)
        'Begin VS extensibility section
        'End VS extensibility section
    End Sub

    <System.ComponentModel.Description("Creates a new instance for Property instances.")> _
    Public Sub New( _
          <System.ComponentModel.Description("The Element to which this value belongs.")> _
          ByVal voBelongsToElement As Element, _
          <System.ComponentModel.Description("The Node definition to which this value belongs.")> _
          ByVal voPropertyVarDef As VarDefinition _
          )
        MyBase.New(voBelongsToElement, voPropertyVarDef)
        'Begin VS extensibility section
        'End VS extensibility section
    End Sub

    <System.ComponentModel.Description("Providers a TextReader to obtain the Text value via a stream.")> _
    Public Overridable Property Reader() As System.IO.TextReader
        Get
            ' The reader is created from the text on first use and then reused, so successive
            ' reads continue from where the last one stopped. A StringReader captures the string
            ' as it was at creation, so later changes to TextValue are not seen until ReInitReader
            ' is called.
            If moReader Is Nothing Then
                moReader = New System.IO.StringReader(Me.TextValue)
            End If

            Return moReader
        End Get
        Set(ByVal Value As System.IO.TextReader)
            ' A reader supplied here is returned as is until ReInitReader clears it.
            moReader = Value
        End Set
    End Property

    <System.ComponentModel.Description("Resets the .Reader to begin reading the text value again.")> _
    Public Overridable Sub ReInitReader()
        ' After this, the next Reader get builds a new StringReader from the current TextValue.
        moReader = Nothing
    End Sub

    <System.ComponentModel.Description("Sets/gets the text value.")> _
    Public MustOverride Property TextValue() As String
End Class
