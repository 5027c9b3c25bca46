Imports System.ComponentModel

''' <summary>
''' The register of extensions (Parsers and Script Template Types), kept in an XML file:
''' EXTENSIONS holds one PARSER or TEMPLATETYPE element per extension, with the attributes Type
''' (full type name) and Assembly (full assembly name, loaded from the application folder, its
''' probing path or the GAC). Items are indexed from 0. Changes are written only by Save.
''' </summary>
<Description("The register of Extensions (Parsers and Script Template Types)")> _
Public Class ExtensionLoader
    Implements IEnumerable

    Private msFile As String
    Private mcolExts As New List(Of Extension)

    <Description("Loads the register from the specified file; when empty, from Extensions.xml in the same directory as RegLib.dll")> _
    Public Sub New(ByVal vsFile As String)
        If vsFile = "" Then vsFile = IO.Path.GetDirectoryName(GetType(RegLib.Register).Assembly.Location) & "\Extensions.xml"
        msFile = vsFile
        If IO.File.Exists(msFile) Then
            Dim loXML As New Xml.XmlDocument
            loXML.Load(msFile)
            For Each loNode As Xml.XmlNode In loXML.SelectNodes("EXTENSIONS/*")
                If loNode.Name = "PARSER" Then
                    Add(New ParserExtension(GetAttribute(loNode, "Type"), GetAttribute(loNode, "Assembly")), True)
                Else
                    Add(New TemplateExtension(GetAttribute(loNode, "Type"), GetAttribute(loNode, "Assembly")), True)
                End If
            Next
        End If
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mcolExts.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vnIndex As Integer) As Extension
        Get
            Return mcolExts(vnIndex)
        End Get
    End Property

    ''' <summary>
    ''' An extension already registered for the same type is replaced.
    ''' </summary>
    Public Sub Add(ByVal voExtension As Extension, ByVal vbSaved As Boolean)
        mcolExts.RemoveAll(Function(loExt As Extension) loExt.ToString = voExtension.ToString)
        voExtension.Saved = vbSaved
        mcolExts.Add(voExtension)
    End Sub

    Public Sub Remove(ByVal voExtension As Extension)
        mcolExts.Remove(voExtension)
    End Sub

    Public Sub Clear()
        mcolExts.Clear()
    End Sub

    <Description("Writes the register to its file")> _
    Public Sub Save()
        Dim loXML As New Xml.XmlDocument
        Dim loRoot As Xml.XmlNode = loXML.AppendChild(loXML.CreateElement("EXTENSIONS"))
        Dim loNode As Xml.XmlNode
        For Each loExt As Extension In mcolExts
            loNode = AddNode(loRoot, If(TypeOf loExt Is ParserExtension, "PARSER", "TEMPLATETYPE"))
            SetAttribute(loNode, "Type", loExt.ToString)
            SetAttribute(loNode, "Assembly", loExt.AssemblyName)
        Next
        loXML.Save(msFile)
        For Each loExt As Extension In mcolExts
            loExt.Saved = True
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mcolExts.GetEnumerator()
    End Function

End Class

<Description("A registered Extension")> _
Public MustInherit Class Extension

    Private msTypeName As String
    Private msAssemblyName As String
    Private moType As Type
    Private moInstance As Object
    Private mbSaved As Boolean

    Protected Sub New(ByVal voType As Type)
        moType = voType
        msTypeName = voType.FullName
        msAssemblyName = voType.Assembly.FullName
    End Sub

    Protected Sub New(ByVal vsTypeName As String, ByVal vsAssemblyName As String)
        msTypeName = vsTypeName
        msAssemblyName = vsAssemblyName
    End Sub

    <Description("The full name of the assembly holding the Extension")> _
    Public ReadOnly Property AssemblyName() As String
        Get
            Return msAssemblyName
        End Get
    End Property

    <Description("True when the Extension is stored in the register file")> _
    Public Property Saved() As Boolean
        Get
            Return mbSaved
        End Get
        Friend Set(ByVal value As Boolean)
            mbSaved = value
        End Set
    End Property

    ''' <summary>
    ''' Created once. A type that cannot be found or created gives Nothing.
    ''' </summary>
    <Description("Returns the instance of the Extension, or Nothing when it cannot be loaded")> _
    Public Function GetInstance() As Object
        If moInstance Is Nothing Then
            Try
                If moType Is Nothing Then moType = Type.GetType(msTypeName & ", " & msAssemblyName, True)
                moInstance = Activator.CreateInstance(moType)
            Catch
            End Try
        End If
        Return moInstance
    End Function

    Public Overrides Function ToString() As String
        Return msTypeName
    End Function

End Class

<Description("A registered Parser (data type) Extension")> _
Public Class ParserExtension
    Inherits Extension

    Public Sub New(ByVal voType As Type)
        MyBase.New(voType)
    End Sub

    Friend Sub New(ByVal vsTypeName As String, ByVal vsAssemblyName As String)
        MyBase.New(vsTypeName, vsAssemblyName)
    End Sub

End Class

<Description("A registered Script Template Type Extension")> _
Public Class TemplateExtension
    Inherits Extension

    Public Sub New(ByVal voType As Type)
        MyBase.New(voType)
    End Sub

    Friend Sub New(ByVal vsTypeName As String, ByVal vsAssemblyName As String)
        MyBase.New(vsTypeName, vsAssemblyName)
    End Sub

End Class
