' Adds string functions to the parser and turns each call into output text. Generate first renders
' every argument script through the context element, then branches on the function name, checks
' the argument count and writes the result to the script output; names it does not handle go to
' the base class. Option Compare Text makes the Select Case match names in any case and makes the
' Like tests in LEFTSTRIP and RIGHTSTRIP case-insensitive. The String methods used by CONTAINS,
' STRPOS and REPLACE still compare case-sensitively.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility

Public Class StringManipulation
	Inherits ElmeLiaParser

	Public Overrides Function DisplayName() As String

		DisplayName = "String Manipulation"

	End Function

	Public Overrides Function HelpOverviewContext() As String

		HelpOverviewContext = HelpFileSuffix("stringm")

	End Function

	Public Overrides Function NativeType() As String

		NativeType = "StringManipulation"

	End Function

	''' <summary>
	''' Starts from the base class's list and appends the names handled in Generate. Each name added
	''' here needs a matching Case label there, or calls to it fall through to the base Generate.
	''' </summary>
	Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection

		FunctionName = MyBase.FunctionName(voContextTemplate)

           FunctionName.Add(New ParserFunction("LEFTSTR", "Returns the left portion of a string"))
           FunctionName.Add(New ParserFunction("RIGHTSTR", "Returns the right portion of a string"))
           FunctionName.Add(New ParserFunction("SUBSTR", "Returns a substring"))

           FunctionName.Add(New ParserFunction("LEFTPAD", "Pads to the left of the string with the specified character(s)"))
           FunctionName.Add(New ParserFunction("RIGHTPAD", "Pads to the right of the string with the specified character(s)"))

           FunctionName.Add(New ParserFunction("CONTAINS", "Returns 'True' if the string contains the specified substring"))
           FunctionName.Add(New ParserFunction("STRPOS", "Returns the position of a substring within another string"))
           FunctionName.Add(New ParserFunction("XMLSTRING", "Formats the string to be compatible with XML"))
           FunctionName.Add(New ParserFunction("LENGTH", "The length of the string"))

           FunctionName.Add(New ParserFunction("LEFTTRIM", "Returns the string stripped of leading blanks"))
           FunctionName.Add(New ParserFunction("RIGHTTRIM", "Returns the string stripped of trailing blanks"))
           FunctionName.Add(New ParserFunction("REPLACE", "Replaces all occurances of the second string in the second string with the third string"))

           FunctionName.Add(New ParserFunction("UPPER", "Returns the string as upper case"))
           FunctionName.Add(New ParserFunction("LOWER", "Returns the string as lower case"))

           FunctionName.Add(New ParserFunction("LEFTSTRIP", "Strips the specified characters from the leftmost portion of the string"))
           FunctionName.Add(New ParserFunction("RIGHTSTRIP", "Strips the specified characters from the rightmost portion of the string"))

       End Function

       ''' <summary>
       ''' Every argument is rendered before the function name is examined, so argument errors are
       ''' reported even for names that end up with the base class.
       ''' </summary>
       Public Overrides Sub Generate(ByVal voContextElement As Element, ByVal voContextVarDef As VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As ScriptOutput)

           Dim loNode As XmlNode
           Dim larParams As New ArrayList
           Dim liNext As Integer
           Dim loScript As ScriptResult

           'Collect the parameter contents into the larParams array list
           liNext = 1
           For Each loNode In vcolScripts
               loScript = voContextElement.GenerateTestScript(vcolScripts.Item(liNext))

               If loScript.ScriptError Is Nothing = False Then
                   voScript.ScriptError("." & vsFunction & " parameter " & liNext.ToString & " error: " & loScript.ScriptError.ErrorString)
               End If

               larParams.Add(loScript.Script)

               liNext += 1
           Next

           Select Case vsFunction

               Case "LEFTSTR"
                   Dim lsVal As String

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".LEFTSTR requires two parameters")
                   End If

                   ' Val reads the leading number of the rendered text, so "3" and "3 chars" both
                   ' give 3, and non-numeric text gives 0, which yields "". For example,
                   ' ("abcdef", 3) gives "abc", and a length beyond the end returns the whole
                   ' string.
                   lsVal = Left(CStr(larParams.Item(0)), Val(larParams.Item(1)))
                   voScript.ScriptWrite(lsVal)

               Case "RIGHTSTR"
                   Dim lsVal As String

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".RIGHTSTR requires two parameters")
                   End If

                   ' For example, ("abcdef", 2) gives "ef".
                   lsVal = Right(CStr(larParams.Item(0)), Val(larParams.Item(1)))
                   voScript.ScriptWrite(lsVal)

               Case "SUBSTR"
                   Dim lsVal As String

                   If vcolScripts.Count < 2 Or vcolScripts.Count > 3 Then
                       voScript.ScriptError(".SUBSTR requires two or three parameters")
                   End If

                   ' The start position is 1-based. For example, ("abcdef", 3) gives "cdef", and
                   ' ("abcdef", 2, 3) gives "bcd".
                   If vcolScripts.Count = 2 Then
                       lsVal = Mid(CStr(larParams.Item(0)), Val(larParams.Item(1)))
                   Else
                       lsVal = Mid(CStr(larParams.Item(0)), Val(larParams.Item(1)), Val(larParams.Item(2)))
                   End If

                   voScript.ScriptWrite(lsVal)

               Case "LEFTPAD"
                   Dim lsVal As String
                   Dim lsPad As String
                   Dim liLen As Integer

                   If vcolScripts.Count <> 3 Then
                       voScript.ScriptError(".LEFTPAD requires three parameters")
                   End If

                   lsPad = CStr(larParams.Item(2))
                   liLen = Val(larParams.Item(1))
                   lsVal = CStr(larParams.Item(0))

                   ' The pad doubles until it is at least the target length. For example, "0" with
                   ' length 5 becomes "00000". The length check on the pad stops an empty pad from
                   ' looping forever.
                   Do While lsPad.Length > 0 AndAlso lsPad.Length < liLen
                       lsPad = lsPad & lsPad
                   Loop

                   ' Taking the rightmost liLen characters pads a short value and cuts a long one
                   ' from its left. For example, ("42", 5, "0") gives "00042", and ("123456", 4,
                   ' "0") gives "3456".
                   lsVal = Right(lsPad & lsVal, liLen)

                   voScript.ScriptWrite(lsVal)

               Case "RIGHTPAD"
                   Dim lsVal As String
                   Dim lsPad As String
                   Dim liLen As Integer

                   If vcolScripts.Count <> 3 Then
                       voScript.ScriptError(".RIGHTPAD requires three parameters")
                   End If

                   lsPad = CStr(larParams.Item(2))
                   liLen = Val(larParams.Item(1))
                   lsVal = CStr(larParams.Item(0))

                   Do While lsPad.Length > 0 AndAlso lsPad.Length < liLen
                       lsPad = lsPad & lsPad
                   Loop

                   ' For example, ("ab", 4, "xy") doubles the pad to "xyxy" and keeps "abxy". A
                   ' value longer than liLen loses its right end.
                   lsVal = Left(lsVal & lsPad, liLen)

                   voScript.ScriptWrite(lsVal)

               Case "CONTAINS"

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".CONTAINS requires two parameters")
                   End If

                   ' CStr of the Boolean writes "True" or "False".
                   voScript.ScriptWrite(CStr(CStr(larParams.Item(0)).IndexOf(larParams.Item(1)) > -1))

               Case "STRPOS"

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".STRPOS requires two parameters")
                   End If

                   ' IndexOf is 0-based and returns -1 when nothing is found, so adding 1 gives a
                   ' 1-based position, or 0 when absent. For example, ("hello", "l") gives 3.
                   voScript.ScriptWrite(CStr(CStr(larParams.Item(0)).IndexOf(larParams.Item(1)) + 1))

               Case "XMLSTRING"
                   Dim lsVal As String

                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".XMLSTRING requires one parameter")
                   End If

                   lsVal = CStr(larParams.Item(0))
                   ' The ampersand must be escaped first. Otherwise "<" would become "&lt;" and
                   ' then "&amp;lt;".
                   lsVal = lsVal.Replace("&", "&amp;")
                   lsVal = lsVal.Replace("""", "&quot;")
                   lsVal = lsVal.Replace("<", "&lt;")
                   lsVal = lsVal.Replace(">", "&gt;")

                   voScript.ScriptWrite(lsVal)

               Case "LENGTH"
                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".LENGTH requires one parameter")
                   End If

                   ' The length counts UTF-16 characters.
                   voScript.ScriptWrite((CStr(CStr(larParams.Item(0)).Length)))

               Case "LEFTTRIM"
                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".LEFTTRIM requires one parameter")
                   End If

                   ' Without arguments, TrimStart removes all leading white space, including tabs
                   ' and line breaks, and not only spaces.
                   voScript.ScriptWrite(CStr(larParams.Item(0)).TrimStart)

               Case "RIGHTTRIM"
                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".RIGHTTRIM requires one parameter")
                   End If

                   voScript.ScriptWrite(CStr(larParams.Item(0)).TrimEnd)

               Case "LEFTSTRIP"
                   Dim lsVal As String
                   Dim lsMatch As String

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".LEFTSTRIP requires two parameters")
                   End If

                   lsVal = CStr(larParams.Item(0))
                   lsMatch = CStr(larParams.Item(1))

                   ' Appending "*" turns the Like test into a prefix match, and only one
                   ' occurrence is removed. For example, ("ID_ID_x", "id_") matches regardless of
                   ' case and Mid from position 4 gives "ID_x". Characters such as ?, # or [ in
                   ' the match text act as Like patterns.
                   If lsVal Like lsMatch & "*" Then
                       lsVal = Mid(lsVal, Len(lsMatch) + 1)
                   End If

                   voScript.ScriptWrite(lsVal)

               Case "RIGHTSTRIP"
                   Dim lsVal As String
                   Dim lsMatch As String

                   If vcolScripts.Count <> 2 Then
                       voScript.ScriptError(".RIGHTSTRIP requires two parameters")
                   End If

                   lsVal = CStr(larParams.Item(0))
                   lsMatch = CStr(larParams.Item(1))

                   If lsVal Like "*" & lsMatch Then
                       ' Keeps everything except the last Len(lsMatch) characters. For example,
                       ' ("file.txt", ".TXT") gives Left("file.txt", 4), which is "file".
                       lsVal = Left(lsVal, Len(lsVal) - Len(lsMatch))
                   End If

                   voScript.ScriptWrite(lsVal)

               Case "REPLACE"
                   If vcolScripts.Count <> 3 Then
                       voScript.ScriptError(".REPLACE requires three parameters")
                   End If

                   ' Replaces every occurrence, case-sensitively. An empty search string makes
                   ' String.Replace throw ArgumentException.
                   voScript.ScriptWrite(CStr(CStr(larParams.Item(0)).Replace(larParams.Item(1), larParams.Item(2))))

               Case "UPPER"
                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".UPPER requires one parameter")
                   End If

                   ' ToUpper and ToLower below use the current culture's casing rules.
                   voScript.ScriptWrite(CStr(larParams.Item(0)).ToUpper)

               Case "LOWER"
                   If vcolScripts.Count <> 1 Then
                       voScript.ScriptError(".LOWER requires one parameter")
                   End If

                   voScript.ScriptWrite(CStr(larParams.Item(0)).ToLower)

               Case Else
                   ' Unrecognized names, including those added by the base FunctionName, are
                   ' passed on unchanged with the original argument scripts.
                   MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)


           End Select


       End Sub

       ''' <summary>
       ''' This and the three overrides below return Nothing, so this parser provides no design,
       ''' display or edit data object and no design-time settings.
       ''' </summary>
       Public Overrides Function DesignDataObject() As Object
           Return Nothing
       End Function

       Public Overrides Function DesignTimeSettings(ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
           Return Nothing
       End Function

       Public Overrides Function DisplayDataObject() As Object
           Return Nothing
       End Function

       Public Overrides Function EditDataObject() As Object
           Return Nothing
       End Function
   End Class
