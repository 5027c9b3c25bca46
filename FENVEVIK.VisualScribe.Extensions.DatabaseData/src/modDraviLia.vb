Imports System.IO

Module modDraviLia
    ''' <summary>
    ''' The help file of this module, beside its DLL.
    ''' </summary>
    Function DraviLiaHelpFile() As String
        Return Path.GetDirectoryName(GetType(modDraviLia).Assembly.Location) + "\DraviLia.chm"
    End Function
End Module
