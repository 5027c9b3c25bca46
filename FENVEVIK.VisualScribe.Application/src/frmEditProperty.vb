' Builds a dialog with one editor control for each property of an element's template, stacks the
' controls vertically and sizes the form to fit them. When only one menu-style control is visible,
' it runs that control's menu action instead of showing the form. EditProperties takes a
' whole-element undo snapshot before loading the controls. Each DataChanged event validates the
' current snapshot and opens a fresh one, and a timer later notifies the element and
' re-initialises the other controls. On Cancel, everything from the initial snapshot onward is
' undone if that snapshot was validated.
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

Friend Class frmEditProperty
    Inherits Windows.Forms.Form

    ''' <summary>
    ''' Holds the editor controls in template property order, and every item is both a Control and
    ''' an IUserProperty. The VB Collection is 1-based, matching the index kept in each control's
    ''' Tag.
    ''' </summary>
    Private mcolPropertyControls As New Collection
    Private moTemplate As ScriptTemplate
    Private moElement As Element
    Private mbAllowTemplateEdit As Boolean = False

    Private mbDataChanged As Boolean
    ''' <summary>
    ''' Set by DataChanged and cleared by the timer tick, so several quick edits produce a single
    ''' element notification and refresh.
    ''' </summary>
    Private mbNotifyChanged As Boolean
    ''' <summary>
    ''' Declared WithEvents so BeforeAutoRemove can replace the snapshot before the undo stack
    ''' discards it.
    ''' </summary>
    Private WithEvents moSnapShot As ProjectSnapShot
    Private WithEvents moInitialSnapShot As ProjectSnapShot

    Private mbInitRequired As Boolean = False

    Private mimlIcons As ImageList

    ''' <summary>
    ''' Re-entrancy guard for pUpdateControls, because re-initialising a control can raise
    ''' DataChanged again.
    ''' </summary>
    Private mbUpdatingControls As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Blocks until the dialog closes, or returns at once when it is bypassed. The snapshot fields
    ''' are set to Nothing before it returns, so the snapshot handlers only act during this call.
    ''' </summary>
    Public Sub EditProperties(ByVal voElement As Element, _
                              ByVal voParent As Form, _
                              ByVal vbAllowTemplateEdit As Boolean, _
                              ByVal voUndo As ProjectUndo, _
                              ByVal vimlIcons As ImageList)

        SetFormIcon(Me, vimlIcons, 7)
        mimlIcons = vimlIcons

        mbAllowTemplateEdit = vbAllowTemplateEdit
        Me.cmdAdd.Visible = Me.mbAllowTemplateEdit
        Me.cmdAdd.Enabled = voElement.Document.LicenceInfo.IsEnabled(LicenceInfo.Mode.EditLibraries)

        moElement = voElement
        moTemplate = moElement.Template()
        ' Taken before any control is created, so every later edit, including template changes
        ' made through cmdAdd, falls after this undo point.
        moInitialSnapShot = voUndo.GetSnapShot(voElement, ProjectUndo.ElementSnapShotType.WholeElement)
        moSnapShot = moInitialSnapShot
        mbDataChanged = False
        mbNotifyChanged = False
        If TypeOf voElement Is RootElement Then
            Me.Text = "Project Property Settings"
        Else
            Me.Text = "Properties of '" & voElement.Name & "'"
        End If
        pLoadPropertyControls()

        Dim bLoadForm As Boolean = False
        ' Counts only controls with a non-zero height, which pLoadPropertyControls has already set
        ' from each control's PreferredHeight.
        Dim vnVisibleControls As Integer = pnVisibleControls()

        ' With zero visible controls and template editing off, bLoadForm stays False and the form
        ' closes without being shown.
        If vnVisibleControls > 1 Or mbAllowTemplateEdit Then
            'Show the gui
            bLoadForm = True
        ElseIf vnVisibleControls = 1 Then
            ' With exactly one visible control, the dialog is skipped only if that control
            ' implements IMenuEntry; its MenuClick then does the editing in place of this form.
            Dim oCtrl As IMenuEntry
            oCtrl = poFirstVisibleControl()
            If oCtrl Is Nothing Then
                bLoadForm = True
            Else
                bLoadForm = False
                oCtrl.MenuClick()
            End If
        End If

        If bLoadForm Then
            If Me.ShowDialog(voParent) = Windows.Forms.DialogResult.Cancel Then
                'Only undo the snapshots if the one of them is validated.  This allows sub-form interactions to have propogated 
                '  destructive or constructive effects to the Element (over which we don wish to assume responsibility at this level).
                '  For example, delteing properties etc.
                If moInitialSnapShot.Validated Then
                    'Undo initial snapshot and all subsequent ones.
                    moInitialSnapShot.ProjectUndo.Undo(moInitialSnapShot)
                End If
            End If
        Else
            ' Close releases the form that was built but never shown, in both the
            ' single-menu-control case and the zero-controls case.
            Me.Close()
        End If

        moInitialSnapShot = Nothing
        moSnapShot = Nothing

    End Sub

    Private Sub pValidDateSnapshot(ByVal vsValText As String)
        ' The second argument is True only while the current snapshot is still the initial one;
        ' the returned snapshot replaces the current one.
        moSnapShot = moSnapShot.Validate(vsValText, moSnapShot Is moInitialSnapShot)
        ' A new snapshot is opened at once, so the next change is recorded as its own undo step
        ' after the one just validated.
        moSnapShot = moSnapShot.ProjectUndo.GetSnapShot(moElement, ProjectUndo.ElementSnapShotType.WholeElement)
    End Sub

    ''' <summary>
    ''' Rebuilds all editors from scratch; cmdAdd_Click calls it again after the template's
    ''' properties may have changed.
    ''' </summary>
    Private Sub pLoadPropertyControls()

        Dim bIsEnabled As Boolean
        Dim i As Integer
        Dim oUserPropertyControlType As Type = Nothing
        Dim oUserProperty As IUserProperty
        Dim oVarDef As VarDefinition
        Dim sError As String = ""
        Dim oControl As Control


        'Remove any previous controls for this feature.
        For Each oControl In Me.mcolPropertyControls
            RemoveControlFromParent(oControl, True)
        Next

        Me.mcolPropertyControls = New Collection

        Me.lblInfo.Visible = False
        Me.lblInfo.Dock = DockStyle.None

        'Cycle thorugh VarDefs associated with the template
        For i = 1 To Me.moTemplate.Properties.Count()
            oVarDef = Me.moTemplate.Properties.Item(i)
            Try
                oUserPropertyControlType = Nothing
                bIsEnabled = True
                'Retrieve the PropertyType from the VarDefinintion
                oUserPropertyControlType = oGetUserPropType(oVarDef)
            Catch Ex As Exception
                ' The error number is the one the existing comment labels as not registered. That
                ' case leaves the type as Nothing, so the property gets no control at all, while
                ' any other error shows a ucNullUserProperty carrying the message.
                If Err.Number = -2147221501 Then
                    'Not Registered!
                    bIsEnabled = False
                Else
                    sError = "Error for Property '" & oVarDef.Name & "': " & Ex.Message
                End If
                If bIsEnabled Then
                    oUserPropertyControlType = GetType(ucNullUserProperty)
                End If
            End Try
            If (oUserPropertyControlType IsNot Nothing) Then
                Try
                    'Create an instance of the UserPropertyControl
                    oControl = CType(Activator.CreateInstance(oUserPropertyControlType), Control)
                    oUserProperty = CType(oControl, IUserProperty)
                    'Allow the newly created UserPropertyControl to initialise itself from the VarDefinition:
                    oUserProperty.Init(moElement, oVarDef.Name)
                Catch Ex As Exception
                    sError = "Error for Property '" & oVarDef.Name & "': " & Ex.Message
                    ' A failure while constructing or initialising also falls back to
                    ' ucNullUserProperty, so each property that has a control type still takes one
                    ' slot in the list.
                    oControl = New ucNullUserProperty
                    oUserProperty = CType(oControl, IUserProperty)
                    oUserProperty.Init(moElement, oVarDef.Name)
                End Try

                'then directly add the control to our documents zOrders etc.
                '-----------------------------------------------------------------------
                'add the new controls then initialise them
                oControl.Location = New Point(0, 0)
                Me.pnlPropertiesControls.Controls.AddRange(New Control() {oControl})
                oControl.Width = Me.pnlPropertiesControls.Width
                oControl.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top

                ' pUpdateControls reads this Tag back to find the property's VarDefinition by
                ' index.
                oControl.Tag = i 'Keep the Collection index in our Tag property!

                'add ourselves to the cascading list
                Call mcolPropertyControls.Add(oControl)


                ' The handler stays attached for the lifetime of the control and is not removed
                ' when the controls are rebuilt.
                AddHandler oUserProperty.DataChanged, AddressOf UserProperty_DataChanged

                If TypeOf oUserProperty Is ucNullUserProperty Then
                    'Assign the error value
                    CType(oUserProperty, ucNullUserProperty).Text = sError
                End If

            End If
        Next

        ' The minimum width makes the panel at least as wide as the three buttons plus 12 pixels
        ' of spacing.
        pRepositionUserPropertyControls(Me.cmdOK.Width + Me.cmdCancel.Width + Me.cmdAdd.Width + 12)

        ' Shows the information label in a fixed 260 by 150 panel only when template editing is
        ' allowed and nothing else would be visible.
        If pnVisibleControls() = 0 And mbAllowTemplateEdit Then
            'This project doesn't have any templates.  Display the information message and resize the control.

            Me.pnlPropertiesControls.Size = New Size(260, 150)
            Me.ClientSize = New Size(Me.pnlPropertiesControls.Width + 8, Me.pnlPropertiesControls.Top + Me.pnlPropertiesControls.Height + Me.pnlButtons.Height)
            Me.lblInfo.Dock = DockStyle.Fill
            Me.lblInfo.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' A control whose PreferredHeight is 0 gets height 0 during repositioning and is treated as
    ''' hidden here.
    ''' </summary>
    Private Function pnVisibleControls() As Integer
        Dim oControl As Windows.Forms.Control
        Dim nCount As Integer = 0
        For Each oControl In Me.mcolPropertyControls
            If oControl.Height <> 0 Then
                nCount += 1
            End If
        Next
        Return nCount
    End Function

    ''' <summary>
    ''' Returns Nothing when no visible control implements IMenuEntry, and EditProperties then shows
    ''' the form.
    ''' </summary>
    Private Function poFirstVisibleControl() As IMenuEntry
        Dim oControl As Windows.Forms.Control
        Dim nCount As Integer = 0
        For Each oControl In Me.mcolPropertyControls
            If oControl.Height <> 0 Then
                If TypeOf oControl Is IMenuEntry Then
                    Return CType(oControl, IMenuEntry)
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Function psValidateText() As String
        Return "Editing of Property Data for Element '" & moElement.Name & "'"
    End Function

    ''' <summary>
    ''' Raised by any editor. Validation happens at once, while the element notification and the
    ''' refresh of the other controls are deferred to tmrChanged_Tick.
    ''' </summary>
    Private Sub UserProperty_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            mbDataChanged = True
            mbNotifyChanged = True

            If TypeOf sender Is IUserProperty Then

                moCurProperty = CType(sender, IUserProperty)
                pValidDateSnapshot(psValidateText())

            End If

        Catch Ex As Exception
            ShowError(Ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The editor that last raised DataChanged. The timer refresh skips it so the control being
    ''' typed into is not re-initialised.
    ''' </summary>
    Dim moCurProperty As IUserProperty

    ''' <summary>
    ''' Re-initialises each editor except the one being edited, so values that depend on other
    ''' properties stay current. An error in one control is shown and the loop moves on, while an
    ''' error outside that inner block is logged and rethrown.
    ''' </summary>
    Private Sub pUpdateControls(ByVal voCurProperty As IUserProperty)
        If Not mbUpdatingControls Then
            mbUpdatingControls = True
            Try

                Dim oUserProperty As IUserProperty
                Dim oVarDef As VarDefinition
                Dim oControl As Control

                For Each oUserProperty In mcolPropertyControls
                    If voCurProperty IsNot oUserProperty Then
                        oControl = CType(oUserProperty, Control)
                        oVarDef = moElement.Template.Properties.Item(CInt(Val(oControl.Tag)))
                        'Allow the newly created UserPropertyControl to initialise itself from the VarDefinition:
                        Try
                            oUserProperty.Init(moElement, oVarDef.Name)
                        Catch Ex As Exception
                            ShowError(Ex, "")
                        End Try
                    End If
                Next

            Catch Ex As Exception
                LogAndThrow(Ex)
            Finally
                mbUpdatingControls = False
            End Try
        End If
    End Sub

    Private Sub pRepositionUserPropertyControls(ByVal vnMinWidth As Integer)
        Dim nTotal As Integer = 0

        ' The panel width is the required width plus twice ucDesignControl.Margin.
        Me.pnlPropertiesControls.Width = vnMinWidth + ucDesignControl.Margin * 2

        Dim oUserProperty As IUserProperty
        Dim oControl As Windows.Forms.Control
        Dim nWidth As Integer
        For Each oControl In Me.mcolPropertyControls
            oControl.Location = New Point(0, nTotal)
            oUserProperty = CType(oControl, IUserProperty)
            nWidth = oUserProperty.PreferredWidth()
            ' If any control wants more width than allowed, layout restarts from the top with that
            ' width. For example, a minimum of 200 and a control preferring 260 triggers one
            ' restart at 260. Each restart raises the minimum, so the recursion ends.
            If nWidth > vnMinWidth Then
                pRepositionUserPropertyControls(nWidth)
                Exit Sub
            Else
                oControl.Height = oUserProperty.PreferredHeight()
                ' Visible controls are spaced 4 pixels apart. Hidden controls take no space, so
                ' two controls of height 20 and 0 give a total of 24.
                nTotal += oControl.Height + IIf(oControl.Height = 0, 0, 4)
                Me.pnlPropertiesControls.Height = nTotal
            End If
        Next

        Dim nFullHeight As Integer
        Dim nBorderHeight As Integer = Me.Size.Height - Me.ClientSize.Height
        nFullHeight = Me.pnlEnclosing.Top + Me.pnlPropertiesControls.Height + Me.pnlButtons.Height

        Me.ClientSize = New Size(Me.pnlPropertiesControls.Width + 8, nFullHeight)

        ' If the window with its borders would exceed the screen height minus 30, the height is
        ' capped and the enclosing panel scrolls. For example, with a 1080-pixel screen, a
        ' 30-pixel border and a 1100-pixel layout, the client height becomes 1020.
        If (nFullHeight + nBorderHeight) > Screen.PrimaryScreen.Bounds.Height - 30 Then
            'Set the height to the maximum available, then shrink the pnlPropertyControls to fill and add an AutoScroll proprty
            Me.ClientSize = New Size(Me.ClientSize.Width + SystemInformation.VerticalScrollBarWidth + 8, Screen.PrimaryScreen.Bounds.Height - 30 - nBorderHeight)
            Me.pnlPropertiesControls.Dock = DockStyle.None
            Me.pnlPropertiesControls.DockPadding.All = 0 'length of field-handle
            Me.pnlPropertiesControls.Location = New Point(4, 4)
            Me.pnlPropertiesControls.Size = New Size(Me.pnlEnclosing.Width - SystemInformation.VerticalScrollBarWidth - 8, nTotal)
            Me.pnlPropertiesControls.Anchor = (AnchorStyles.Top Or AnchorStyles.Left)

            Me.pnlEnclosing.AutoScroll = True
        Else
            Me.pnlPropertiesControls.Dock = DockStyle.Fill
            Me.pnlPropertiesControls.DockPadding.All = 4
            Me.pnlEnclosing.AutoScroll = False
        End If
    End Sub

    ''' <summary>
    ''' Edits the template's property list in a separate dialog using the same undo history, then
    ''' rebuilds the editors to reflect added or removed properties.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim frmProp As New frmEditRootProperties

        Try
            frmProp.ShowForm(moTemplate, Me, moSnapShot.ProjectUndo(), mimlIcons)
            pLoadPropertyControls()
        Catch Ex As Exception

            ShowError(Ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' When the undo stack is about to drop the current snapshot, a fresh whole-element snapshot is
    ''' taken so later validations still have one to act on.
    ''' </summary>
    Private Sub moSnapShot_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShot.BeforeAutoRemove
        Try
            moSnapShot = moSnapShot.ProjectUndo.GetSnapShot(moElement, ProjectUndo.ElementSnapShotType.WholeElement)
        Catch Ex As Exception
            ShowError(Ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Delivers the deferred change notification. Clearing the flag first means a DataChanged
    ''' raised during the refresh schedules another tick instead of being lost.
    ''' </summary>
    Private Sub tmrChanged_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrChanged.Tick
        Try
            If mbNotifyChanged Then


                mbNotifyChanged = False

                moElement.PropertyDataChanged()
                pUpdateControls(moCurProperty)
            End If
        Catch Ex As Exception
            ShowError(Ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' An unvalidated initial snapshot is validated before auto-removal so that Cancel can still
    ''' undo back to it.
    ''' </summary>
    Private Sub moInitialSnapShot_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moInitialSnapShot.BeforeAutoRemove
        Try
            If moInitialSnapShot.Validated = False Then
                ' If the initial snapshot is also the current one, pValidDateSnapshot validates it
                ' and opens a replacement; otherwise only the initial snapshot is validated.
                If moInitialSnapShot Is moSnapShot Then
                    pValidDateSnapshot(psValidateText())
                Else
                    moInitialSnapShot.Validate(psValidateText(), False)
                End If
            End If
        Catch Ex As Exception
            ShowError(Ex, "")
        End Try

    End Sub


    Private Sub frmEditProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = VsGUIHelpFile()
    End Sub

    Private Sub frmEditProperty_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Pumps messages until a timer tick clears the pending notification, so the element is
        ' told about the last change before the form closes.
        While mbNotifyChanged
            System.Windows.Forms.Application.DoEvents()
        End While

    End Sub
End Class
