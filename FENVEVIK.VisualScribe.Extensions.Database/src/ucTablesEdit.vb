Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' Button-and-text editor that opens the tables definition form for the element's property.
''' </summary>
Public Class ucTablesEdit
	Inherits FENVEVIK.VisualScribe.Utility.ucButtonAndText

	Public Overrides Sub TEOnButtonClick()
		'=========================================================
		'Purpose:
		'When Button is clicked, simply display form

		Dim loForm As New FENVEVIK.VisualScribe.Extensions.Database.frmDatabaseTablesDefine

		' A change is reported only when bShowForm returns True.
		If loForm.bShowForm(moElem.PropertyNode(msProperty)) Then
			OnDataChanged()
		End If
	End Sub

	Public Overrides Function TEButtonToolText() As String
		'=========================================================
		'Purpose:
		'Tool text for button

		Return "Edits the collection of Tables"
	End Function

	''' <summary>
	''' Only forwards to the base class.
	''' </summary>
	Public Overrides Sub TEInit(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal vsPropertyKey As String)
		'=========================================================
		'Purpose:
		'Simple wrapper to base class

		MyBase.TEInit(voElement, vsPropertyKey)

	End Sub
End Class
