' Holds the design-time table for a property. On first read it is loaded from the property
' configuration's SCHEMA sub-item, and SaveToProperty writes it back to that same node. The
' constructor also registers a reference to the property's GENFOR item under the key GENTYPE.
Option Compare Text


Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

<System.ComponentModel.Description("'Database Table (Design Time)' data type design time settings.")> _
Public Class DBTableDesignTimeDesignTimeSettings
    Inherits DesignTimeSettings

    <System.ComponentModel.Description("Sets/gets the design time Table.")> _
    Public Property Table() As DataTable
        Get
            If moTable Is Nothing Then
                Try
                    ' Any failure while reading the schema is swallowed, leaving moTable Nothing.
                    ' The getter then returns Nothing and retries on the next read.
                    moTable = GetTableFromXML(Me.PropertyVarDef.Configuration.SubItem("SCHEMA").XMLNode)
                Catch
                End Try
            End If
            Return moTable
        End Get
        Set(ByVal value As DataTable)
            ' Assigning Nothing makes the next read reload the table from the SCHEMA XML.
            moTable = value
        End Set
    End Property
    Private moTable As DataTable

    <System.ComponentModel.Description("Creates a new instance.")> _
    Public Sub New(<System.ComponentModel.Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)
        Me.References.Add(New VarDefinitionReference(voPropertyVarDef, "GENFOR", "Generate For"), "GENTYPE")

    End Sub

    Protected Overrides Sub SaveToProperty()
        ' This goes through Table rather than moTable, so a table not yet loaded is read from the
        ' XML before being written back.
        SaveTableToXML(Me.PropertyVarDef.Configuration.SubItem("SCHEMA").XMLNode, Me.Table)
    End Sub
End Class
