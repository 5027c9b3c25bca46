' Describes one predefined database connection as a display name and a connection string, both set
' by the constructor.
Imports System.ComponentModel
Imports System.Data.Common
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports System.Data.SqlClient

<Description("Contains information about a single predefined Database Connection")> _
Public Class DBConnectionItem
  <Description("The display name of the connection")> Public Name As String
  <Description("The Connection string")> Public ConnectionStr As String
  ''' <summary>
  ''' Friend back-reference to the owning collection; the constructor does not set it, so a new item
  ''' starts with Nothing here.
  ''' </summary>
  Friend fCollection As DBConnectionCollection

  <Description("Creates a new instance")> _
  Public Sub New(<Description("The display name of the connection")> ByVal vsName As String, _
                 <Description("The Connection string")> ByVal vsConnectionStr As String)

    Name = vsName
    ConnectionStr = vsConnectionStr

  End Sub

End Class
