' Wraps a VarDefinition so a property can be shown as an item in a list. The constructor looks up
' the property's data type once and keeps its display text, while the name and defining library
' are read live from the wrapped definition. Callers set and read a separate "already present"
' flag. GetUndoEventArgs carries a ProjectUndo object.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Script

Friend Class PropertyListItem

    Private moVar As VarDefinition
    ''' <summary>
    ''' Only changed through MarkAsAlreadyPresent; nothing in this class sets it itself.
    ''' </summary>
    Private mbPresent As Boolean = False
    Private msType As String


    Public Sub New(ByVal voVarDef As VarDefinition)
        moVar = voVarDef
        Dim oType As ParserBaseClass
        ' Resolves the type name to a parser by walking up from the definition to its document's
        ' finder.
        oType = moVar.VarDefinitions.Template.Templates.Library.Document.Finder.Item(FindObjectType.fotParser, voVarDef.DataType)
        If oType Is Nothing Then
            ' An unknown type still gets text, e.g. type "Foo" shows as "Foo (not found)".
            msType = moVar.DataType & " (not found)"
        Else
            msType = oType.DisplayName
        End If
    End Sub

    Friend Sub MarkAsAlreadyPresent(ByVal vbPresent As Boolean)
        mbPresent = vbPresent
    End Sub

    Friend Function AlreadyPresent() As Boolean
        Return mbPresent
    End Function

    <System.ComponentModel.Description("The name of the property.  This name is used within the Scripting language.")> _
    Public ReadOnly Property Name() As String
        Get
            Return moVar.Name
        End Get
    End Property

    <System.ComponentModel.Description("The Library or project in which the Property is defined")> _
    Public ReadOnly Property DefinedIn() As String
        Get
            Return moVar.VarDefinitions.Template.Templates.Library.DisplayName
        End Get
    End Property

    <System.ComponentModel.Description("The data type of the Property")> _
    Public ReadOnly Property DataType() As String
        Get
            Return msType
        End Get
    End Property

    ''' <summary>
    ''' Lists display items through ToString, so each item shows the property name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    Friend Function fVarDef() As VarDefinition
        Return moVar
    End Function

End Class

Friend Class GetUndoEventArgs
    Inherits EventArgs

    Public UndoObject As ProjectUndo
End Class
