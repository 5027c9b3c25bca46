' Abstract user control that shows a label and a button for one template property. Subclasses
' supply the button action and may override the label and tooltip texts. Init with a definition
' alone shows the description and disables the button. Init with an element and a property key
' runs TEInit, which loads the definition from the element's template, and then refreshes the
' texts. The button and the menu entry both run TEOnButtonClick.
Imports FENVEVIK.VisualScribe.Engine

Partial Public MustInherit Class ucButtonAndText
    Implements IUserProperty
    Implements IMenuEntry

    Protected moVar As VarDefinition
    Protected moElem As FENVEVIK.VisualScribe.Engine.Element
    Protected msProperty As String

    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IUserProperty.DataChanged
    Public Event StatusMessage(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.StatusMessageEventArgs) Implements IMenuEntry.StatusMessage

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region " Interface "

    Public MustOverride Sub TEOnButtonClick()

    Public Overridable Function TEButtonToolText() As String
        TEButtonToolText = ""
    End Function
#End Region

    ''' <summary>
    ''' Recomputes the label and tooltip from the overridable text functions. It runs after each
    ''' Init, so it sees whatever state the subclass set during initialization.
    ''' </summary>
    Private Sub pRefresh()
        lblMain.Text = TEMainText()
        Me.ttButton.SetToolTip(cmdOpen, TEButtonToolText())
    End Sub

#Region "User-Actions on controls "

    Public Overridable Function TEMainText() As String
        TEMainText = moVar.Description
    End Function

    Private Sub lblMain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMain.TextChanged
        ' lblWidth carries the same text as lblMain so that PreferredWidth can size itself from
        ' lblWidth's width.
        lblWidth.Text = lblMain.Text
    End Sub
    Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        Try
            Me.TEOnButtonClick()
        Catch oExc As System.Exception
            ' Exceptions from a subclass action are shown to the user instead of escaping the
            ' click handler.
            MsgBox(oExc.Message)
        End Try
    End Sub
#End Region

#Region "Methods called by VSCRIBE "

    ''' <summary>
    ''' Definition-only setup with no element. The button is disabled after the refresh.
    ''' </summary>
    Public Overridable Sub Init(ByVal voVar As VarDefinition) Implements IUserProperty.Init
        moVar = voVar
        msProperty = moVar.Name
        moElem = Nothing
        pRefresh()
        cmdOpen.Enabled = False
    End Sub
    Public Overridable Sub Init(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal vsPropertyKey As String) Implements IUserProperty.Init
        TEInit(voElement, vsPropertyKey)
        pRefresh()
    End Sub
    ''' <summary>
    ''' Element setup; derived controls extend it (calling MyBase.TEInit first) before the text is
    ''' shown.
    ''' </summary>
    Public Overridable Sub TEInit(ByVal voElement As FENVEVIK.VisualScribe.Engine.Element, ByVal vsPropertyKey As String)
        msProperty = vsPropertyKey
        ' The property key must name an item in the element template's Properties collection.
        moVar = voElement.Template.Properties.Item(vsPropertyKey)
        moElem = voElement
    End Sub

    Public Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs)
    End Sub

    Public Overridable Function PreferredHeight() As Integer Implements IUserProperty.PreferredHeight
        PreferredHeight = 28
    End Function

    Public Overridable Function PreferredWidth() As Integer Implements IUserProperty.PreferredWidth
        ' For example, with lblMain.Left at 10 and lblWidth.Width at 150, the result is 162.
        PreferredWidth = Me.lblMain.Left + Me.lblWidth.Width + 2  'Makes sure no text is cut out of right side of window

    End Function

    ''' <summary>
    ''' Unlike cmdOpen_Click, exceptions from TEOnButtonClick are not caught here and reach the
    ''' caller.
    ''' </summary>
    Public Sub MenuClick() Implements IMenuEntry.MenuClick
        Me.TEOnButtonClick()
    End Sub

#End Region

End Class
