' A modal dialog for copying, moving and deleting the script templates held in the libraries of
' one document. ShowForm stores the document, fills both library combo boxes and shows the dialog.
' Picking a library in either combo box fills the list view beside it with that library's
' templates. Copy and Move share one handler that acts on the source list's selection, then
' reloads both lists and reselects the new templates in the destination by key. Each copy, move or
' delete sets a flag that ShowForm returns once the dialog closes.
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility


Public Class frmManageTemplates
    Inherits PositionSavableForm

    Public Sub New()
        InitializeComponent()

        ' Both buttons go to cmdAction_Click, which tells copy from move by comparing sender with
        ' cmdMove.
        AddHandler cmdCreate.Click, AddressOf cmdAction_Click
        AddHandler cmdMove.Click, AddressOf cmdAction_Click
    End Sub

#Region "MemberVariables"


    ''' <summary>
    ''' Set by ShowForm before any list is filled; pPopulateLibs reads it.
    ''' </summary>
    Private moDoc As FENVEVIK.VisualScribe.Engine.Document
    ''' <summary>
    ''' Reset to False in ShowForm and set to True by each template copied, moved or deleted.
    ''' </summary>
    Private mbChanged As Boolean

#End Region

#Region "PublicProperties"

    ''' <summary>
    ''' Blocks until the dialog closes, then returns True only if at least one template was copied,
    ''' moved or deleted.
    ''' </summary>
    Public Function ShowForm(ByVal vfrmParent As System.Windows.Forms.Form, _
                             ByVal voDoc As FENVEVIK.VisualScribe.Engine.Document) As Boolean

        moDoc = voDoc
        mbChanged = False

        ' The combo boxes are filled only after moDoc is assigned, because pPopulateLibs reads it.
        Call Me.pPopulateLibs(Me.cmbSource)
        Call Me.pPopulateLibs(Me.cmbDest)

        ShowDialog(vfrmParent)

        Return mbChanged
    End Function

#End Region

#Region "PrivateMethods"

    ''' <summary>
    ''' Each GenericListItem carries its Library as its value, which the selection and action
    ''' handlers cast back to Library.
    ''' </summary>
    Private Sub pPopulateLibs(ByVal vcmbLibs As ComboBox)
        Dim roLib As FENVEVIK.VisualScribe.Engine.Library
        Dim rlstItem As GenericListItem
        Dim riCnt As Integer
        Dim riMax As Integer

        vcmbLibs.Items.Clear()

        riMax = moDoc.Libraries().Count()
        ' The document's library collection is indexed from 1, so the loop runs from 1 to Count.
        For riCnt = 1 To riMax
            roLib = moDoc.Libraries().Item(riCnt)
            rlstItem = New GenericListItem(roLib.DisplayName, roLib)
            vcmbLibs.Items.Add(rlstItem)
        Next

        ' The internal library is not reached by the counted loop, so it is appended separately
        ' and always appears last.
        roLib = moDoc.Libraries().InternalLibrary()
        rlstItem = New GenericListItem(roLib.DisplayName, moDoc.Libraries().InternalLibrary())
        vcmbLibs.Items.Add(rlstItem)

        roLib = Nothing

    End Sub

    Private Sub LibList_SelectedIndexChanged(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) Handles cmbSource.SelectedIndexChanged, _
                                                                                   cmbDest.SelectedIndexChanged
        Dim rlstLib As GenericListItem
        Dim roLib As VisualScribe.Engine.Library

        rlstLib = DirectCast(DirectCast(sender, ComboBox).SelectedItem, GenericListItem)

        ' A cleared selection passes Nothing to pPopulateTemplates, which then leaves the list
        ' empty.
        roLib = Nothing
        If Not rlstLib Is Nothing Then
            roLib = DirectCast(rlstLib.Value, FENVEVIK.VisualScribe.Engine.Library)
        End If

        If sender Is cmbSource Then
            Call Me.pPopulateTemplates(lvSource, roLib)
        Else
            Call Me.pPopulateTemplates(lvDest, roLib)
        End If

    End Sub

    Private Sub pPopulateTemplates(ByVal vlstTemps As ListView, ByVal voLib As VisualScribe.Engine.Library)
        Dim rogrTree As Graphics
        Dim roNode As FENVEVIK.VisualScribe.Engine.ScriptTemplate
        Dim riInd As Integer
        Dim riMax As Integer
        Dim riWidth As Integer
        Dim roItem As ListViewItem

        'Turn off painting everything until we are done.
        Call vlstTemps.BeginUpdate()

        rogrTree = vlstTemps.CreateGraphics()

        Try
            Call vlstTemps.Items.Clear()

            ' Calling the selection handler after the clear updates the count label and the button
            ' states to match the emptied list.
            Call Me.ListView_SelectedIndexChanged(vlstTemps, System.EventArgs.Empty)

            If Not voLib Is Nothing Then
                ' The first column is reset to 50 pixels and then widened to the widest name plus
                ' 15; a name that measures 120 pixels gives a width of 135.
                vlstTemps.Columns.Item(0).Width = 50

                riMax = voLib.Templates().Count()
                For riInd = 1 To riMax
                    roNode = voLib.Templates().Item(riInd)

                    ' Root templates are left out, so they can't be selected here for copy, move
                    ' or delete.
                    If Not roNode.IsRootTemplate Then

                        roItem = New ListViewItem(roNode.Name)
                        roItem.Tag = roNode
                        roItem.ImageIndex = 0
                        Call vlstTemps.Items.Add(roItem)

                        riWidth = rogrTree.MeasureString(roNode.Name, vlstTemps.Font).Width()
                        If riWidth + 15 > vlstTemps.Columns.Item(0).Width Then
                            vlstTemps.Columns.Item(0).Width = riWidth + 15
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            ' After logging and rethrowing, the Finally block still ends the update and disposes
            ' the graphics object.
            Call modError.LogAndThrow(ex)
        Finally
            Call vlstTemps.EndUpdate()

            'Clean up my graphics DC
            Call rogrTree.Dispose()
        End Try

    End Sub

    Private Sub pnlMain_Resize(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles pnlMain.Resize
        Dim riWidth As Integer

        On Error Resume Next
        ' Splits the width left over by the middle panel between the two sides; a 600 pixel panel
        ' with an 80 pixel middle gives 260 on the left and 259 on the right.
        riWidth = (pnlMain.Width - pnlMiddle.Width) / 2

        pnlLeft.Width = riWidth
        pnlRight.Width = riWidth - 1

    End Sub

    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, _
                                              ByVal e As System.EventArgs) Handles lvSource.SelectedIndexChanged, _
                                                                                    lvDest.SelectedIndexChanged
        Dim rlvList As ListView
        Dim rbSource As Boolean
        Dim rsMessage As String
        Dim rcmdDel As Button

        rlvList = sender

        rbSource = (sender Is lvSource)

        rsMessage = rlvList.SelectedItems.Count & " items selected"
        If rbSource Then
            lblSourceCount.Text = rsMessage
        Else
            lblDestCount.Text = rsMessage
        End If

        ' Each list has its own delete button, which is enabled only while that list has a
        ' selection.
        rcmdDel = IIf(rbSource, cmdDelSource, cmdDelDest)
        rcmdDel.Enabled = (rlvList.SelectedItems.Count > 0)

        If rbSource Then
            ' Only the source list drives Create, and through cmdCreate_EnabledChanged it also
            ' drives Move.
            Me.cmdCreate.Enabled = (rlvList.SelectedItems.Count > 0)
        End If
    End Sub

    Private Sub cmdCreate_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCreate.EnabledChanged
        'Keep the buttons and enabled states in sync
        cmdMove.Enabled = cmdCreate.Enabled
    End Sub

    ''' <summary>
    ''' Get returns a Collection of the selected templates' keys, each added under its own key. Set
    ''' selects exactly those items whose template key is in the given collection.
    ''' </summary>
    Private Property poGetSelected(ByVal vlvItems As ListView) As Microsoft.VisualBasic.Collection
        Get
            Dim roList As New Microsoft.VisualBasic.Collection
            Dim roItem As ListViewItem
            Dim roNode As FENVEVIK.VisualScribe.Engine.ScriptTemplate

            For Each roItem In vlvItems.SelectedItems
                roNode = roItem.Tag

                Call roList.Add(roNode.Key, roNode.Key)
            Next

            Return roList
        End Get
        Set(ByVal voCol As Collection)
            Dim IndividualValue As String
            Dim roItem As ListViewItem
            Dim roNode As FENVEVIK.VisualScribe.Engine.ScriptTemplate

            For Each roItem In vlvItems.Items
                roNode = roItem.Tag

                Try
                    ' A key that is missing makes Item throw, and the Catch deselects that item,
                    ' so a single pass both selects and deselects.
                    IndividualValue = voCol.Item(roNode.Key)
                    roItem.Selected = True
                Catch ex As Exception
                    roItem.Selected = False
                End Try
            Next
        End Set
    End Property

    ''' <summary>
    ''' Copies (cmdCreate) or moves (cmdMove) the templates selected in the source list into the
    ''' destination library, then shows both lists again with the new templates selected.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' These start as Nothing so that the Finally block can tell whether the destination
        ' library was ever read.
        Dim roSource As Library = Nothing
        Dim roDest As Library = Nothing
        Dim roItem As ListViewItem
        Dim roNew As ScriptTemplate
        Dim roNewKeys As New Collection

        Try
            If cmbDest.SelectedItem Is Nothing Then
                Throw New ApplicationException("Choose the Destination Library first")
            End If
            roSource = DirectCast(DirectCast(cmbSource.SelectedItem, GenericListItem).Value, Library)
            roDest = DirectCast(DirectCast(cmbDest.SelectedItem, GenericListItem).Value, Library)

            For Each roItem In lvSource.SelectedItems
                If sender Is cmdMove Then
                    ' MoveFrom and CopyTemplate return the new template in the destination, and
                    ' its key is kept for reselection.
                    roNew = roDest.Templates().MoveFrom(DirectCast(roItem.Tag, ScriptTemplate))
                Else
                    roNew = roDest.Templates().CopyTemplate(DirectCast(roItem.Tag, ScriptTemplate))
                End If
                roNewKeys.Add(roNew.Key, roNew.Key)
                mbChanged = True
            Next
        Catch ex As Exception
            Call modError.ShowError(ex, "")
        Finally
            ' Both lists are refreshed even if a later template failed, and roNewKeys then holds
            ' only the templates handled before the error.
            If Not roDest Is Nothing Then
                Call pPopulateTemplates(lvSource, roSource)
                Call pPopulateTemplates(lvDest, roDest)
                poGetSelected(lvDest) = roNewKeys
            End If
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, _
                               ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdDel_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles cmdDelSource.Click, _
                                                                  cmdDelDest.Click
        Dim rbSource As Boolean
        Dim rlvList As ListView
        Dim roNode As ScriptTemplate
        Dim roItem As ListViewItem
        Dim roLib As Library = Nothing
        Dim rsMessage As String

        ' One handler serves both delete buttons, and the sender picks the list.
        rbSource = (sender Is cmdDelSource)
        rlvList = IIf(rbSource, lvSource, lvDest)

        Try
            If rlvList.Items.Count > 0 Then
                rsMessage = "WARNING: Any current projects requiring the Script Template(s) " & _
                            "you are about to delete will not be able to be opened.  A new Script Template " & _
                            "with the same name cannot replace a deleted Script Template in this situation." & vbCrLf & vbCrLf & _
                            "Click OK to continue."

                ' Templates are removed only when the user answers OK to the warning.
                If modMainGUI.MsgBox(rsMessage, MsgBoxStyle.OkCancel, "Deleting " & rlvList.SelectedItems.Count & " Script Template(s)") = MsgBoxResult.Ok Then
                    For Each roItem In rlvList.SelectedItems
                        roNode = DirectCast(roItem.Tag, VisualScribe.Engine.ScriptTemplate)

                        ' The library is taken from the template's own collection, so the refresh
                        ' shows the library the templates were removed from.
                        roLib = roNode.Templates().Library()

                        Call roNode.Templates().Remove(roNode.Key)

                        mbChanged = True
                    Next
                End If
            End If
        Catch ex As Exception
            Call modError.ShowError(ex, "")
        Finally
            'Refresh the list
            Try
                ' roLib stays Nothing when the user cancels or nothing is removed, so the list is
                ' left as it was, and errors from the refresh are swallowed.
                If Not roLib Is Nothing Then
                    Call pPopulateTemplates(rlvList, roLib)
                End If
            Catch
                'Incase the form is closed
            End Try
        End Try
    End Sub

#End Region

#Region "AllowTraceOnly"

    Private Sub frmEditWhereClause_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Points the form's help provider at the application help file when the form loads.
        Me.HelpProvider1.HelpNamespace = modMainGUI.VsGUIHelpFile()
    End Sub

#End Region

End Class
