Option Compare Text

Imports System.ComponentModel
Imports System.Xml

''' <summary>
''' Holds an ordered list of free text items, either plain text or date pieces. The list can be
''' built by parsing a display string, loaded from XML child elements named T and DT, or written
''' back to them. It renders to display text or SQL by joining each item's own rendering in list
''' order. The parser turns runs between # delimiters into date items, and a # inside a quoted run
''' stays as text. Date items wrap themselves in # again for display, so displayed text parses back
''' into the same items.
''' </summary>
<Description("Maintains a collection of free text item objects")> _
Public Class FreeTextCollection
   Inherits CollectionBase

   ' Internal constructor to populate the collection from an XML node
   Friend Sub New(ByVal voFromXML As XmlNode)
      Dim oChildNodes As XmlNodeList
      Dim oChildNode As XmlNode
      Dim oItemText As FreeTextItemText
      Dim oItemDate As FreeTextItemDate

      ' The XPath union returns T and DT children in document order, so mixed text and date items
      ' keep their sequence, and elements with other names are ignored.
      oChildNodes = voFromXML.SelectNodes("T | DT")

      For Each oChildNode In oChildNodes
         Select Case oChildNode.Name
            Case "T"
               oItemText = New FreeTextItemText(oChildNode.InnerText)
               List.Add(oItemText)

            Case "DT"
               oItemDate = New FreeTextItemDate(oChildNode.InnerText)
               List.Add(oItemDate)
         End Select
      Next
   End Sub

   <Description("Creates a new instance")> _
   Public Sub New()
      MyBase.New()
   End Sub

   <Description("Adds a new item")> _
   Public Sub Add(<Description("The item to add")> ByVal voItem As FreeTextItem)
      List.Add(voItem)
   End Sub

   ' Internal method to generate the XML
   Friend Sub fSaveTo(ByVal voToXML As XmlNode)
      ' Only the two known item types are written, so an item of any other FreeTextItem subclass
      ' is skipped without output.
      For Each oItem As FreeTextItem In Me
         If TypeOf oItem Is FreeTextItemText Then
            With CType(oItem, FreeTextItemText)
               AddNode(voToXML, "T").InnerText = .Text
            End With
         ElseIf TypeOf oItem Is FreeTextItemDate Then
            With CType(oItem, FreeTextItemDate)
               ' Writes the raw text without # delimiters, which is the form the XML constructor
               ' hands back to FreeTextItemDate.
               AddNode(voToXML, "DT").InnerText = .Text
            End With
         End If
      Next
   End Sub

   <Description("Provides the plain text representation of the collection")> _
   Public Function DisplayText() As String
      Dim sResult As String = ""

      For Each oItem As FreeTextItem In Me
         ' Each item supplies its own form, so a text item "a " followed by a date item "today"
         ' yields "a #today#".
         sResult += oItem.DisplayText
      Next

      Return sResult
   End Function
   <Description("Provides the SQL representation of the collection")> _
   Public Function SQLText(<Description("The server to generate the SQL for")> ByVal voServer As DBServerGenHandler) As String
      Dim sResult As String = ""

      For Each oItem As FreeTextItem In Me
         sResult += oItem.SQLText(voServer)
      Next

      Return sResult
   End Function

   ' Represents a state machine that reads the character stream
   ' Properly handles quotes and parentheses
   ' Looks for date syntax
   <Description("Creates a new instance by populating the collection from a string")> _
   Public Sub New(<Description("The display text to be parsed")> ByVal vsDisplayText As String)
      ' Only these three characters change parser state, and the text between them is gathered in
      ' sBuffer.
      Dim abStartText As Char() = {""""c, "'"c, "#"c}
      Dim bInQuote As Boolean = False
      Dim bInParen As Boolean = False
      Dim bInDate As Boolean = False
      Dim sBuffer As String = ""
      Dim sDelimitDate As String = "#"
      Dim sDelimitQuote1 As String = """"
      Dim sDelimitQuote2 As String = "'"
      Dim iNext As Integer
      Dim sChr As String
      Dim oItemDate As FreeTextItemDate
      Dim oItemText As FreeTextItemText

      List.Clear()
      Do
         ' Each pass appends the text before the next delimiter to the buffer, and the delimiter
         ' itself is dropped at the end of the pass.
         iNext = vsDisplayText.IndexOfAny(abStartText)
         If iNext = -1 Then
            ' Leftover text becomes a final text item unless it is empty, so an unclosed date such
            ' as "#today" ends as the text item "today" without delimiters.
            If sBuffer + vsDisplayText = "" Then Exit Do
            List.Add(New FreeTextItemText(sBuffer + vsDisplayText))
            Exit Do
         End If
         sBuffer += vsDisplayText.Substring(0, iNext)
         vsDisplayText = vsDisplayText.Substring(iNext)
         sChr = vsDisplayText.Substring(0, 1)
         Select Case sChr
            Case sDelimitDate
               ' Worked example: in "x #today# y" the first # flushes "x " as a text item, the
               ' second turns "today" into a date item, and " y" is left for the end of input.
               If bInDate Then
                  bInDate = False
                  oItemDate = New FreeTextItemDate(sBuffer)
                  List.Add(oItemDate)
                  sBuffer = ""
               Else
                  If Not bInQuote AndAlso Not bInParen Then
                     If sBuffer <> "" Then
                        oItemText = New FreeTextItemText(sBuffer)
                        List.Add(oItemText)
                        sBuffer = ""
                     End If
                     bInDate = True
                  Else
                     ' A # inside a quoted run is kept literally as part of the text.
                     sBuffer += sDelimitDate
                  End If
               End If
            ' Unlike #, quote characters stay in the buffer, so a quoted run keeps its delimiters
            ' in the item text.
            Case sDelimitQuote2
               If bInParen Then
                  bInParen = False
               Else
                  If Not bInQuote AndAlso Not bInDate Then
                     bInParen = True
                  End If
               End If
               sBuffer += sDelimitQuote2
            Case sDelimitQuote1
               If bInQuote Then
                  bInQuote = False
               Else
                  If Not bInParen AndAlso Not bInDate Then
                     bInQuote = True
                  End If
               End If
               sBuffer += sDelimitQuote1
         End Select
         vsDisplayText = vsDisplayText.Substring(1)
      Loop
   End Sub
End Class
<Description("A free text item that provides a date value interpreted from a string")> _
Public Class FreeTextItemDate
   Inherits FreeTextItem

   Private msText As String

   <Description("Creates a new instance")> _
   Public Sub New(<Description("A date/time value represented as text")> ByVal vsText As String)
      msText = vsText
   End Sub
   <Description("Provides the string representation of the item")> _
   Public Overrides ReadOnly Property Text() As String
      Get
         Return msText
      End Get
   End Property
   ''' <summary>
   ''' One shared single-row table gives SQLDataString a DataRow and a DataColumn typed as Date
   ''' without building a table on each call.
   ''' </summary>
   Private Shared moDateTable As DataTable
   <Description("Provides the SQL representation of the item")> _
   Public Overrides Function SQLText(<Description("The server to generate the SQL for")> ByVal voServer As DBServerGenHandler) As String
      Dim dt As Date
      Dim dc As DataColumn
      Dim dr As DataRow
      Dim oTable As DataTable
      ' Under Option Compare Text, "Today" and "NOW" also match. Other text goes through CDate,
      ' which throws when it cannot be read as a date.
      Select Case msText.Trim
         Case "today"
            dt = Now.Date
         Case "now"
            dt = Now
         Case Else
            dt = CDate(msText)
      End Select

      ' avoid creating a new datatable for every instance
      If moDateTable Is Nothing Then
         oTable = New DataTable
         dc = New DataColumn("DateCol", GetType(Date))
         oTable.Columns.Add(dc)
         dr = oTable.NewRow
         oTable.Rows.Add(dr)
         moDateTable = oTable
      End If
      dr = moDateTable.Rows(0)
      dc = moDateTable.Columns(0)
      dr(0) = dt
      Return voServer.SQLDataString(dr, dc)
   End Function
   <Description("Provides the Display representation of the item")> _
   Public Overrides ReadOnly Property DisplayText() As String
      Get
         ' Wrapping in # lets the string constructor parse this output back into a date item.
         Return "#" & msText & "#"
      End Get
   End Property
End Class
