' Defines two enumerations whose members carry Description attributes: one chooses lookup by key
' or by name, the other classifies an item as input, output or property.
#Region "Enumerations"

<System.ComponentModel.Description("Specifies the method of Key lookup.")> _
Public Enum enumKeyBy
    <System.ComponentModel.Description("Store the data against the unique key / GUID.")> _
    Key
    <System.ComponentModel.Description("Store the data against the unique name.")> _
    Name
End Enum

<System.ComponentModel.Description("Specifies whether an item is an Input, Output or Property.")> _
Public Enum enumVarDefType As Integer
    <System.ComponentModel.Description("An Input.")> _
    vdtInput = 1
    <System.ComponentModel.Description("An Output.")> _
    vdtOutput = 2
    <System.ComponentModel.Description("A Property.")> _
    vdtProperty = 3
End Enum

#End Region
