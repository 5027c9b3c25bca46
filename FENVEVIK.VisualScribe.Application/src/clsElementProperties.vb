''' <summary>
''' Wraps an engine Element for display in a property grid, with the Description and Category
''' attributes labelling each property. Name writes straight through to the element, and the other
''' properties read from the element or its template. Element hands back the wrapped object, so
''' callers can get from a selected grid object to the element.
''' </summary>
Friend Class clsElementProperties

    Private moElem As FENVEVIK.VisualScribe.Engine.Element

    Public Sub New(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element)
        moElem = voElement
    End Sub

    <System.ComponentModel.Description("The name displayed on the Workarea, used to identify the Element")> _
    <System.ComponentModel.Category("General")> _
    Public Property Name() As String
        Get
            Name = moElem.Name
        End Get
        Set(ByVal Value As String)
            moElem.Name = Value
        End Set
    End Property

    <System.ComponentModel.Description("The name of the Template on which the Element is based")> _
    <System.ComponentModel.Category("General")> _
    Public ReadOnly Property Template() As String
        Get
            Template = moElem.Template.Name
        End Get
    End Property

    <System.ComponentModel.Category("General")> _
    <System.ComponentModel.Description("The purpose or function of the Template on which the Element is based")> _
    Public ReadOnly Property Description() As String
        Get
            Description = moElem.Template.Description
        End Get
    End Property

    <System.ComponentModel.Description("True if the Element contains other Elements")> _
    <System.ComponentModel.Category("General")> _
    Public ReadOnly Property ContainsElements() As Boolean
        Get
            ' True only when SubElements returns a collection with at least one item; AndAlso
            ' keeps Count from being read on Nothing.
            ContainsElements = (Not moElem.SubElements("") Is Nothing AndAlso moElem.SubElements("").Count > 0)
        End Get
    End Property

    Public Function Element() As FENVEVIK.VisualScribe.Engine.Element
        Element = moElem
    End Function

End Class
