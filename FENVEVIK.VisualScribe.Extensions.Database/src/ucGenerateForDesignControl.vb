' Design control for a static list. It shows a combo box captioned for choosing databases and
' fills it with the keys of the server-type collection from DBServerHandlerManager.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia

Public Class ucGenerateForDesignControl
    Inherits ucStaticListDesignControl

  Protected Overrides Function ShowComboBox() As Boolean
    Return True
  End Function

  Protected Overrides Function Caption() As String
    Return "Databases to appear in the Database List"
  End Function

  Protected Overrides Sub PopulateAllowedValues(ByVal vcmbBox As ComboBox)

    DBServerHandlerManager.ClearCachedXMLFile()
    Dim oServerManager As New DBServerHandlerManager
    Dim oTypes As DBServerHandlerManager.DBServerHandlerCollection

    oTypes = oServerManager.GenServerTypes

    ' Only each entry's key is added, and the combo's existing items are not cleared first, so
    ' calling this twice would add every key twice.
    For Each oEntry As DictionaryEntry In oTypes
      vcmbBox.Items.Add(oEntry.Key)
    Next
  End Sub
End Class
