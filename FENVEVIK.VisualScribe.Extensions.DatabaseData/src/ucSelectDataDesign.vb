' Design-time editor for the SQL select value, built from three child editors for the connection,
' the generate-for selection and the SQL text. Init must run first: it gives each child its data
' type, then initialises it with the same VarDefinition.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Public Class ucSelectDataDesign : Implements IDesignProperty

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDesignProperty.DataChanged

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Sub Init(ByVal voVarDef As VarDefinition) Implements IDesignProperty.Init
        Me.ucDB.DataType = "OLEDBConnection"
        Me.ucDB.Init(voVarDef)
        Me.ucGenFor.DataType = "DBSelection"
        Me.ucGenFor.Init(voVarDef)
        Me.ucSQL.DataType = "SimpleText"
        Me.ucSQL.Init(voVarDef)
    End Sub

    ''' <summary>
    ''' One handler serves all three children and re-raises with this control as sender.
    ''' </summary>
    Private Sub ucDB_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDB.DataChanged, ucGenFor.DataChanged, ucSQL.DataChanged
        RaiseEvent DataChanged(Me, e)
    End Sub
End Class
