' Event arguments that hand a script template to event handlers, with a help variant that also
' carries a help file name. Each value is set once in the constructor and only read after that.
Option Strict On
Option Explicit On 


Friend Class TemplateEventArgs : Inherits EventArgs

    Private moTemplate As Engine.ScriptTemplate

    Public Sub New(ByVal voTemplate As Engine.ScriptTemplate)
        MyBase.new()
        moTemplate = voTemplate
    End Sub

    Public ReadOnly Property Template() As Engine.ScriptTemplate
        Get
            Return moTemplate
        End Get
    End Property

End Class

Friend Class TemplateHelpEventArgs : Inherits TemplateEventArgs

    Private msHelpFile As String

    Public Sub New(ByVal voTemplate As Engine.ScriptTemplate, ByVal vsHelpFile As String)
        MyBase.New(voTemplate)
        msHelpFile = vsHelpFile
    End Sub

    Public ReadOnly Property HelpFile() As String
        Get
            Return msHelpFile
        End Get
    End Property

End Class
