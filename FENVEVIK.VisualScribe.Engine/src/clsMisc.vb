Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.ComponentModel

''' <summary>
''' Keeps two Collections in step, one of items and one of their keys, at the same positions.
''' This lets a key be read back by index, and an unkeyed item stores "" in the key list.
''' </summary>
Friend Class clsCollection
    Private mcolItems As Collection
    Private mcolKeys As Collection

    ''' <summary>
    ''' The count is narrowed to Short, so more than 32767 items raises an overflow.
    ''' </summary>
    Public Function Count() As Short
        Count = mcolItems.Count
    End Function

    ''' <summary>
    ''' Adding with a key that is already present replaces that entry. Both lists drop the old
    ''' one first, then the new key and item go to the end, so the item's position changes.
    ''' </summary>
    Public Sub Add(ByVal voItem As Object, Optional ByVal vsKey As Object = Nothing)
        ' Errors are ignored so that removing a key that is not yet present does not stop the
        ' add.
        On Error Resume Next
        'UPGRADE_WARNING: Couldn't resolve default property of object vsKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If Not IsNothing(vsKey) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object vsKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            mcolItems.Remove(vsKey)
            'UPGRADE_WARNING: Couldn't resolve default property of object vsKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            mcolKeys.Remove(vsKey)
            'UPGRADE_WARNING: Couldn't resolve default property of object vsKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            mcolKeys.Add(vsKey, CStr(vsKey))
            'UPGRADE_WARNING: Couldn't resolve default property of object vsKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            mcolItems.Add(voItem, CStr(vsKey))
        Else
            ' The "" placeholder keeps the key list aligned with the item list. Copy and
            ' Exists treat "" as no key.
            mcolItems.Add(voItem)
            mcolKeys.Add("")
        End If
    End Sub
    Public Sub Remove(ByVal vvKey As Object)
        ' A missing key is ignored. The key goes first, and both lists are given the same
        ' argument, so they stay aligned.
        On Error Resume Next
        mcolKeys.Remove(vvKey)
        mcolItems.Remove(vvKey)
    End Sub
    Default Public ReadOnly Property Item(ByVal vvKey As Object) As Object
        Get
            ' A missing key returns Nothing instead of raising, and ReKey relies on this.
            On Error Resume Next
            Item = mcolItems.Item(vvKey)
        End Get
    End Property
    ''' <summary>
    ''' The index is 1-based. An out-of-range index returns Nothing instead of raising.
    ''' </summary>
    Public Function Key(ByVal vnIndex As Short) As String
        On Error Resume Next
        Key = mcolKeys.Item(vnIndex)
    End Function
    ''' <summary>
    ''' Order and keys are preserved, and unkeyed items stay unkeyed. Object items are the same
    ''' references, not clones.
    ''' </summary>
    Public Function Copy() As clsCollection
        Dim colTemp As New clsCollection
        Dim nLoop As Integer
        Dim sKey As String
        For nLoop = 1 To mcolItems.Count
            sKey = mcolKeys.Item(nLoop)
            If sKey = "" Then
                colTemp.Add(mcolItems.Item(nLoop))
            Else
                colTemp.Add(mcolItems.Item(nLoop), sKey)
            End If
        Next nLoop
        Copy = colTemp
    End Function
    Public Sub Clear()
        ' Removing position 1 until the list is empty clears it whatever its size.
        Do While mcolKeys.Count > 0
            mcolKeys.Remove(1)
        Loop
        Do While mcolItems.Count > 0
            mcolItems.Remove(1)
        Loop
    End Sub
    ''' <summary>
    ''' Both checks run before anything is removed, so a failed ReKey leaves the collection
    ''' unchanged. An item stored as Nothing counts as not found.
    ''' </summary>
    Public Sub ReKey(ByVal vsOldKey As String, ByVal vsNewKey As String)
        Dim ovTest As Object
        ovTest = Me.Item(vsOldKey)
        If ovTest Is Nothing Then Err.Raise(vbObjectError, , "Item not found")
        If Me.Exists(vsNewKey) Then Err.Raise(vbObjectError, , "Unable to ReKey the item - an item with the same key already exists")
        ' Both lists append at the end, so the rekeyed item moves to the last position in each
        ' and they stay aligned.
        mcolItems.Remove(vsOldKey)
        mcolItems.Add(ovTest, vsNewKey)
        mcolKeys.Remove(vsOldKey)
        mcolKeys.Add(vsNewKey, vsNewKey)
    End Sub
    ''' <summary>
    ''' The key list stores each key as its own value, so a non-empty lookup means the key
    ''' exists. A missing key leaves sKey as "" because the error is ignored.
    ''' </summary>
    Public Function Exists(ByVal vsKey As String) As Boolean
        On Error Resume Next
        Dim sKey As String
        sKey = ""
        'UPGRADE_WARNING: Couldn't resolve default property of object mcolKeys.Item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        sKey = mcolKeys.Item(vsKey)
        Exists = (Not sKey = "")
    End Function
    Private Sub Class_Initialize_Renamed()
        mcolItems = New Collection
        mcolKeys = New Collection
    End Sub
    ''' <summary>
    ''' Every member assumes both lists exist, so they are created here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class

#Region "Exceptions"

''' <summary>
''' An exception that occurs because an item could not be loaded.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs because an item could not be loaded.")> _
Public Class CouldntLoadException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs because an item that was expected could not be found or was missing.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs because an item that was expected could not be found or was missing.")> _
Public Class ItemMissingException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs because a Script Template could not be found.
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs because a Script Template could not be found.")> _
Public Class TemplateNotFoundException
    Inherits ItemMissingException

    ''' <summary>
    ''' This type derives from ItemMissingException, so a handler for that type also catches a
    ''' missing template.
    ''' </summary>
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when an item being added to a collection is already present in that collection.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when an item being added to a collection is already present in that collection.")> _
Public Class AlreadyInCollectionException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when an attempt is made to move an item into an illegal position.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when an attempt is made to move an item into an illegal position.")> _
Public Class IllegalPositionException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An error that occurs when an action is attempted that is only allowed when no reference exists.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when an action is attempted that is only allowed when no reference exists.")> _
Public Class ReferencedException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when a libary is found to be not loaded.
''' </summary>
''' <remarks>Don't use this exception for FENVEVIK VisualScribe executable specific library loads, 
''' use ReferencedException instead.</remarks>
<Description("An exception that occurs when a libary is found to be not loaded.")> _
Public Class LibNotLoadedException
    Inherits ApplicationException

    ''' <summary>
    ''' Holds the identifier passed to either constructor, unchanged.
    ''' </summary>
    Private msLib As String
    Public ReadOnly Property LibIdentifier() As String
        Get
            LibIdentifier = msLib
        End Get
    End Property

    Sub New(ByVal message As String, ByVal vsLibIdentifier As String)
        MyBase.New(message)
        msLib = vsLibIdentifier
    End Sub
    Sub New(ByVal message As String, ByVal vsLibIdentifier As String, ByVal inner As Exception)
        MyBase.New(message, inner)
        msLib = vsLibIdentifier
    End Sub
End Class

''' <summary>
''' An exception that occurs during Script Generation.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs during Script Generation.")> _
Public Class ScriptGenerationException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when an Output Map is invalid.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when an Output Map is invalid.")> _
Public Class BadOutputMapException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when a value cannot be cast to another data type.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when a value cannot be cast to another data type.")> _
Public Class CantCastException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when a reference to another item is found to be bad or invalid.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when a reference to another item is found to be bad or invalid.")> _
Public Class BadReferenceException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' An exception that occurs when an Output Map is read-only and an attempt is made to change it.  
''' </summary>
''' <remarks></remarks>
<Description("An exception that occurs when an Output Map is read-only and an attempt is made to change it.")> _
Public Class MapReadOnlyException
    Inherits ApplicationException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

#End Region

<Description("Event argument that provides information on the progress of a task.")> _
Public Class PercentDoneArgs
    Inherits EventArgs

    Private mnDone As Integer
    <Description("The percent done (1-100).")> _
    Public ReadOnly Property PercentDone() As Integer
        Get
            PercentDone = mnDone
        End Get
    End Property

    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The percent done (1-100).")> _
                   ByVal vnDone As Integer)
        ' The value is stored as passed and is not clamped to 1-100.
        mnDone = vnDone
    End Sub
End Class
