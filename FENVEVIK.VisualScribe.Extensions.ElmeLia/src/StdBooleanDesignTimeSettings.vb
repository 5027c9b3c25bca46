' Holds the design-time settings of a Boolean property: its default value and whether its editor
' is shown as a check box or as radio buttons. The constructor reads both from the property's
' configuration, and the properties change them in memory. SaveToProperty writes them back in the
' same encoding the constructor parses.
Option Compare Text
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

<Description("'Boolean' data type design time settings.")>
Public Class StdBooleanDesignTimeSettings
    Inherits DesignTimeSettings

    Private moDefault As CustomProperty
    Private mbDefault As Boolean
    Private moDisplayStyle As CustomProperty
    Private mbStyleIsCheckBox As Boolean
    '-------------------------------------
    <Description("Creates a new instance of the class.")>
    Sub New(<Description("The Property definition to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        moDefault = voPropertyVarDef.Configuration.SubItem("DEFAULTS").SubItem("DEFAULTBOOLEAN")
        ' Val turns the stored text into a number, and any nonzero result means true. For example,
        ' "1" and "-1" give True, while "0" gives False.
        mbDefault = Val(moDefault.Value("Value")) <> 0

        moDisplayStyle = voPropertyVarDef.Configuration.SubItem("DISPLAY")
        ' Any style other than Radio, compared without regard to case, selects the check box.
        mbStyleIsCheckBox = (moDisplayStyle.Value("Style") <> "Radio")

    End Sub
    <Description("The default true/false value.")>
    Public Property DefaultValue() As Boolean
        Get
            DefaultValue = mbDefault
        End Get
        Set(ByVal Value As Boolean)
            mbDefault = Value
        End Set
    End Property
    <Description("True if the user interface is to be shown as a check box.")>
    Public Property StyleIsCheckBox() As Boolean
        Get
            StyleIsCheckBox = mbStyleIsCheckBox
        End Get
        Set(ByVal Value As Boolean)
            mbStyleIsCheckBox = Value
        End Set
    End Property

    Protected Overrides Sub SaveToProperty()
        ' Writes "1" or "0", which the constructor reads back through Val.
        moDefault.Value("Value") = IIf(mbDefault, "1", "0")
        ' Not '>>>>True' as this may happen with a responsive editor. 
        ' and anyhow sometimes "True" can be converted to "0", and sometimes to "-1"
        ' and also with arrays we cannot mix data types.

        moDisplayStyle.Value("Style") = IIf(mbStyleIsCheckBox, "CheckBox", "Radio")
    End Sub

End Class
