''' <summary>
''' Holds one named set of sub-element XML together with its key, its description and a flag that
''' marks it as the current or default set. Each value is fixed by the constructor, except the XML
''' node, which its property can replace later.
''' </summary>
<System.ComponentModel.Description("Represents a single SubElements collection as provided by a TemplateTypeBaseClass object.")> _
Public Class SubElementsItem
  'simple class used by TemplateTypeBaseClass
    Private msKey, msDesc As String
    ''' <summary>
    ''' Holds the node reference itself, so changes made to that node elsewhere show through this
    ''' property.
    ''' </summary>
    Private moXML As System.Xml.XmlNode
    ''' <summary>
    ''' Only the constructor sets this, so an item keeps the current state it was created with.
    ''' </summary>
    Private mbCurrent As Boolean

    ''' <summary>
    ''' Stores each argument as given, with no checks, so a null key, description or node is
    ''' accepted.
    ''' </summary>
    <System.ComponentModel.Description("Creates a new instance.")> _
    Public Sub New(<System.ComponentModel.Description("A Unique Identifier.")> ByVal vsKey As String, _
                   <System.ComponentModel.Description("A Description of the Sub Elements.")> ByVal vsDescription As String, _
                   <System.ComponentModel.Description("True if this set of SubElements is the 'current' or 'default'")> ByVal vbCurrent As Boolean, _
                   <System.ComponentModel.Description("The XML representing the SubElements from which an Elements object can be created.")> ByVal voXML As System.Xml.XmlNode)
        msDesc = vsDescription
        msKey = vsKey
        mbCurrent = vbCurrent
        moXML = voXML
    End Sub

    <System.ComponentModel.Description("Gets or sets the XML representing the SubElements from which an Elements object can be created.")> _
    Public Property XML() As System.Xml.XmlNode
        Get
            Return moXML
        End Get
        Set(ByVal value As System.Xml.XmlNode)
            moXML = value
        End Set
    End Property

    <System.ComponentModel.Description("True if this set of SubElements is the 'current' or 'default'")> _
    Public ReadOnly Property Current() As Boolean
        Get
            Return mbCurrent
        End Get
    End Property

    <System.ComponentModel.Description("Description of the Sub Elements.")> _
    Public ReadOnly Property Description() As String
        Get
            Return msDesc
        End Get
    End Property

    <System.ComponentModel.Description("A Unique Identifier.")> _
    Public ReadOnly Property Key() As String
        Get
            Return msKey
        End Get
    End Property
End Class
