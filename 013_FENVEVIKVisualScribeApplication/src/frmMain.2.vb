#Region "Imports"

Imports System
Imports System.Drawing.Printing

Imports std = System.String

Imports bs = FENVEVIK.BasicLibrary.IO
Imports FENVEVIK.CodeOMUtility
Imports FENVEVIK.CodeOMUtility.CodeOMUtility
Imports FENVEVIK.FileOps.TextFileUtility
Imports FENVEVIK.VisualScribe.BackendInterface
Imports FENVEVIK.VisualScribe.Configuration
Imports FENVEVIK.VisualScribe.DataClasses
Imports FENVEVIK.VisualScribe.Project
Imports FENVEVIK.VisualScribe.Template
Imports FENVEVIK.VisualScribe.ClipBoard
Imports FENVEVIK.VisualScribe.User
Imports FENVEVIK.VisualScribe.ScriptControl
Imports FENVEVIK.VisualScribe.Generic_Objects

Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.GenDB
Imports VSAPI = FENVEVIK.VisualScribe.Commands.Generation.VSAPI

Imports Microsoft.Win32

#End Region

Partial Friend Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

End Class
