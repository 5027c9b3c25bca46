Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe
Imports Microsoft.VisualBasic

Friend Class TreeNodeHelper

    ''' <summary>
    ''' Reads the LIBRARY, TEMPLATE and PROPERTY children of voXMLNode, each by its Name attribute,
    ''' and resolves them against the document's referenced libraries. Each missing or mismatched
    ''' step throws an ApplicationException naming what failed, so callers get either a property of
    ''' type vsExpectedType or an exception, never Nothing.
    ''' </summary>
    Shared Function FindPropertyFromXML(ByVal voXMLNode As XmlNode, ByVal vsExpectedType As String, _
            ByVal vsFileName As String, ByVal voDoc As Document) As VarDefinition

        Dim sName As String = modXML.GetAttribute(modXML.AddSingleNode(voXMLNode, "TEMPLATE"), "Name")
        Dim voProp As VarDefinition
        Dim i As Integer
        Dim sLibrary As String
        Dim sProperty As String = modXML.GetAttribute(modXML.AddSingleNode(voXMLNode, "PROPERTY"), "Name")
        Dim voTempl As ScriptTemplate
        Dim voLibrary As Library
        Dim voFoundTempl As ScriptTemplate
        sLibrary = modXML.GetAttribute(modXML.AddSingleNode(voXMLNode, "LIBRARY"), "Name")
        If sLibrary = "" Or sName = "" Or sProperty = "" Then
            Throw New ApplicationException("Element creation information not found in " & vsFileName)
        End If
        'check that the library is referenced in the document
        voLibrary = voDoc.Libraries.Item(sLibrary)
        If voLibrary Is Nothing Then
            Throw New ApplicationException( _
                "Unable to find Library '" & sLibrary & "'.  Please add a reference to this libary in your project.")
        End If
        ' Templates is indexed from 1, and the first template whose name matches exactly is taken.
        For i = 1 To voLibrary.Templates.Count
            voTempl = voLibrary.Templates.Item(i)
            If voTempl.Name = sName Then
                voFoundTempl = voTempl
                Exit For
            End If
        Next

        If voFoundTempl Is Nothing Then Throw New ApplicationException( _
                            "Script Template '" & sName & "' not found in library '" & sLibrary & "'.")
        voProp = voFoundTempl.Properties.Item(sProperty)
        If voProp Is Nothing Then
            Throw New ApplicationException( _
                "Table Property could not be found in Template '" & voFoundTempl.Name & "'")
        End If

        'Be sure Property type is the expected type
        If voProp.DataType <> vsExpectedType Then
            Throw New ApplicationException( _
                "The Table Property specified in " & vsFileName & " (" & voProp.Name & ") is the incorrect type.")
        End If

        Return voProp
    End Function

End Class
