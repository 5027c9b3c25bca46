''' <summary>
''' Two property-grid views of an engine Library: a read-only one, and a subclass that adds setters
''' for the full name and the description. Both hold the same library reference, and the editable
''' getters defer to the read-only base, so both views show the same values.
''' </summary>
Friend Class clsLibraryProperties

    Private moLib As FENVEVIK.VisualScribe.Engine.Library

    Public Sub New(ByVal voLib As FENVEVIK.VisualScribe.Engine.Library)
        moLib = voLib
    End Sub

    <System.ComponentModel.Description("The name by which the library is referenced from within a project")> _
    <System.ComponentModel.Category("General")> _
    Public ReadOnly Property ReferenceName() As String
        Get
            ReferenceName = moLib.Name
        End Get
    End Property

    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("A short name that indicates the contents of the library")> _
    Public ReadOnly Property FullName() As String
        Get
            FullName = moLib.DisplayName
        End Get
    End Property

    <System.ComponentModel.Description("The physical location of the library on disk")> _
    <System.ComponentModel.Category("General")> _
    Public ReadOnly Property File() As String
        Get
            ' An empty file name marks a library that has not been saved yet, shown as a
            ' placeholder instead of a blank.
            If moLib.FileName = "" Then
                File = "(not saved yet)"
            Else
                File = moLib.FileName
            End If

        End Get
    End Property

    <System.ComponentModel.Description("A more verbose description of the contents of the library")> _
    <System.ComponentModel.Category("General")> _
    Public ReadOnly Property Description() As String
        Get
            Description = moLib.Description
        End Get
    End Property

End Class

Friend Class clsLibraryPropertiesRW
    Inherits clsLibraryProperties

    ''' <summary>
    ''' Separate copy of the reference, because the base class keeps its own field Private.
    ''' </summary>
    Private moLib As FENVEVIK.VisualScribe.Engine.Library

    Public Sub New(ByVal voLib As FENVEVIK.VisualScribe.Engine.Library)

        MyBase.New(voLib)
        moLib = voLib

    End Sub

    ''' <summary>
    ''' Overloads hides the base read-only property so the grid sees a writable one; writes go to
    ''' the library's DisplayName.
    ''' </summary>
    Public Overloads Property FullName() As String
        Get
            FullName = MyBase.FullName
        End Get
        Set(ByVal Value As String)
            moLib.DisplayName = Value
        End Set
    End Property

    Public Overloads Property Description() As String
        Get
            Description = MyBase.Description
        End Get
        Set(ByVal Value As String)
            moLib.Description = Value
        End Set
    End Property

End Class
