' Acts as the value object for the design-time table type, but holds no table of its own. Table
' always reads from the design-time settings of the value's property definition, and any attempt
' to assign a table throws. The save and restore hooks do nothing, and no database connection is
' supplied.
Option Compare Text


Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

<System.ComponentModel.Description("'Database Table (Design Time)' data type Value Object.")> _
Public Class DBTableDesignTimeInfo
    Inherits DBTableInfo

    <System.ComponentModel.Description("Creates a new instance of the class")> _
    Public Sub New(<System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As VisualScribe.Engine.Element, _
                   <System.ComponentModel.Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)

    End Sub

    ''' <summary>
    ''' There is nothing to persist here, since the table lives in the design-time settings.
    ''' </summary>
    Protected Overrides Sub OnSave()

    End Sub
    Protected Overrides Sub OnRestoreFromPropertyXML()

    End Sub

    Public Overrides Property Table() As System.Data.DataTable
        Get
            ' This throws if the property's DesignTimeSettings is not a
            ' DBTableDesignTimeDesignTimeSettings, and also if it is Nothing.
            Return DirectCast(Me.VarDefinition.DesignTimeSettings, DBTableDesignTimeDesignTimeSettings).Table
        End Get
        Set(ByVal value As System.Data.DataTable)
            Throw New System.ApplicationException("Unable to set to a different table - Table is specified at Design Time")
        End Set
    End Property

    Public Overrides Function DBConnection() As DBConnectionInfo
        ' No connection is provided, so callers must cope with Nothing.
        Return Nothing
    End Function
End Class
