' Holds the design-time settings for a table-typed property. The constructor links the property to
' two other configured definitions: the source database under key "DB" and the generate-for choice
' under "GENTYPE". It also reads the EDITNAME configuration entry into a Boolean flag.
' ShowTableName changes only that flag, and SaveToProperty writes it back to the same
' configuration entry.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Runtime.InteropServices.ComTypes
Imports FENVEVIK.VisualScribe.Dialect.VB6
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Dialects.vb6.Elements

<Description("'Database Table' data type design time settings.")> _
Public Class DBTableDesignTimeSettings
    Inherits DesignTimeSettings

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voPropertyVarDef)

        Me.References.Add(New VarDefinitionReference(voPropertyVarDef, "SELECTEDDB", "Source Database"), "DB")
        Me.References.Add(New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For"), "GENTYPE")

        ' The CustomProperty is kept so that SaveToProperty writes to the same sub-item the flag
        ' was read from.
        moShowTableName = voPropertyVarDef.Configuration.SubItem("EDITNAME")
        ' Val turns numeric text into a number, so "1" gives True and "0" gives False, as does any
        ' text that does not start with a number.
        mbShowTableName = Val(moShowTableName.Value("Value")) <> 0

    End Sub

    Private moShowTableName As CustomProperty
    Private mbShowTableName As Boolean
    <Description("Sets/gets a value to indicate whether to allow the user to enter/edit the table name.")> _
    Public Property ShowTableName() As Boolean
        Get
            Return mbShowTableName
        End Get
        Set(ByVal value As Boolean)
            mbShowTableName = value
        End Set
    End Property

    Protected Overrides Sub SaveToProperty()

        ' Written as "1" or "0" so the Val test in the constructor reads it back.
        moShowTableName.Value("Value") = CType(IIf(mbShowTableName, "1", "0"), String)

    End Sub

End Class
