''' <summary>
''' Holds one drop-down entry: its text, a description, a type that defaults to ddtObject, and an
''' optional nested DropDownItems list. ToString returns the text, so list controls show it.
''' </summary>
Public Class DropDownItem
    Public sText As String
    Public SubItems As DropDownItems
    Public nItemType As DropDownType = DropDownType.ddtObject
    Public Description As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal vsText As String, Optional ByVal vsDescription As String = "", Optional ByVal vnItemType As DropDownType = DropDownType.ddtObject, Optional ByVal voSubItems As DropDownItems = Nothing)
        sText = vsText
        nItemType = vnItemType
        SubItems = voSubItems
        Description = vsDescription
    End Sub

    Public Overrides Function ToString() As String
        Return sText
    End Function
End Class
