' Carries a single Boolean value for the Boolean parser and persists it in the property XML. The
' two-argument constructor is used for properties: it takes the property's design-time settings
' and loads either the stored value or the default. The one-argument constructor starts at False
' and reads no XML. OnSave writes the value to the property XML, and OnRestoreFromPropertyXML
' rereads it.
Option Compare Text
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

<Description("'Boolean' data type Value Object.")>
Public Class StdBooleanInfo
    Inherits ParserValueObject

    <Description("Sets/gets the actual boolean value.")>
    Public Value As Boolean

    ''' <summary>
    ''' Set only by the property constructor. When it is Nothing, pInit has no default to fall back
    ''' on.
    ''' </summary>
    Dim moDesign As StdBooleanDesignTimeSettings

    <Description("Creates a new instance for all non-property instances.")>
    Sub New(ByVal voBelongsToElement As Element)
        'For all non-property instances

        MyBase.New(voBelongsToElement)
        Value = False

    End Sub

    <Description("Creates a new instance for Property instances.")>
    Sub New(<Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
            <Description("The Node definition to which this value belongs.")> ByVal voPropertyVarDef As VarDefinition)
        ' Properties only

        MyBase.New(voBelongsToElement, voPropertyVarDef)

        Value = False
        ' CType throws if the property's settings are not Boolean design-time settings.
        moDesign = CType(voPropertyVarDef.DesignTimeSettings, StdBooleanDesignTimeSettings)

        pInit()

    End Sub
    Private Sub pInit()
        ' Reads the xml and sets up the instance variables, setting values to the defaults
        ' if the xml is not yet initialised.
        Dim loBoolValue As System.Xml.XmlNode

        loBoolValue = PropertyXML.SelectSingleNode("BOOLVALUE/@Value")
        ' The default applies only when the stored attribute is absent and settings exist. In
        ' every other case the value is read from the XML.
        If loBoolValue Is Nothing AndAlso Not (moDesign Is Nothing) Then
            ' Setup defaults...
            Value = moDesign.DefaultValue
        Else
            Value = bBoolValue(PropertyXML)
        End If

    End Sub

    Protected Overrides Sub OnSave()

        ' Writes the in-memory value into the property XML, from which pInit reads it back on
        ' restore.
        SetBoolValue(PropertyXML, Value)

    End Sub

    Protected Overrides Sub OnRestoreFromPropertyXML()

        ' Setup the initial values
        pInit()

    End Sub
End Class
