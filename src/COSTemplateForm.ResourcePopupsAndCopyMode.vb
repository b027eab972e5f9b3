' Drives the form's resource-name popup, its resource-visibility checklist popup and the
' copy-range controls. Opening the name popup turns storage auto reload off and sets a flag that
' enables the uniqueness check. QueryCloseUp keeps the popup open while that check fails, and
' Closed turns auto reload back on, writes the edited name through its binding and refreshes
' storage. The checklist is rebuilt from storage each time it opens, and Select All and Unselect
' All buttons are added beneath it on the first opening. The copy radio buttons switch between a
' day count and a start/end date range whose end may not precede its start.
Option Explicit On

Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Infrastructure.Library.Infrastructure.Library
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.UI
Imports DevExpress.XtraEditors
Imports Interface_Library.WICAppointmentProperties.Interface
Imports System.ComponentModel
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports Appiontment_Library.WICAppointment
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Interface_Library.WICAppointmentProperties.Interface

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IMasterSchedule

#Region "Fields"

#End Region

#Region "Resources"

    ''' <summary>
    ''' Builds every combo item's display text, using the textbox text for the selected item, and
    ''' reports a clash when the distinct count is smaller. Example: items A, B, C with index 1
    ''' selected and "A" typed gives A, A, C, which has 2 distinct values out of 3, so the result is
    ''' False. String comparison is case-sensitive, so "a" and "A" both pass.
    ''' </summary>
    Public Function IsResourceNameUnique() As Boolean

        Dim valid As Boolean = True

        Dim ServiceErrorMessages As New ClientList(Of cErrorMessage)

        ' Outside the popup session, or with an empty presenter list, the result stays True.
        If _maintainResourcesOpened Then

            If Not _presenter.Data.cScheduleResourceList Is Nothing AndAlso _presenter.Data.cScheduleResourceList.Count <> 0 Then

                Dim l As New List(Of String)

                For loop1 As Integer = 0 To cboResourceSelector.Items.Count - 1

                    ' With SelectedIndex at -1, no item is replaced, and the typed text is not
                    ' part of the comparison.
                    If loop1 <> cboResourceSelector.SelectedIndex Then
                        l.Add(CType(cboResourceSelector.Items(loop1), cScheduleResource).DisplayText)
                    Else
                        l.Add(Me.txtResourceName.Text)
                    End If

                Next

                If l.Count <> l.AsQueryable.Distinct.Count Then
                    valid = False
                End If

            End If

        End If

        Return valid

    End Function

    Private Sub btnMaintainResourcesPopupClose_Click(sender As System.Object, e As System.EventArgs) Handles btnMaintainResourcesPopupClose.Click

        Me.PopupContainerEdit1.ClosePopup()

    End Sub

    Private Sub PopupContainerEdit1_Popup(sender As Object, e As EventArgs) Handles PopupContainerEdit1.Popup

        Me.hpHelp.SetShowHelp(Me, False)

        ' Automatic reload stays off while names are edited in the popup. The Closed handler turns
        ' it back on first, whatever else it does.
        Me.SchedulerStorage1.Resources.AutoReload = False

        _maintainResourcesOpened = True

    End Sub

    ''' <summary>
    ''' With no bound resources, closing is never vetoed. Otherwise the popup stays open until the
    ''' entered-name check succeeds.
    ''' </summary>
    Private Sub PopupContainerEdit1_QueryCloseUp(sender As Object, e As CancelEventArgs) Handles PopupContainerEdit1.QueryCloseUp

        Dim boolcancel As Boolean = False

        If Not _bsResource Is Nothing AndAlso _bsResource.Count <> 0 Then

            If Not IsResourceNameEnteredandUnique() Then
                boolcancel = True
            End If

        End If

        e.Cancel = boolcancel

    End Sub

    Private Sub PopupContainerEdit1_Closed(sender As Object, e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles PopupContainerEdit1.Closed

        ' Auto reload is restored before the guard, so it comes back on even when there are no
        ' resources to save.
        Me.SchedulerStorage1.Resources.AutoReload = True

        If Not _bsResource Is Nothing AndAlso _bsResource.Count <> 0 Then

            Try

                Me._presenter.LockTheMouse()

                Cursor.Current = Cursors.WaitCursor

                ' Pushes the textbox value into the first binding's data source explicitly, so
                ' that the following RefreshData reloads storage with the edited name.
                Me.txtResourceName.DataBindings(0).WriteValue()

                Me.SchedulerStorage1.RefreshData()

                Cursor.Current = Cursors.Default

            Catch ex As Exception

                ' The exception is rethrown unchanged, and the Finally block still unlocks the
                ' mouse and restores help.
                Throw

            Finally

                Me._presenter.UnLockTheMouse()

                Me.hpHelp.SetShowHelp(Me, True)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Does a linear scan of storage resources and returns the first one with a matching Id, or
    ''' Nothing when none matches.
    ''' </summary>
    Public Function GetResource(id As Integer) As Resource

        Dim r As Resource = Nothing

        For Each res As Resource In Me.SchedulerStorage1.Resources.Items
            If res.Id = id Then
                r = res
                Exit For
            End If
        Next

        Return r

    End Function

    Private Sub txtResourceName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtResourceName.KeyPress

        ' Turning the key into ChrW(0) and marking it handled drops the comma, so a comma can
        ' never be typed into a name.
        If CType(e.KeyChar, String) = "," Then
            e.KeyChar = ChrW(0)
            e.Handled = True
        End If

    End Sub

    Private Sub txtResourceName_LostFocus(sender As Object, e As EventArgs) Handles txtResourceName.LostFocus

        ' The return value is discarded, so leaving the box runs the check only for whatever the
        ' check does itself.
        IsResourceNameEnteredandUnique()

    End Sub

    Private Sub resourcesPopupCheckedListBoxControl1_Popup(sender As Object, e As EventArgs) Handles ResourcesPopupCheckedListBoxControl1.Popup
        ' Populate list items ' 

        ResourcesPopupCheckedListBoxControl1.ResourcesCheckedListBoxControl.Items.Clear()

        ' Each item's initial check state mirrors the resource's Visible flag, so the list always
        ' reflects current storage.
        For Each r As Resource In Me.SchedulerStorage1.Resources.Items

            Dim item As New ResourceCheckedListBoxItem(r)

            ResourcesPopupCheckedListBoxControl1.ResourcesCheckedListBoxControl.Items.Add(item, item.Resource.Visible)

        Next

        ' Access to the popup window ' 
        Dim popupWindow As Control = (TryCast(sender, DevExpress.Utils.Win.IPopupControl)).PopupWindow
        ' Check if the popup window is null ' 
        If popupWindow IsNot Nothing Then
            ' Customize the popup window appearance by accessing its child controls ' 

            CType(CType(popupWindow.Controls(2), PopupContainerControl).Controls(0), ResourcesCheckedListBoxControl).CheckOnClick = True

        End If

        ' Expects the popup window to hold a PopupContainerControl at child index 2, with the list
        ' box at index 0 inside it.
        Dim popupWindow2 As Control = (TryCast(sender, DevExpress.Utils.Win.IPopupControl)).PopupWindow
        ' Check if the popup window is null ' 
        If popupWindow2 IsNot Nothing Then
            ' The container control for ResourcesCheckedListBoxControl ' 
            Dim dockPanel As PopupContainerControl = TryCast(popupWindow2.Controls(2), PopupContainerControl)
            ' Check if the popup container control is null ' 
            If dockPanel IsNot Nothing Then
                ' Access a listbox inside the container ' 
                Dim listBox As ResourcesCheckedListBoxControl = TryCast(dockPanel.Controls(0), ResourcesCheckedListBoxControl)
                ' Check if a listbox is not null ' 
                If listBox IsNot Nothing Then
                    ' Customize the appearance of the check box items ' 
                    listBox.CheckOnClick = True
                    listBox.Dock = DockStyle.Top
                    dockPanel.Dock = DockStyle.Fill
                    listBox.ItemHeight = 18
                    ' Gives the list one spare row: 10 resources at 18 pixels each give 198. That
                    ' is capped at the scheduler height minus 80, so a 250-pixel scheduler gives
                    ' 170.
                    listBox.Height = (listBox.Items.Count + 1) * listBox.ItemHeight
                    If listBox.Height > SchedulerControl.Height - 80 Then
                        listBox.Height = SchedulerControl.Height - 80
                    End If
                    ' The extra 30 pixels leave room for the 20-pixel button row placed 2 pixels
                    ' below the list.
                    popupWindow2.Size = New Size(Me.ResourcesPopupCheckedListBoxControl1.Width, listBox.Height + 30)
                    ' A single child means the buttons have not been added yet. Later openings
                    ' only move the existing buttons at indexes 1 and 2 below the resized list.
                    If dockPanel.Controls.Count = 1 Then
                        Dim selectAllButton As New SimpleButton
                        selectAllButton.Name = "SimpleButtonSelectAll"
                        ' The button's Tag holds the list box, so the shared click handlers can
                        ' find it without searching the control tree.
                        selectAllButton.Tag = dockPanel.Controls(0)
                        AddHandler selectAllButton.Click, AddressOf selectAllButton_Click
                        selectAllButton.Text = "Select All"
                        selectAllButton.Size = New Size(60, 20)
                        selectAllButton.Location = New Point(2, listBox.Height + 2)
                        dockPanel.Controls.Add(selectAllButton)
                        Dim unselectAllButton As New SimpleButton
                        unselectAllButton.Name = "SimpleButtonUnselectAll"
                        unselectAllButton.Tag = dockPanel.Controls(0)
                        AddHandler unselectAllButton.Click, AddressOf unselectAllButton_Click
                        unselectAllButton.Text = "Unselect All"
                        unselectAllButton.Size = New Size(70, 20)
                        unselectAllButton.Location = New Point(67, listBox.Height + 2)
                        dockPanel.Controls.Add(unselectAllButton)
                    Else
                        dockPanel.Controls(1).Location = New Point(2, listBox.Height + 2)
                        dockPanel.Controls(2).Location = New Point(67, listBox.Height + 2)
                    End If
                    popupWindow2.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unchecks every item in the list box stored in the clicked button's Tag.
    ''' </summary>
    Private Sub unselectAllButton_Click(sender As Object, e As EventArgs)
        Dim checkList As ResourcesCheckedListBoxControl = TryCast((CType(sender, SimpleButton)).Tag, ResourcesCheckedListBoxControl)
        For i As Integer = 0 To checkList.Items.Count - 1
            checkList.Items(i).CheckState = CheckState.Unchecked
        Next
    End Sub

    ''' <summary>
    ''' Checks every item in the list box stored in the clicked button's Tag.
    ''' </summary>
    Private Sub selectAllButton_Click(sender As Object, e As EventArgs)
        Dim checkList As ResourcesCheckedListBoxControl = TryCast((CType(sender, SimpleButton)).Tag, ResourcesCheckedListBoxControl)
        For i As Integer = 0 To checkList.Items.Count - 1
            checkList.Items(i).CheckState = CheckState.Checked
        Next
    End Sub

#End Region

#Region "Copy Wizard Settings"

    ''' <summary>
    ''' Stops at the first appointment that reports itself as real. An empty collection gives False.
    ''' Each element is cast to cAppointment by the For Each, so an element of another type would
    ''' throw.
    ''' </summary>
    Private Function AreRealApptsOnDay(d As Date) As Boolean

        Dim f As Boolean = False

        Dim appts As Microsoft.VisualBasic.Collection = GetAppointmentsForADay(d)

        For Each appt As cAppointment In appts

            If appt.IsARealAppointment() Then

                f = True
                Exit For

            End If

        Next

        Return f

    End Function

    Private Sub DateEditCopyStart_EditValueChanged(sender As Object, e As EventArgs) Handles DateEditCopyStart.EditValueChanged

        ' Copying the start date into the end date gives a one-day range. The assignment passes
        ' through the end date's Changing check, which accepts equal dates.
        Me.DateEditCopyEnd.Text = Me.DateEditCopyStart.Text

    End Sub

    Private Sub DateEditCopyEnd_EditValueChanging(sender As Object, e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles DateEditCopyEnd.EditValueChanging

        Dim enddate As Date

        Dim startdate As Date

        ' Or evaluates both parses, and either failure cancels the edit. For example, an end date
        ' one day before the start is rejected, while the same day is accepted.
        If Not Date.TryParse(CStr(e.NewValue), enddate) Or Not Date.TryParse(Me.DateEditCopyStart.Text, startdate) Then

            e.Cancel = True

        Else

            If enddate < startdate Then
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub rdoCopyToTheNext_Click(sender As Object, e As EventArgs) Handles rdoCopyToTheNext.Click

        SetCopyMode()

    End Sub

    Private Sub rdoCopyStarttoEnd_Click(sender As Object, e As EventArgs) Handles rdoCopyStarttoEnd.Click

        SetCopyMode()

    End Sub

    ''' <summary>
    ''' Both radio buttons route here, and the date controls and the day-count box are enabled in
    ''' opposite states.
    ''' </summary>
    Private Sub SetCopyMode()

        Dim copyToTheNext As Boolean = Me.rdoCopyToTheNext.Checked

        Me.txtTheNextXDays.Enabled = copyToTheNext

        Me.lblCopyStarting.Enabled = Not copyToTheNext

        Me.lblCopyEnding.Enabled = Not copyToTheNext

        Me.DateEditCopyStart.Enabled = Not copyToTheNext

        Me.DateEditCopyEnd.Enabled = Not copyToTheNext

        If copyToTheNext Then

            ' The dates are hidden by painting the text in the background colour, so the values
            ' themselves stay in the editors.
            Me.DateEditCopyStart.ForeColor = Me.DateEditCopyStart.BackColor

            Me.DateEditCopyEnd.ForeColor = Me.DateEditCopyEnd.BackColor

        Else

            ' Seeds the range with the day after the navigator's date. Through the start date's
            ' change handler, the end date is set to the same day.
            Me.DateEditCopyStart.Text = CStr(Me.DateNavigator1.DateTime.AddDays(1))

            Me.DateEditCopyStart.ResetForeColor()

            Me.DateEditCopyEnd.ResetForeColor()

        End If

    End Sub

#End Region

End Class
