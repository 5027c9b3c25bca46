Imports System.ComponentModel

''' <summary>
''' Base of the objects kept in a file of their own (Document and Library). Changed compares the
''' current SnapShot with the one taken when the object was last loaded or saved.
''' </summary>
<Description("Base class of the objects that are loaded from and saved to a file.")> _
Public MustInherit Class FileObject

    Private msFileName As String = ""
    Private msSavedSnapShot As String

    Protected MustOverride Function SnapShot() As String
    Protected MustOverride Function SaveXML() As Xml.XmlDocument
    Protected MustOverride Function Licence() As LicenceInfo

    <Description("The File name of the current object")> _
    Public Overridable ReadOnly Property FileName() As String
        Get
            Return msFileName
        End Get
    End Property

    <Description("Returns true if this object has changed since last loaded or saved")> _
    Public Overridable ReadOnly Property Changed() As Boolean
        Get
            Return msSavedSnapShot Is Nothing OrElse msSavedSnapShot <> SnapShot()
        End Get
    End Property

    ''' <summary>
    ''' An evaluation licence does not allow saving.
    ''' </summary>
    <Description("Saves the object to disk")> _
    Public Overridable Sub Save(Optional ByVal vsFileName As String = Nothing)
        If Licence().IsTrial Then Throw New BadLicenceException("This evaluation version does not allow saving")
        If vsFileName = "" Then vsFileName = msFileName
        If vsFileName = "" Then Throw New FileNameNotSetException("Filename has not yet been specified")
        SaveXML().Save(vsFileName)
        msFileName = vsFileName
        fSetChanged(False)
    End Sub

    Protected Sub SetFileName(ByVal vsFileName As String)
        msFileName = vsFileName
    End Sub

    Protected Function LoadFile(ByVal vsFileName As String) As Xml.XmlDocument
        Dim loXML As New Xml.XmlDocument
        loXML.PreserveWhitespace = True
        loXML.Load(vsFileName)
        msFileName = vsFileName
        Return loXML
    End Function

    Friend Function fLoadFile(ByVal vsFileName As String) As Xml.XmlDocument
        Return LoadFile(vsFileName)
    End Function

    Friend Sub fSetChanged(ByVal vbChanged As Boolean)
        If vbChanged Then msSavedSnapShot = Nothing Else msSavedSnapShot = SnapShot()
    End Sub

End Class

<Description("An exception that occurs when an object is saved before its file name is set.")> _
Public Class FileNameNotSetException
    Inherits ApplicationException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
