' Button-and-text editor for a table property. TEInit runs the base initialisation and then
' fetches the property's DBTableInfo and its DataTable, creating an empty table inside a DataSet
' named NewTable if there is none. The button opens the table-structure editor on that table,
' using the design-time show-name setting and the property's description. When the editor reports
' success, the table is stored back, saved and OnDataChanged is raised. TEInit must run before the
' button is used.
Option Strict On
Option Explicit On
Imports FENVEVIK.VisualScribe.Engine
Imports System.Data.DataTable

Public Class ucTableEdit
    Inherits Utility.ucButtonAndText
    Dim moTable As System.Data.DataTable
    Dim moInfo As DBTableInfo

    Public Overrides Sub TEOnButtonClick()
        'Edit the Table structure
        Dim ofrm As New frmEditTableStructure
        Dim oConnection As DBConnectionInfo
        Try
            ' If the connection cannot be read, oConnection stays Nothing and the editor is told
            ' that no connection is available.
            oConnection = moInfo.DBConnection
        Catch ex As Exception

        End Try

        Dim oDTDesign As DBTableDesignTimeSettings = CType(moVar.DesignTimeSettings, DBTableDesignTimeSettings)

        If ofrm.EditTable(oConnection, oDTDesign.ShowTableName, Not oConnection Is Nothing, moTable, Me.ParentForm, moElem.Template.Properties().Item(msProperty).Description) Then
            moInfo.Table() = moTable
            moInfo.Save()
            OnDataChanged()
        End If
        oDTDesign = Nothing
    End Sub

    Public Overrides Function TEButtonToolText() As String
        Return "Edits the Table Structure"
    End Function

    Public Overrides Sub TEInit(ByVal voElement As Engine.Element, ByVal vsPropertyKey As String)
        MyBase.TEInit(voElement, vsPropertyKey)
        'Get the table and check it is initialised.
        Dim otbl As New DBTable, oDS As DataSet

        moInfo = CType(moElem.PropertyNode(moVar.Name).ValueObject(""), DBTableInfo)
        moTable = moInfo.Table()

        If moTable Is Nothing Then

            ' A new table is placed in a fresh DataSet, so it always belongs to a DataSet when it
            ' is edited.
            moTable = New DataTable
            oDS = New DataSet("NewTable")
            oDS.Tables.Add(moTable)

        End If

    End Sub
End Class
