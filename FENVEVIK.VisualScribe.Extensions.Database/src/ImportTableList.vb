Option Explicit On 
Option Strict On

Imports System.Collections
Imports System.Data.Common

''' <summary>
''' List of TableAddItem entries for the tables or views of one connection. It is filled from a
''' ListContainer shared by every ImportTableList with the same connection string and kind.
''' </summary>
Public Class ImportTableList
    Inherits CollectionBase

    '----- DATA MEMBERS -----
    Private moConInfo As DBConnectionInfo
    Private WithEvents moListContainer As ListContainer
    Private mbRepopulating As Boolean = False  'ensures we don't get into recursive trouble with ListContainer Events

    Public Event ListChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public ReadOnly Property IsPopulated() As Boolean
        Get
            Return moListContainer.IsPopulated
        End Get
    End Property

    ''' <summary>
    ''' The container is looked up by connection string, so names already fetched for that
    ''' connection fill this list at once; otherwise items appear only after LoadList.
    ''' </summary>
    Public Sub New(ByVal voConInfo As DBConnectionInfo, ByVal vbTables As Boolean)
        moListContainer = ListContainer.GetListContainer(voConInfo.DatabaseConnection, vbTables)
        moConInfo = voConInfo
        If moListContainer.IsPopulated Then Me.LoadList()
    End Sub

    Public ReadOnly Property IsTables() As Boolean
        Get
            Return moListContainer.IsTables
        End Get
    End Property

    Public ReadOnly Property ConnectionInfo() As DBConnectionInfo
        Get
            Return moConInfo
        End Get
    End Property

    '----- CLEAR EVENT -----
    Protected Overrides Sub OnClearComplete()
        ' Clearing this list also clears the shared container, whose ArrayChanged event then
        ' reaches every other ImportTableList on it.
        MyBase.OnClearComplete()
        moListContainer.Clear()
    End Sub

    ''' <summary>
    ''' Appends one TableAddItem per name from the container, which fetches the names through the
    ''' import handler on first use. mbRepopulating is set meanwhile so the ArrayChanged raised by
    ''' that fetch does not call LoadList again, and the earlier value is restored even on error.
    ''' </summary>
    Public Sub LoadList()
        Dim lbPreviousMode As Boolean = mbRepopulating
        mbRepopulating = True
        Try
            Dim loTables(-1) As DBTable.DataTableName
            Dim loHandler As DBServerImportHandler = poGetInputHander()
            loTables = moListContainer.GetList(loHandler)
            Dim loAddItem As frmSelectTables.TableAddItem
            Dim loTab As DBTable.DataTableName
            For Each loTab In loTables
                loAddItem = New frmSelectTables.TableAddItem
                loAddItem.IsTable = Me.IsTables()
                loAddItem.Name = loTab
                loAddItem.ShowDBName = True
                If loTab.DBName = "" Then loTab.DBName = moConInfo.ImportHandler.DBConnectionName(moConInfo.DatabaseConnection, False)
                List.Add(loAddItem)
            Next
        Finally
            mbRepopulating = lbPreviousMode
        End Try
    End Sub

    ''' <summary>
    ''' With no connection object, Nothing is returned, so GetList neither queries nor marks the
    ''' container populated.
    ''' </summary>
    Private Function poGetInputHander() As DBServerImportHandler
        If moConInfo.DatabaseConnection Is Nothing Then
            Return Nothing
        Else
            Return moConInfo.ImportHandler
        End If
    End Function

    ''' <summary>
    ''' Adds a node per item under voRootNode, showing or hiding the database name in each node's
    ''' text as vbShowDBName says; the items keep their own setting.
    ''' </summary>
    Public Sub LoadListIntoTreeView(ByVal vbShowDBName As Boolean, ByVal voRootNode As TreeNode, Optional ByVal voImageRef As Utility.ImageReference = Nothing)
        pLoadListIntoTreeView(True, vbShowDBName, voRootNode, voImageRef)
    End Sub

    ''' <summary>
    ''' Same, with each item's own ShowDBName deciding the text.
    ''' </summary>
    Public Sub LoadListIntoTreeView(ByVal voRootNode As TreeNode, Optional ByVal voImageRef As Utility.ImageReference = Nothing)
        pLoadListIntoTreeView(False, False, voRootNode, voImageRef)
    End Sub

    Private Sub pLoadListIntoTreeView(ByVal vbSetShowDB As Boolean, ByVal vbShowDB As Boolean, ByVal voRootNode As TreeNode, Optional ByVal voImageRef As Utility.ImageReference = Nothing)
        Try
            If Not Me.IsPopulated Then Me.LoadList()
            ' Tables and views use different image keys; without voImageRef every node gets image
            ' 0.
            Dim lsUseKey As String = CStr(IIf(Me.IsTables, "OLEDB_TABLE", "OLEDB_VIEW"))
            Dim liImage As Integer = 0
            If Not voImageRef Is Nothing Then liImage = voImageRef.ImageIndex(lsUseKey)
            Dim loItem As frmSelectTables.TableAddItem
            Dim loNode As System.Windows.Forms.TreeNode
            Dim lbShowDB As Boolean
            For Each loItem In Me
                lbShowDB = loItem.ShowDBName
                ' ShowDBName is changed only long enough for ToString to build the node text, then
                ' restored.
                If vbSetShowDB Then
                    loItem.ShowDBName = vbShowDB
                End If
                loNode = New TreeNode(loItem.ToString)
                loItem.ShowDBName = lbShowDB
                loNode.Tag = loItem
                loNode.ImageIndex = liImage
                loNode.SelectedImageIndex = liImage
                voRootNode.Nodes.Add(loNode)
            Next
        Catch ex As Exception
            Dim loNode As TreeNode
            loNode = New TreeNode("ERROR: " + ex.Message)
            If Not voImageRef Is Nothing Then
                loNode.ImageIndex = 6
                loNode.SelectedImageIndex = loNode.ImageIndex
            End If
            voRootNode.Nodes.Add(loNode)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps this list in step with the shared container, reloading when it is populated and
    ''' clearing when it was emptied. Detaching the handler meanwhile stops the Clear here, which
    ''' clears the container and raises ArrayChanged again, from re-entering this handler endlessly.
    ''' </summary>
    Private Sub moListContainer_ArrayChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moListContainer.ArrayChanged
        RemoveHandler moListContainer.ArrayChanged, AddressOf moListContainer_ArrayChanged
        Try
            If Not mbRepopulating Then
                If Me.IsPopulated Then
                    Call LoadList()
                Else
                    Clear()
                End If
            End If
        Finally
            ' Reattached in Finally so an error while reloading does not leave the list deaf to
            ' later changes.
            AddHandler moListContainer.ArrayChanged, AddressOf moListContainer_ArrayChanged
        End Try
    End Sub

    '----- CLASS LISTCONTAINER -----
    Private Class ListContainer
        '----- CLASS DATA MEMBERS -----
        Private Shared mcolTables As New Collection                             ' list of name list containers by connection string rather than connection object reference.
        ''' <summary>
        ''' Caches keyed by connection string, one for tables and one for views. Entries are only
        ''' ever added, so each container lives for the process and is shared by all lists on that
        ''' string; Collection keys compare case-insensitively.
        ''' </summary>
        Private Shared mcolViews As New Collection
        Private Shared moNullContainer As New ListContainer(Nothing, True)      ' a list container empty

        '----- INSTANCE DATA MEMBERS -----
        Private mbIsPopulated As Boolean = False
        Private mbTables As Boolean
        Private moCon As System.Data.Common.DbConnection
        ''' <summary>
        ''' Cached names, empty until GetList fetches them and again after Clear.
        ''' </summary>
        Private maryTables(-1) As DBTable.DataTableName

        Public Event ArrayChanged(ByVal sender As Object, ByVal e As System.EventArgs)  'Informs objects acting on the array that the array has been changed

        '   --- DESCRIPTION ---
        ' These methods handle cleanup in the event of a change of structure, and
        ' event of a "Clear" maneuver (implied or not)
        '
        Private Sub New(ByVal voCon As System.Data.Common.DbConnection, ByVal vbTables As Boolean)
            mbTables = vbTables
            moCon = voCon
        End Sub

        '----- CLEAR EVENT -----
        Public Sub Clear()
            'Called when base class clears itself
            mbIsPopulated = False
            ReDim maryTables(-1)
            RaiseEvent ArrayChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property IsPopulated() As Boolean
            Get
                Return mbIsPopulated
            End Get
        End Property

        Public ReadOnly Property IsTables() As Boolean
            Get
                Return mbTables
            End Get
        End Property

        '----- LAZY LOADER getLIST -----
        Public Function GetList(ByVal voHandler As DBServerImportHandler) As DBTable.DataTableName()
            ' Fetches the names once per container; later calls, and calls with no handler, return
            ' the cached array. A container with no connection, such as the shared null container,
            ' always throws.
            If moCon Is Nothing Then
                Throw New ApplicationException("Database is not connected")
            End If
            If Not voHandler Is Nothing Then
                If Not mbIsPopulated Then
                    If mbTables Then
                        maryTables = voHandler.ExistingTables(moCon)
                    Else
                        maryTables = voHandler.ExistingViews(moCon)
                    End If
                    mbIsPopulated = True
                    ' Raised only on the first fetch, so listeners learn that the container has
                    ' filled.
                    RaiseEvent ArrayChanged(Me, EventArgs.Empty)
                End If
            End If
            Return maryTables
        End Function

        ''' <summary>
        ''' A Nothing connection maps to one shared empty container. Otherwise the container for the
        ''' connection string is returned, created and cached on first request.
        ''' </summary>
        Public Shared Function GetListContainer(ByVal voCon As System.Data.Common.DbConnection, ByVal vbTables As Boolean) As ListContainer
            Dim loLookList As Collection
            loLookList = CType(IIf(vbTables, mcolTables, mcolViews), Collection)
            If voCon Is Nothing Then
                Return moNullContainer
            Else
                If loLookList.Contains(voCon.ConnectionString) Then
                    Return DirectCast(loLookList(voCon.ConnectionString), ListContainer)
                Else
                    Dim loContainer As New ListContainer(voCon, vbTables)
                    loLookList.Add(loContainer, voCon.ConnectionString)
                    Return loContainer
                End If
            End If
        End Function
    End Class
End Class
