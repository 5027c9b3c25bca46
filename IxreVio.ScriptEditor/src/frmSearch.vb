' Search-and-replace dialog that does no searching itself: its buttons raise DoSearch,
' ReplaceSingular and ReplacesAll for a listener to handle. Any change to the search text,
' match-case box or direction raises ResetSearch. Setting ScriptEditControl ties the dialog to
' that control's parent form, so closing the parent closes this dialog.
Imports System.Windows.Forms

Public Class frmSearch

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Combo1.Items.Add("All")
        Combo1.Items.Add("Down")
        Combo1.Items.Add("Up")
        ' Selecting index 0 (All) fires SelectedValueChanged, which raises ResetSearch before any
        ' listener can have subscribed.
        Combo1.SelectedIndex = 0
    End Sub

    Public Event DoSearch()
    Public Event ResetSearch()
    Public Event ReplaceSingular()
    Public Event ReplacesAll()

    Private moSEControl As ScriptEditControl
    ''' <summary>
    ''' Declared WithEvents so its Closed event reaches mfrmParent_Closed; assigning another form
    ''' moves that handler to it.
    ''' </summary>
    Private WithEvents mfrmParent As Form

    Public Property ScriptEditControl() As ScriptEditControl
        Get
            Return moSEControl
        End Get
        Set(ByVal Value As ScriptEditControl)
            moSEControl = Value

            ' Associate the Parent form with the search form.
            ' This will prevent cases of dangling Find boxes.
            On Error Resume Next
            ' If moSEControl is Nothing, the error is skipped and mfrmParent keeps its previous
            ' form.
            mfrmParent = moSEControl.ParentForm

        End Set
    End Property

    Private Sub Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Find.Click

        RaiseEvent DoSearch()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Close()

    End Sub

    Private Sub Combo1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Combo1.SelectedValueChanged
        RaiseEvent ResetSearch()
    End Sub

    Private Sub MatchCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MatchCase.Click
        RaiseEvent ResetSearch()
    End Sub

    ''' <summary>
    ''' Each settings change raises ResetSearch, so listeners hear of it before the next DoSearch.
    ''' </summary>
    Private Sub SearchText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchText.TextChanged
        RaiseEvent ResetSearch()
    End Sub

    Private Sub frmSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SearchText.Focus()

    End Sub

    Private Sub Replace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Replace.Click
        RaiseEvent ReplaceSingular()
    End Sub

    Private Sub ReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceAll.Click
        RaiseEvent ReplacesAll()
    End Sub

    ''' <summary>
    ''' Closes this dialog along with the form tracked through the ScriptEditControl property.
    ''' </summary>
    Private Sub mfrmParent_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmParent.Closed
        Me.Close()
    End Sub
End Class
