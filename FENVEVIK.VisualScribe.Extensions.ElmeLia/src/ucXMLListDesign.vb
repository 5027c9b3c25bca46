''' <summary>
''' Editor control for an XML List property. Init binds the nested text-source editor to the
''' SimpleText type, loads the three XPath settings into text boxes, and fills in defaults when all
''' three are blank. Each text box writes its change straight into the shared
''' XMLListDesignTimeSettings, saves it and raises DataChanged. Changes from the nested source
''' editor are forwarded through the same event.
''' </summary>
Public Class ucXMLListDesign
    Inherits System.Windows.Forms.UserControl
    Implements VisualScribe.Utility.IDesignProperty

    Public Event DataChanged As VisualScribe.Utility.IDesignProperty.DataChangedEventHandler Implements VisualScribe.Utility.IDesignProperty.DataChanged
    Private moSettings As XMLListDesignTimeSettings
    Private mbInitialising As Boolean = True

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub Init(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Implements VisualScribe.Utility.IDesignProperty.Init
        mbInitialising = True
        ' Settings are assigned before the text boxes are filled, so the TextChanged handlers
        ' below are already live during Init.
        Me.moSettings = DirectCast(voVarDef.DesignTimeSettings(), XMLListDesignTimeSettings)

        With Me.ucXMLTextSource
            .DataType = "SimpleText"
            .Init(voVarDef)
        End With

        With Me.moSettings
            Me.txtValueXPath.Text = .ValueXPathIdentifier
            Me.txtItemXPath.Text = .ItemXPathIdentifier
            Me.txtDisplayXPath.Text = .DisplayXPathIdentifier
            ' Defaults apply only when all three paths are empty. Because moSettings is already
            ' set, each assignment fires its TextChanged handler, which sees that "" differs from,
            ' say, "ITEMS/ITEM", then stores and saves the new value and raises DataChanged.
            If Me.txtValueXPath.Text = "" AndAlso Me.txtItemXPath.Text = "" AndAlso Me.txtDisplayXPath.Text = "" Then
                txtItemXPath.Text = "ITEMS/ITEM"
                txtDisplayXPath.Text = "@Display"
                txtValueXPath.Text = "@Value"
            End If
        End With

        mbInitialising = False
    End Sub

    Private Sub txtDisplayXPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDisplayXPath.TextChanged
        Try
            If Me.moSettings IsNot Nothing Then
                ' Writing only on a real difference means that refilling the box with the stored
                ' text during Init saves nothing and raises no event.
                If Me.moSettings.DisplayXPathIdentifier <> Me.txtDisplayXPath.Text Then
                    Me.moSettings.DisplayXPathIdentifier = Me.txtDisplayXPath.Text
                    Me.moSettings.Save()
                    Me.OnDataChanged()
                End If
            End If
        Catch loEx As Exception
            ' Errors from storing or saving are shown to the user rather than escaping the event
            ' handler.
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub txtItemXPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtItemXPath.TextChanged
        Try
            If Me.moSettings IsNot Nothing Then
                If Me.moSettings.ItemXPathIdentifier <> Me.txtItemXPath.Text Then
                    Me.moSettings.ItemXPathIdentifier = Me.txtItemXPath.Text
                    Me.moSettings.Save()
                    Me.OnDataChanged()
                End If
            End If
        Catch loEx As Exception
            ShowError(loEx, "")
        End Try

    End Sub

    Private Sub txtValueXPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValueXPath.TextChanged
        Try
            If Me.moSettings IsNot Nothing Then
                If Me.moSettings.ValueXPathIdentifier <> Me.txtValueXPath.Text Then
                    Me.moSettings.ValueXPathIdentifier = Me.txtValueXPath.Text
                    Me.moSettings.Save()
                    Me.OnDataChanged()
                End If
            End If
        Catch loEx As Exception
            ShowError(loEx, "")
        End Try
    End Sub

    Private Sub ucXMLTextSource_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucXMLTextSource.DataChanged
        Me.OnDataChanged()
    End Sub

    Protected Sub OnDataChanged()
        RaiseEvent DataChanged(Me, New System.EventArgs())
    End Sub

End Class
