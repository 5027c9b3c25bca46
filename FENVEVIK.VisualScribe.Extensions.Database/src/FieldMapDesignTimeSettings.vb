' Holds the design-time options for a table field-mapping property: which two table sources it
' pairs, whether only one mapping is allowed, and whether a left or right field may join several
' fields on the other side. The constructor reads these from the property's configuration. It
' registers the two sources as references under the keys "LeftTable" and "RightTable", which
' FieldMapInfo later resolves. The properties change only in-memory flags, and SaveToProperty
' writes them back as "1" or "0" strings.
Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml

<System.ComponentModel.Description("'DataBase Table Field Mapping' data type design time settings.")> Public Class FieldMapDesignTimeSettings
    Inherits DesignTimeSettings

#Region " Class Declarations"

    Private moSingleSel As CustomProperty
    Private mbSingleSel As Boolean
    Private mbAllowMultipleLHJoins As Boolean
    Private mbAllowMultipleRHJoins As Boolean

    Private moAllowMultiLHJoins As CustomProperty
    Private moAllowMultirHJoins As CustomProperty

    <System.ComponentModel.Description("Creates a new instance.")> Public Sub New( _
           <System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voPropertyVarDef)

        ' The SOURCES node carries the attributes that name the left and right table sources.
        Dim oXML As XmlNode = voPropertyVarDef.Configuration.SubItem("SOURCES").XMLNode
        Dim oNodeRef As VarDefinitionReference

        ' The reference keys "LeftTable" and "RightTable" must match the names FieldMapInfo looks
        ' up through NodeReferences.
        oNodeRef = New VarDefinitionReference(AddAttribute(oXML, "LeftTable"), "Left Table")
        References.Add(oNodeRef, "LeftTable")
        oNodeRef = New VarDefinitionReference(AddAttribute(oXML, "RightTable"), "Right Table")
        References.Add(oNodeRef, "RightTable")

        moSingleSel = voPropertyVarDef.Configuration.SubItem("SINGLESELECTION")
        ' Val turns the stored text into a number, so "1" reads as True and non-numeric text reads
        ' as 0, which is False.
        mbSingleSel = (Val(moSingleSel.Value("Value")) <> 0)

        moAllowMultiLHJoins = voPropertyVarDef.Configuration.SubItem("ALLOWMULTILHS")
        mbAllowMultipleLHJoins = (Val(moAllowMultiLHJoins.Value("Value")) <> 0)

        moAllowMultirHJoins = voPropertyVarDef.Configuration.SubItem("ALLOWMULTIRHS")
        mbAllowMultipleRHJoins = (Val(moAllowMultirHJoins.Value("Value")) <> 0)

    End Sub

    <System.ComponentModel.Description("Sets/gets a value that indicates if only a single mapping is allowed.")> _
                      Public Property SingleSelection() As Boolean
        Get
            Return mbSingleSel
        End Get
        Set(ByVal value As Boolean)
            mbSingleSel = value
        End Set
    End Property


    <System.ComponentModel.Description("Sets/gets a value that indicates fields on the left may be joined to multiple items on the right.")> Public Property AllowMultipleJoinsOnLeft() As Boolean
        Get
            Return mbAllowMultipleLHJoins
        End Get
        Set(ByVal Value As Boolean)
            mbAllowMultipleLHJoins = Value
        End Set
    End Property

    <System.ComponentModel.Description("Sets/gets a value that indicates fields on right left may be joined to multiple items on the left.")> Public Property AllowMultipleJoinsOnRight() As Boolean

        Get
            Return mbAllowMultipleRHJoins
        End Get
        Set(ByVal Value As Boolean)
            mbAllowMultipleRHJoins = Value
        End Set
    End Property

#End Region

#Region "DoUpdate"

    Protected Overrides Sub SaveToProperty()

        ' Each flag goes back as "1" or "0", the same form the constructor parses with Val.
        moSingleSel.Value("Value") = CStr(IIf(mbSingleSel, "1", "0"))
        moAllowMultiLHJoins.Value("Value") = CStr(IIf(mbAllowMultipleLHJoins, "1", "0"))
        moAllowMultirHJoins.Value("Value") = CStr(IIf(mbAllowMultipleRHJoins, "1", "0"))

    End Sub

#End Region


End Class
