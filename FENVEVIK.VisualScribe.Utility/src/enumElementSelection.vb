' Two-state flag, the type of IElementDisplay.Selection; esNotSelected is zero, the default.
Imports Microsoft.VisualBasic.ControlChars

Imports FENVEVIK.VisualScribe.Engine
Imports REGISTRYLib

Imports System.Windows.Forms
Imports System

<System.Runtime.InteropServices.Guid("2E550398-E7ED-47a4-9694-5D14B76146AB")> _
Public Enum enumElementSelection
    esNotSelected
    esSelected
End Enum
