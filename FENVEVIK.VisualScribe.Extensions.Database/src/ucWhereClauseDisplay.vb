' Shows a property's WHERE clause as read-only label text, built from the node's WhereClauseInfo
' value object.
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports Microsoft.VisualBasic
Imports FENVEVIK.VisualScribe.Utility

Public Class ucWhereClauseDisplay
    Implements IDataDisplay

    <Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements IDataDisplay.DisplayData
        Dim oWCI As WhereClauseInfo
        Dim vsWhere As String

        oWCI = voNode.ValueObject()
        vsWhere = oWCI.WhereString(True, WhereClauseInfo.OutputMode.WhereClauseQualified, False)
        ' In Visual Basic a Nothing string compares equal to "", so a Nothing result and an empty
        ' result both show the disabled placeholder; otherwise a clause such as A = 1 is displayed
        ' as WHERE A = 1.
        If vsWhere = "" Then
            lblDisplay.Text = "No WHERE clause specfied yet"
            lblDisplay.Enabled = False

        Else
            lblDisplay.Text = "WHERE " & vsWhere
            lblDisplay.Enabled = True

        End If

    End Sub

End Class
