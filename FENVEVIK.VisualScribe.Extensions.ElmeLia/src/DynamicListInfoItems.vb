' Minimal ListBase that lets callers build a list of ListItem objects by appending them one at a
' time through Add.
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel
<Description("Allows the creation of a custom ListBase collection of items")> _
Public Class DynamicListInfoItems
	Inherits ListBase

	<Description("Adds an item to the collection")> _
	Public Sub Add(<Description("The item to add")> ByVal voItem As ListItem)
		List.Add(voItem)
	End Sub
End Class
