' Contract for a page that is initialised from an XML node, returns another XML node on request,
' and raises an event carrying NextEventArgs.
Imports System.Xml

Public Interface IHelpPage

#Region "Data Members"

#Region "Events"
    Event NextAvailable(ByVal sender As Object, ByVal e As NextEventArgs)
#End Region

#End Region

#Region "Member Functions"

    Sub Init(ByVal voInfoXML As XmlNode)

    Function GetNextXML() As XmlNode

#End Region

End Interface
