Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' Provides UI for a PropertyDefn that is a Ordered Multi Select 
''' to specify the list of items and their order...
''' </summary>
''' <remarks></remarks>
Public Class ucMultiSelectOrdered
    Inherits ucButtonAndText
    Public Overrides Sub TEOnButtonClick()
        Dim ofrm As frmOrderedMultiSel
        Dim oInfo As DynamicListMultiOrderedInfo

        ofrm = New frmOrderedMultiSel
        ' The property's ValueObject must be a DynamicListMultiOrderedInfo. DataChanged is raised
        ' only when bEdit reports a change.
        oInfo = CType(moElem.PropertyNode(moVar.Name).ValueObject, DynamicListMultiOrderedInfo)
        If ofrm.bEdit(ParentForm, oInfo, moVar.Description) Then OnDataChanged()

    End Sub
End Class
