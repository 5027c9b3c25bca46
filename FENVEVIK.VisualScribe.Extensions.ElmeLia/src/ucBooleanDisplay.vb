' Read-only display of a node's boolean: the node's value object is taken as a StdBooleanInfo and
' shown as the text True with icon 1 or False with icon 0. If reading or converting the value
' throws, the text is cleared while the icon index stays as it was.
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Schema

Public Class ucBooleanDisplay
   Implements IDataDisplay

   Private oVal As StdBooleanInfo

   Public Sub New()
      InitializeComponent()
      ' The designer's image stream is not shipped: blank icons stand in for False (0) and True (1).
      imlIcons.Images.Add(New Bitmap(16, 16))
      imlIcons.Images.Add(New Bitmap(16, 16))
   End Sub

   <Description("Initialises the User control by providing it with the data to be displayed.")> _
   Public Sub DisplayData(<Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements IDataDisplay.DisplayData
      Try
         oVal = voNode.ValueObject()
         If oVal.Value Then
            lblDisplay.Text = "True"
            lblDisplay.ImageIndex = 1
         Else
            lblDisplay.Text = "False"
            lblDisplay.ImageIndex = 0
         End If
      Catch
         lblDisplay.Text = ""
      End Try
   End Sub

End Class
