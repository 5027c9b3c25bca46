' Holds the AUTOCONNECT design-time setting of a connection property: the constructor reads it
' from the property configuration and SaveToProperty writes it back as 1 or 0.
Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel

<Description("'DataBase Connection' data type design time settings.")> _
Public Class DBConnectionDesignTimeSettings
    Inherits DesignTimeSettings

    Private moAutoConnect As CustomProperty
    Private mbAutoConnect As Boolean

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        moAutoConnect = voPropertyVarDef.Configuration.SubItem("AUTOCONNECT")

        ' Val turns the stored text into a number, so any nonzero numeric text such as 2 is True
        ' and non-numeric text such as abc gives 0, which is False.
        mbAutoConnect = Not (Val(moAutoConnect.Value("Value")) = 0)

    End Sub

    <Description("Sets/gets a value to indicate whether to automatically connect to the default database on initialisation.")> _
    Public Property AutoConnect() As Boolean
        Get
            Return mbAutoConnect
        End Get
        Set(ByVal bValue As Boolean)
            mbAutoConnect = bValue
        End Set
    End Property


    Protected Overrides Sub SaveToProperty()
        moAutoConnect.Value("Value") = CStr(IIf(mbAutoConnect, "1", "0"))
    End Sub

End Class
