Option Explicit On 
Option Strict On

Imports System.Data.Common

''' Class: ImportTableListCreator
''' ----------------------------------------------------
'''
''' <summary>
''' Creates an ImportTableList filled from the connection passed.  The lists
''' are based on connection strings rather than connection object reference.
''' </summary>
Public Class ImportTableListCreator
    '----- CLASS DATA members -----
    Private Shared mcolTables As New Hashtable                                            'List of Import Table Name Lists, one per connection
    Private Shared mcolViews As New Hashtable                                             'list of Import View Name Lists, one per connection

    Public Shared Function GetImportTableList(ByVal voCon As DBConnectionInfo, ByVal vbTables As Boolean) As ImportTableList
        Return New ImportTableList(voCon, vbTables)
    End Function

    Public Shared Sub ClearImportLists()
        mcolTables = New Hashtable
        mcolViews = New Hashtable
    End Sub
End Class
