Imports System.ComponentModel

''' <summary>A slightly more user-friendly class to form the base for Parsers.</summary>
<Description("A slightly more user-friendly class to form the base for Parsers.")> _
Public MustInherit Class ParserBaseClass2
  Inherits ParserBaseClass

  ''' <summary>
  ''' An empty string marks a name not yet resolved. Each name is filled on first request and then
  ''' reused.
  ''' </summary>
  Protected msDesignDataProgID As String = ""
  Protected msDisplayDataProgID As String = ""
  Protected msEditDataProgID As String = ""

  ''' <summary>Returns an instance of a user control that can be used to configure the Design-time Properties of the Parser.</summary>
  <Description("Returns an instance of a user control that can be used to configure the Design-time Properties of the Parser.")> _
  Public MustOverride Function DesignDataObject() As Object

  ''' <summary>Returns an instance of a user control that can be used to display the data of the Parser.</summary>
  <Description("Returns an instance of a user control that can be used to display the data of the Parser.")> _
  Public MustOverride Function DisplayDataObject() As Object

  ''' <summary>Returns an instance of a user control that can be used to configure the Script-Building-Time Properties of the Parser.</summary>
  <Description("Returns an instance of a user control that can be used to configure the Script-Building-Time Properties of the Parser.")> _
  Public MustOverride Function EditDataObject() As Object

  ''' <summary>A string that identifies a User control that can be used to configure the Design-time Properties of the Parser.</summary>
  <Description("A string that identifies a User control that can be used to configure the Design-time Properties of the Parser.")> _
  Public Overrides Function DesignDataTypeName() As String
    ' Resolved once; the control object is requested only to read its type name. If that object is
    ' Nothing, the name stays empty and the object is requested again on every call.
    If msDesignDataProgID = "" Then
      msDesignDataProgID = ParserBaseClass.sGetComponentName(DesignDataObject())
    End If
    Return msDesignDataProgID
  End Function

  ''' <summary>A string that identifies a User control that can be used to display the data of the Parser.</summary>
  <Description("A string that identifies a User control that can be used to display the data of the Parser.")> _
  Public Overrides Function DisplayDataTypeName() As String
    ' Same lazy rule as DesignDataTypeName, using DisplayDataObject.
    If msDisplayDataProgID = "" Then
      msDisplayDataProgID = ParserBaseClass.sGetComponentName(DisplayDataObject())
    End If
    Return msDisplayDataProgID
  End Function

  ''' <summary>
  ''' Same lazy rule, using EditDataObject. A derived class that presets msEditDataProgID avoids
  ''' requesting the control.
  ''' </summary>
  Public Overrides Function EditDataTypeName() As String
    If msEditDataProgID = "" Then
      msEditDataProgID = ParserBaseClass.sGetComponentName(EditDataObject)
    End If
    Return msEditDataProgID
  End Function
End Class
