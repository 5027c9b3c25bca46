''' <summary>
''' Read-only property-grid view of a script template. Template returns the wrapped object, and
''' ToString gives the template's name so lists show it by name.
''' </summary>
Friend Class clsTemplateProperties

    Private moTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate

    Public Sub New(ByVal voTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate)
        moTemplate = voTemplate
    End Sub

    Friend Function Template() As FENVEVIK.VisualScribe.Engine.ScriptTemplate
        Template = moTemplate
    End Function

    <System.ComponentModel.Description("The Display Name of the Template")> _
    Public ReadOnly Property Name() As String
        Get
            Name = moTemplate.Name
        End Get
    End Property

    <System.ComponentModel.Description("The type of Template")> _
    Public ReadOnly Property Type() As String
        Get
            'if it errors, just return..
            On Error Resume Next
            ' Looks up the template type object by TemplateType in the library's document and
            ' shows its display name; if the lookup or cast fails, execution resumes past the
            ' Return and the property yields Nothing.
            Return CType(moTemplate.Templates.Library.Document.Finder(Engine.FindObjectType.fotScriptTemplateType, moTemplate.TemplateType), Engine.TemplateTypeBaseClass).DisplayName
        End Get
    End Property

    <System.ComponentModel.Description("The purpose or use of the Template")> _
    Public ReadOnly Property Description() As String
        Get
            Description = moTemplate.Description
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return moTemplate.Name
    End Function
End Class
