Option Compare Text

Imports System.ComponentModel
''' -----------------------------------------------------------------------------
''' Summary: The base class for Free Text item classes
''' -----------------------------------------------------------------------------
<Description("The base class for Free Text item classes")> _
Public MustInherit Class FreeTextItem

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the SQL representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the SQL representation of the item")> _
  Public MustOverride Function SQLText(<Description("The server to generate the SQL for")> ByVal voServer As DBServerGenHandler) As String

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the string representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the string representation of the item")> _
  Public MustOverride ReadOnly Property Text() As String

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the Display representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the Display representation of the item")> _
  Public MustOverride ReadOnly Property DisplayText() As String

End Class

''' -----------------------------------------------------------------------------
''' Summary: A free text item that simply provides a single text value
''' -----------------------------------------------------------------------------
<Description("A free text item that simply provides a single text value")> _
Public Class FreeTextItemText
   Inherits FreeTextItem

#Region " Members "

  ''' <summary>
  ''' SQLText, Text and DisplayText all return this value unchanged. The item holds no other
  ''' state.
  ''' </summary>
  Dim msText As String

#End Region

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance
  ''' -----------------------------------------------------------------------------
  <Description("Creates a new instance")> _
  Public Sub New(<Description("The text of the item")> ByVal vsText As String)

    MyBase.New()

    ' Stored as passed, with no trimming or checks.
    msText = vsText

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the SQL representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the SQL representation of the item")> _
  Public Overrides Function SQLText(<Description("The server to generate the SQL for")> ByVal voServer As DBServerGenHandler) As String

    ' The server is not used. The text goes into the SQL exactly as given, with no quoting or
    ' formatting for any server.
    Return msText

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the string representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the text representation of the item")> _
  Public Overrides ReadOnly Property Text() As String
    Get
      Return msText
    End Get
  End Property

  ''' -----------------------------------------------------------------------------
  ''' Summary: Provides the Display representation of the item
  ''' -----------------------------------------------------------------------------
  <Description("Provides the Display representation of the item")> _
  Public Overrides ReadOnly Property DisplayText() As String
    Get
      Return msText
    End Get
  End Property
End Class
