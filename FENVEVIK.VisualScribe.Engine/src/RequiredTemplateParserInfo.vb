' Holds the script template that a RequiredTemplateParser looks for among an element's ancestors.
' The template is set once by the constructor. The restore and save overrides are empty, so
' nothing here is read from or written to the property XML.
Option Strict On
Option Explicit On 

Friend Class RequiredTemplateParserInfo
    Inherits ParserValueObject

#Region "Value Object Properties"

    Private moTemplate As ScriptTemplate
    ReadOnly Property Template() As ScriptTemplate
        Get
            Template = moTemplate
        End Get
    End Property
#End Region

    Public Sub New(ByVal voBelongsTo As Element, ByVal voTemplate As ScriptTemplate)
        MyBase.New(voBelongsTo)
        moTemplate = voTemplate
    End Sub

    Protected Overrides Sub OnRestoreFromPropertyXML()
    End Sub

    Protected Overrides Sub OnSave()
    End Sub

End Class
