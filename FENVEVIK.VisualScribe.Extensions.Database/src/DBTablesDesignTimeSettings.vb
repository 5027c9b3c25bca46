' Sets up design-time settings for the 'Database Tables' property by registering references to the
' SELECTEDDB and GENFOR properties under the keys DB and GENTYPE, the same keys DBTablesInfo uses
' for its node references.
Option Compare Text
Option Strict On


Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine


<Description("'Database Tables' data type design time settings.")> Public Class DBTablesDesignTimeSettings : Inherits DesignTimeSettings

    <Description("Creates a new instance.")> Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voPropertyVarDef)

        'Add individual design time references to other custom properties
        Dim loNewRef As VarDefinitionReference
        loNewRef = New VarDefinitionReference(voPropertyVarDef, "SELECTEDDB", "Source Database")
        References.Add(loNewRef, "DB")

        loNewRef = New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For")
        References.Add(loNewRef, "GENTYPE")

    End Sub

    ''' <summary>
    ''' Nothing is written back here; the settings consist only of the references added in the
    ''' constructor.
    ''' </summary>
    Protected Overrides Sub SaveToProperty()

    End Sub


End Class
