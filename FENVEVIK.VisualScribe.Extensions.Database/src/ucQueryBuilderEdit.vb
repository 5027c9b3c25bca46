' Opens a query builder for the edited property's stored settings, and signals a data change when
' the builder reports success.
Option Strict On
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.SpecialEdit
Imports ScribeSecure.DAO_Object
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Document
Imports FENVEVIK.VisualScribe.Framework



Public Class ucQueryBuilderEdit
    Inherits ucButtonAndText


    Public Overrides Sub TEOnButtonClick()
        Dim frmQuery As New frmQueryBuilder
        Dim oQryCreator As QueryCreator
        Dim oQryInfo As QueryBuilderInfo

        Dim oElem As Node = moElem.PropertyNode(moVar.Name)
        ' CType throws if the stored value is not a QueryBuilderInfo; a Nothing value passes
        ' through unchanged.
        oQryInfo = CType(oElem.ValueObject, QueryBuilderInfo)
        oQryCreator = New QueryCreator(moElem, moVar)
        frmQuery.SetParams(moVar, moElem, oQryInfo, oQryCreator)

        ' A False result leaves the data untouched and raises no change.
        If frmQuery.QueryBuilder Then
            OnDataChanged()
        End If

    End Sub

End Class
