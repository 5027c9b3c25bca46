' Holds the three XPath expressions that pick list items, their display text and their value out
' of the source XML. Each one is read from the property's configuration sub-items ITEMID,
' DISPLAYID and VALUEID into a string field that the properties edit. Only SaveToProperty copies
' the strings back into those sub-items.
Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine
<Description("'XML List' data type design time settings.")> _
Public Class XMLListDesignTimeSettings
    Inherits DesignTimeSettings

    Private msItemIdentifier As String
    Private moItemIdentifier As CustomProperty
    Private msDisplayIdentifier As String
    Private moDisplayIdentifier As CustomProperty
    Private msValueIdentifier As String
    Private moValueIdentifier As CustomProperty

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition)
        MyBase.New(voPropertyVarDef)
        ' Registers the XML text source reference under the key XMLTEXTSOURCE, the same key that
        ' XMLListInfo.SourceXMLTextNodeRef looks up in its node references.
        Dim loRef As VarDefinitionReference = New VarDefinitionReference(voPropertyVarDef, "XMLTEXTSOURCE", "XML Text Source")
        References.Add(loRef, "XMLTEXTSOURCE")

        ' Keeps each CustomProperty alongside its cached string so that SaveToProperty can later
        ' write back to the same configuration item.
        Me.moItemIdentifier = voPropertyVarDef.Configuration.SubItem("ITEMID")
        Me.msItemIdentifier = Me.moItemIdentifier.Value
        Me.moDisplayIdentifier = voPropertyVarDef.Configuration.SubItem("DISPLAYID")
        Me.msDisplayIdentifier = Me.moDisplayIdentifier.Value
        Me.moValueIdentifier = voPropertyVarDef.Configuration.SubItem("VALUEID")
        Me.msValueIdentifier = Me.moValueIdentifier.Value
    End Sub

    <Description("The XPath value that identifies an item in the list, relative to the document root.")> _
      Public Property ItemXPathIdentifier() As String
        Get
            Return Me.msItemIdentifier
        End Get
        Set(ByVal Value As String)
            Me.msItemIdentifier = Value
        End Set
    End Property
    <Description("The XPath value that identifies the Display text, relative to the Item.")> _
      Public Property DisplayXPathIdentifier() As String
        Get
            Return Me.msDisplayIdentifier
        End Get
        Set(ByVal Value As String)
            Me.msDisplayIdentifier = Value
        End Set
    End Property

    <Description("The XPath value that identifies the ItemValue text, relative to the Item.")> _
    Public Property ValueXPathIdentifier() As String
        Get
            Return Me.msValueIdentifier
        End Get
        Set(ByVal Value As String)
            Me.msValueIdentifier = Value
        End Set
    End Property

    Protected Overrides Sub SaveToProperty()
        ' Edits made through the properties stay in memory until this runs; for example, setting
        ' ItemXPathIdentifier to "ROWS/ROW" changes the ITEMID sub-item only here.
        Me.moValueIdentifier.Value = msValueIdentifier
        Me.moItemIdentifier.Value = Me.msItemIdentifier
        Me.moDisplayIdentifier.Value = Me.msDisplayIdentifier
    End Sub

End Class
