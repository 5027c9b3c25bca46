' Holds the design-time settings for a 'Where Clause' property. The constructor reads two flags,
' "Or" and "FreeForm", from the "OPTIONS" sub-item of the property's configuration into Boolean
' fields that the public properties expose for editing. The constructor also registers a "GENFOR"
' reference under the key "GENTYPE". SaveToProperty writes both flags back in the same text form
' after the base class has saved its own settings.
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.Engine

<Description("'Where Clause' data type design time settings.")> _
Public Class WhereClauseDesignTimeSettings
    Inherits DesignTimeSettingsWithTableSelect

    Private moAllowOr As CustomProperty
    Private mbAllowOr As Boolean
    Private moAllowFreeForm As CustomProperty
    Private mbAllowFreeForm As Boolean

    <Description("Creates a new instance.")> _
    Public Sub New( _
                         <Description("The Property definition for which to obtain the " & _
                                      "design time settings.")> _
                         ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        moAllowOr = voPropertyVarDef.Configuration.SubItem("OPTIONS")

        ' Only a value that converts to exactly 1 turns the flag on, so any other text, including
        ' non-numeric text that Val reads as 0, leaves it False.
        mbAllowOr = (Val(moAllowOr.Value("Or")) = 1)

        ' Both flags are read from the one "OPTIONS" configuration item.
        moAllowFreeForm = voPropertyVarDef.Configuration.SubItem("OPTIONS")

        mbAllowFreeForm = (Val(moAllowFreeForm.Value("FreeForm")) = 1)

        Dim oRef As New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For")

        References.Add(oRef, "GENTYPE")
    End Sub

    <Description("Sets/gets a value that indicates if multiple criteria " & _
                 "(seperated by 'OR') are allowed.")> _
    Public Property AllowOr() As Boolean
        Get
            Return mbAllowOr
        End Get
        Set(ByVal Value As Boolean)
            mbAllowOr = Value
        End Set
    End Property

    <Description("Sets/gets a value that indicates if free form fields are allowed.")> _
    Public Property AllowFreeFormFields() As Boolean
        Get
            Return mbAllowFreeForm
        End Get
        Set(ByVal Value As Boolean)
            mbAllowFreeForm = Value
        End Set
    End Property

    Protected Overrides Sub SaveToProperty()
        ' The base settings are saved first, and then the two flags are stored.
        MyBase.SaveToProperty()

        ' Writing "1" or "0" keeps the value round-trippable through the constructor's Val(...) =
        ' 1 test.
        moAllowOr.Value("Or") = CStr(IIf(mbAllowOr, "1", "0"))

        moAllowFreeForm.Value("FreeForm") = CStr(IIf(mbAllowFreeForm, "1", "0"))
    End Sub
End Class
