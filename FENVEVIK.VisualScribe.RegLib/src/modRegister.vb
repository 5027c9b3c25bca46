''' <summary>
''' Holds a registry key path constant shared within this assembly.
''' </summary>
Friend Module modRegister

    Public Const REG_ROOT As String = "Software\Example Vendor\Chameleon"

End Module
