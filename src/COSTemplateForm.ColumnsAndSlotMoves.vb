' Adds and removes resource columns on master-schedule days or on the current template, and keeps
' appointments inside the day's open and close times while they are resized, dragged, dropped or
' copied. The _masterScheduleMode flag picks the path throughout. Master mode works per calendar
' day over a range chosen in ColumnChangePopup, and template mode works on the template current in
' _bsTemplate. Column changes go through _presenter, then the scheduler storage is refreshed and
' SetColumnGroupBoxAppearance recomputes which of the add and delete buttons applies to the
' selected resource. In master mode, items flagged IsARealAppointment cannot be moved, resized or
' copied.
Imports Scheduler.Interface
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports DevExpress.XtraScheduler
Imports System.ComponentModel
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

#Region "Variables"

#End Region

#Region "EventHandlers"
    ''' <summary>
    ''' Removes the column of the resource selected in cboResource. In master mode it walks every
    ''' day of the chosen range and deletes that resource's column only on days where the column
    ''' holds no appointments. Days that do hold appointments get error 5007 naming the date
    ''' instead. In template mode the same check runs once against the current template. Both paths
    ''' end in the shared refresh block.
    ''' </summary>
    Private Sub btnDeleteColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteColumn.Click
        If _masterScheduleMode Then
            Dim masterSchedRec As cMasterSchedule = Nothing
            Dim startDate As Date
            Dim endDate As Date
            Dim saveDate As Date

            ' The popup supplies method and, for the ranged choice, startDate and endDate. It is
            ' given Me so it can work against this form.
            Dim columnchangepopup As New ColumnChangePopup(Me)
            columnchangepopup.Owner = Me
            Dim rst As DialogResult = columnchangepopup.ShowDialog
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Cancel only disposes the popup; the refresh block at the end of the method still
            ' runs.
            If rst = Windows.Forms.DialogResult.Cancel Then
                columnchangepopup.Dispose()
            Else
                Try
                    ' The mouse lock and the status text are undone in the Finally, whatever
                    ' happens in the loop.
                    _presenter.LockTheMouse()
                    _presenter.DisplayStatus("Removing column...")
                    Me.Cursor = Cursors.WaitCursor

                    Dim keepStartDate As Date = Me.GetSelectedDay()

                    Select Case columnchangepopup.method
                        Case "JustForToday"
                            startDate = Me.GetSelectedDay()
                            endDate = Me.GetSelectedDay()
                            saveDate = Me.GetSelectedDay()
                        Case "ChangeOnAllFutureDates"
                            startDate = Me.GetSelectedDay()
                            ' Example: a selected day of 10 March gives a range up to 10 March of
                            ' the next year. The loop below visits every day of it inclusively, so
                            ' 366 or 367 days.
                            endDate = Me.GetSelectedDay.AddYears(1)
                            saveDate = Me.GetSelectedDay()
                        Case "ChangeOnAllDatesFrom"
                            startDate = columnchangepopup.startDate
                            endDate = columnchangepopup.endDate
                            saveDate = columnchangepopup.startDate
                            ' Both checks Exit Sub inside the Try. The Finally still unlocks the
                            ' mouse and resets the status, but the refresh block at the end of the
                            ' method is skipped.
                            If startDate > endDate Then
                                columnchangepopup.Dispose()
                                Dim errcol As New ClientList(Of cErrorMessage)
                                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9021)
                                err.PublicErrorDc = String.Format(err.PublicErrorDc, "End date", "Start date")
                                errcol.Add(err)
                                _presenter.DisplayErrors(errcol)
                                Exit Sub
                            ElseIf (endDate - startDate).Days > 365 Then
                                columnchangepopup.Dispose()
                                Dim errcol As New ClientList(Of cErrorMessage)
                                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9090)
                                err.PublicErrorDc = String.Format(err.PublicErrorDc, "End date", "366", "Start date")
                                errcol.Add(err)
                                _presenter.DisplayErrors(errcol)
                                Exit Sub
                            End If

                    End Select
                    columnchangepopup.Dispose()

                    ' saveDate starts at the range start and advances one day per pass, so the
                    ' loop runs once per day from startDate to endDate inclusive. A day with no
                    ' master schedule record is skipped.
                    While saveDate >= startDate And saveDate <= endDate
                        masterSchedRec = Me.GetMasterScheduleRecordForADay(saveDate)

                        If masterSchedRec IsNot Nothing Then
                            For Each col As cMasterScheduleColumn In masterSchedRec.cMasterScheduleColumnList
                                ' Matching is by the resource id of the combo's selected item, and
                                ' Exit For means at most one column is deleted per day.
                                If col.SR_ID = cboResource.SelectedItem.Resource_ID Then
                                    'OK, now let's see if there are any appointments for this date and column. If so, alert the user instead of
                                    'deleting the column(s)
                                    If Me.GetAppointmentsForADayAndResource(masterSchedRec.MasterScheduleDtDate.Value.Date, col.SR_ID).Count = 0 Then
                                        _presenter.DeleteMasterScheduleColumn(masterSchedRec, col)
                                        Exit For 'jump out of the For Each because we've found the col we want to delete
                                    Else
                                        Dim errColl As New ClientList(Of cErrorMessage)
                                        'Get an error message from the controller
                                        Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5007)
                                        err.PublicErrorDc = String.Format(err.PublicErrorDc, masterSchedRec.MasterScheduleDtDate.Value.Date.ToShortDateString)
                                        errColl.Add(err)
                                        _presenter.DisplayErrors(errColl)
                                    End If
                                End If
                            Next
                        End If
                        saveDate = saveDate.AddDays(1)
                    End While
                    'Instead of resetting the gotodate, have to set it so it stays put. Whenever a 'scheduler Item' is added or removed
                    'the scheduler "scroll" jumps back to the top of the month. Now it stays so that you can repeatedly add a "scheduler Item"
                    'in different locations in the month
                    SchedulerControl.GoToDate(keepStartDate)
                Catch ex As Exception

                    Throw
                Finally
                    Me.Cursor = Cursors.Default
                    _presenter.UnLockTheMouse()
                    _presenter.DisplayStatus("Ready")
                End Try
            End If
            Windows.Forms.Cursor.Current = Cursors.Default
        Else
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Template mode has no date range: the template current in _bsTemplate is the only
            ' record changed, and a null current template leaves nothing to do.
            Dim templateSchedRec As cTemplateSchedule = DirectCast(_bsTemplate.Current, cTemplateSchedule)
            If templateSchedRec IsNot Nothing Then
                For Each col As cTemplateScheduleColumn In templateSchedRec.cTemplateScheduleColumnList
                    If col.SR_ID = cboResource.SelectedItem.Resource_ID Then
                        'OK, now let's see if there are any appointments for this column. If so, alert the user instead of
                        'deleting the column(s)
                        If Me.GetTemplateAppointmentsForAResource(templateSchedRec, col.SR_ID).Count = 0 Then
                            _presenter.DeleteTemplateScheduleColumn(templateSchedRec, col)
                            Exit For 'jump out of the For Each because we've found the col we want to delete
                        Else
                            Dim errColl As New ClientList(Of cErrorMessage)
                            'Get an error message from the controller
                            Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5007)
                            ' The message argument names the template, quoting its Name, where
                            ' master mode gives a date.
                            err.PublicErrorDc = String.Format(err.PublicErrorDc, "the template """ & templateSchedRec.Name & """")
                            errColl.Add(err)
                            _presenter.DisplayErrors(errColl)
                        End If
                    End If
                Next
            End If
            Windows.Forms.Cursor.Current = Cursors.Default
        End If

        ' Runs after either mode, including after a cancelled popup. Storage data is reloaded, the
        ' control is repainted, and scheduler visibility and the column buttons are recomputed to
        ' match the changed column lists.
        Try
            _presenter.LockTheMouse()
            _presenter.DisplayStatus("Refreshing...")
            Me.Cursor = Cursors.WaitCursor
            SchedulerStorage1.RefreshData()
            SchedulerControl.Refresh()
            SetSchedulerVisibility()
            SetColumnGroupBoxAppearance()
        Catch ex As Exception

            Throw
        Finally
            Me.Cursor = Cursors.Default
            _presenter.UnLockTheMouse()
            _presenter.DisplayStatus("Ready")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a column for the selected resource. In master mode, each day in the range that IsOpenOn
    ''' reports open gets a new column unless it already has one for this resource, so repeating the
    ''' action on overlapping ranges creates no duplicates. In template mode a single column is
    ''' appended to the current template.
    ''' </summary>
    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddColumn.Click
        If _masterScheduleMode Then
            Dim masterSchedRec As cMasterSchedule = Nothing
            Dim startDate As Date
            Dim endDate As Date
            Dim saveDate As Date
            Dim rst As DialogResult
            Dim columnchangepopup As New ColumnChangePopup(Me)
            columnchangepopup.Owner = Me
            rst = columnchangepopup.ShowDialog
            If rst = Windows.Forms.DialogResult.Cancel Then
                columnchangepopup.Dispose()
            Else
                Try
                    _presenter.LockTheMouse()
                    _presenter.DisplayStatus("Adding column...")
                    Me.Cursor = Cursors.WaitCursor
                    ' Unlike the delete handler, the reference day comes from the start of the
                    ' view's selected interval. It anchors the one-day and one-year ranges and is
                    ' restored with GoToDate afterwards.
                    Dim GotoDate As Date = SchedulerControl.ActiveView.SelectedInterval.Start
                    Select Case columnchangepopup.method
                        Case "JustForToday"
                            startDate = GotoDate
                            endDate = GotoDate
                            saveDate = GotoDate
                        Case "ChangeOnAllFutureDates"
                            startDate = GotoDate
                            endDate = GotoDate.AddYears(1)
                            saveDate = GotoDate
                        Case "ChangeOnAllDatesFrom"
                            ' Only startDate drops the time part. saveDate keeps the popup value,
                            ' which is never earlier than the truncated start, so the first day
                            ' still satisfies the loop condition.
                            startDate = columnchangepopup.startDate.Date
                            endDate = columnchangepopup.endDate
                            saveDate = columnchangepopup.startDate
                    End Select
                    columnchangepopup.Dispose()
                    While saveDate >= startDate And saveDate <= endDate
                        masterSchedRec = Me.GetMasterScheduleRecordForADay(saveDate)
                        ' Closed days are skipped entirely; the record is only used on days
                        ' reported open.
                        If Me.IsOpenOn(saveDate) Then
                            Dim foundTheColumn As Boolean = False
                            For Each col As cMasterScheduleColumn In masterSchedRec.cMasterScheduleColumnList
                                If col.SR_ID = cboResource.SelectedItem.Resource_ID Then
                                    foundTheColumn = True 'just exit if the column has already been created by using this method
                                    Exit For
                                End If
                            Next
                            If Not foundTheColumn Then 'create the column because this day is now supposed to be open
                                ' The presenter builds the new column. It is filled with the
                                ' resource's id and display text, linked to the day's record
                                ' through MS_Id, and then added to that record's column list.
                                Dim newCol As cMasterScheduleColumn = _presenter.CreateNewMasterScheduleColumn
                                newCol.DisplayText = cboResource.SelectedItem.DisplayText
                                newCol.SR_ID = cboResource.SelectedItem.Resource_ID
                                newCol.MS_Id = masterSchedRec.Id
                                masterSchedRec.cMasterScheduleColumnList.Add(newCol)
                            End If
                        End If
                        saveDate = saveDate.AddDays(1)
                    End While
                    'Instead of resetting the gotodate, have to set it so it stays put. Whenever a 'scheduler Item' is added or removed
                    'the scheduler "scroll" jumps back to the top of the month. Now it stays so that you can repeatedly add a "scheduler Item"
                    'in different locations in the month
                    SchedulerControl.GoToDate(GotoDate)
                Catch ex As Exception

                    Throw
                Finally
                    Me.Cursor = Cursors.Default
                    _presenter.UnLockTheMouse()
                    _presenter.DisplayStatus("Ready")
                End Try
            End If
        Else
            Dim templateSchedRec As cTemplateSchedule = Nothing
            templateSchedRec = DirectCast(_bsTemplate.Current, cTemplateSchedule)
            If templateSchedRec IsNot Nothing Then
                ' There is no duplicate check here. SetColumnGroupBoxAppearance disables
                ' btnAddColumn when the current template already holds a column for the current
                ' resource.
                Dim col As cTemplateScheduleColumn = _presenter.CreateNewTemplateScheduleColumn
                col.SR_ID = cboResource.SelectedItem.Resource_ID
                col.TS_Id = templateSchedRec.Id
                templateSchedRec.cTemplateScheduleColumnList.Add(col)
            End If
        End If

        Try
            _presenter.LockTheMouse()
            _presenter.DisplayStatus("Refreshing...")
            Me.Cursor = Cursors.WaitCursor
            SchedulerStorage1.RefreshData()
            SchedulerControl.Refresh()
            ' LayoutChanged is called in addition to Refresh so the view rebuilds its layout for
            ' the added column.
            SchedulerControl.ActiveView.LayoutChanged()
            SetSchedulerVisibility()
            SetColumnGroupBoxAppearance()
        Catch ex As Exception

            Throw
        Finally
            _presenter.DisplayStatus("Ready")
            Me.Cursor = Cursors.Default
            _presenter.UnLockTheMouse()
        End Try
    End Sub

    ''' <summary>
    ''' Only re-evaluates the button states, since changing the resource changes whether add or
    ''' delete applies.
    ''' </summary>
    Private Sub cboResource_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SetColumnGroupBoxAppearance()
    End Sub

    ''' <summary>
    ''' Decides which column controls are usable. The whole group is disabled when there are no
    ''' resources or a resource name is still required. Otherwise, a missing record or a Closed or
    ''' Holiday day disables both buttons and the resource combo. An empty column list allows only
    ''' add. Any other list allows delete if some column belongs to the current resource, and add if
    ''' none does.
    ''' </summary>
    Private Sub SetColumnGroupBoxAppearance()
        If _bsResource.Count = 0 Or _resourceNameRequired Then
            Me.grpColumn.Enabled = False

        Else
            Dim addColEnable As Boolean = False
            Dim deleteColEnable As Boolean = True
            Dim cboResourceEnabled As Boolean = True
            grpColumn.Enabled = True
            'This determines whether add or remove columns buttons are enabled
            If _masterScheduleMode Then
                Dim masterSchedRec As cMasterSchedule = Nothing
                masterSchedRec = Me.GetMasterScheduleRecord()
                If masterSchedRec Is Nothing OrElse rdbClosed.Checked OrElse rdbHoliday.Checked Then
                    addColEnable = False
                    deleteColEnable = False
                    cboResourceEnabled = False
                ElseIf masterSchedRec.cMasterScheduleColumnList.Count = 0 Then
                    addColEnable = True
                    deleteColEnable = False
                    cboResourceEnabled = True
                Else
                    ' Each non-matching column sets add-only, and a match sets delete-only and
                    ' stops. Example: with columns for resources 3 and 7, current resource 7 ends
                    ' delete-only and current resource 5 ends add-only.
                    For Each col As cMasterScheduleColumn In masterSchedRec.cMasterScheduleColumnList
                        ' The comparison uses _bsResource.Current, while the click handlers read
                        ' cboResource.SelectedItem.
                        If col.SR_ID = CType(_bsResource.Current, cScheduleResource).Resource_Id Then
                            addColEnable = False
                            deleteColEnable = True
                            Exit For
                        Else
                            addColEnable = True
                            deleteColEnable = False
                        End If
                    Next
                    cboResourceEnabled = True
                End If
            Else
                Dim templateSchedRec As cTemplateSchedule = Nothing
                templateSchedRec = DirectCast(_bsTemplate.Current, cTemplateSchedule)
                If templateSchedRec Is Nothing OrElse rdbClosed.Checked OrElse rdbHoliday.Checked Then
                    addColEnable = False
                    deleteColEnable = False
                    cboResourceEnabled = False
                ElseIf templateSchedRec.cTemplateScheduleColumnList.Count = 0 Then
                    addColEnable = True
                    deleteColEnable = False
                    cboResourceEnabled = True
                Else
                    ' Same rule as master mode; cboResourceEnabled keeps its initial True in this
                    ' branch.
                    For Each col As cTemplateScheduleColumn In templateSchedRec.cTemplateScheduleColumnList
                        If col.SR_ID = CType(_bsResource.Current, cScheduleResource).Resource_Id Then
                            addColEnable = False
                            deleteColEnable = True
                            Exit For
                        Else
                            addColEnable = True
                            deleteColEnable = False
                        End If
                    Next
                End If
            End If
            Me.btnAddColumn.Enabled = addColEnable
            Me.btnDeleteColumn.Enabled = deleteColEnable
            Me.cboResource.Enabled = cboResourceEnabled

            ' A disabled combo with items has its selection cleared. An enabled combo with nothing
            ' selected gets its first item, so the add and delete handlers have a SelectedItem to
            ' read.
            If Not cboResourceEnabled And cboResource.Items.Count > 0 Then

                cboResource.SelectedIndex = -1
            ElseIf (cboResource.SelectedIndex = -1 AndAlso cboResource.Items.Count > 0) Then
                cboResource.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when a resize finishes. In master mode an item flagged IsARealAppointment is refused
    ''' with error 5019. Otherwise the new start must not be before TimeEditOpen and the new end not
    ''' after TimeEditClose. Only times of day are compared, so with an open time of 08:00 a start
    ''' of 07:30 is refused with 9007 on any date.
    ''' </summary>
    Private Sub SchedulerControl_AppointmentResized(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentResizeEventArgs) Handles SchedulerControl.AppointmentResized
        Dim errColl As New ClientList(Of cErrorMessage)
        Dim err As cErrorMessage
        Dim proceed As Boolean = True
        If _masterScheduleMode Then
            Dim appt As cAppointment = e.SourceAppointment.GetSourceObject(SchedulerStorage1)
            If appt.IsARealAppointment Then
                err = _presenter.ErrService.GetErrorMessage(5019)
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            End If
        End If
        If proceed Then
            If e.EditedAppointment.Start.TimeOfDay < TimeEditOpen.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9007)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment Start Time", "the Day's Open Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            ElseIf e.EditedAppointment.End.TimeOfDay > TimeEditClose.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9008)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment End Time", "the Day's Close Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            End If
        End If
        ' Handled marks the event as dealt with here, so Allow alone decides whether the scheduler
        ' keeps the change.
        e.Allow = proceed
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Applies the same checks as AppointmentResized continuously while the edge is dragged, so an
    ''' out-of-hours size is refused before release.
    ''' </summary>
    Private Sub SchedulerControl_AppointmentResizing(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentResizeEventArgs) Handles SchedulerControl.AppointmentResizing
        Dim errColl As New ClientList(Of cErrorMessage)
        Dim err As cErrorMessage
        Dim proceed As Boolean = True
        If _masterScheduleMode Then
            Dim appt As cAppointment = e.SourceAppointment.GetSourceObject(SchedulerStorage1)
            If appt.IsARealAppointment Then
                err = _presenter.ErrService.GetErrorMessage(5019)
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            End If
        End If
        If proceed Then
            If e.EditedAppointment.Start.TimeOfDay < TimeEditOpen.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9007)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment Start Time", "the Day's Open Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            ElseIf e.EditedAppointment.End.TimeOfDay > TimeEditClose.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9008)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment End Time", "the Day's Close Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            End If
        End If
        If Not proceed Then
            _presenter.DisplayErrors(errColl)
        Else
            ' Passing Nothing clears messages left by an earlier failed step of the same resize
            ' once the size is valid again.
            _presenter.DisplayErrors(Nothing)
        End If

        e.Allow = proceed
        e.Handled = True
    End Sub

#End Region

#Region "Drag/Drop EventHandlers"

    ''' <summary>
    ''' In master mode a copy is refused only for items flagged IsARealAppointment. Template copies
    ''' and other master items are allowed with no time checks.
    ''' </summary>
    Private Sub SchedulerControl_AllowAppointmentCopy(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentOperationEventArgs) Handles SchedulerControl.AllowAppointmentCopy
        Dim proceed As Boolean = True
        If _masterScheduleMode Then
            Dim errColl As New ClientList(Of cErrorMessage)
            Dim copyAppt As cAppointment = DirectCast(e.Appointment.GetSourceObject(SchedulerStorage1), cAppointment)
            If copyAppt.IsARealAppointment Then
                proceed = False
                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5019)
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
            End If
        End If
        e.Allow = proceed
    End Sub

    ''' <summary>
    ''' Supplies the presenter-built appointment whenever the binding source adds a row, instead of
    ''' letting it construct a default object.
    ''' </summary>
    Public Sub _bsAppointment_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles _bsAppointment.AddingNew
        e.NewObject = _presenter.CreateNewAppointment
    End Sub

    ''' <summary>
    ''' New template appointments are stamped with the current template's Id, so this expects a
    ''' current template in _bsTemplate.
    ''' </summary>
    Private Sub _bsTemplateAppointments_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles _bsTemplateAppointments.AddingNew
        Dim newAppt As cTemplateAppointment = _presenter.CreateNewTemplateAppointment
        newAppt.TS_ID = DirectCast(_bsTemplate.Current, cTemplateSchedule).Id
        e.NewObject = newAppt
    End Sub

    ''' <summary>
    ''' Validates each step of a drag. Real appointments in master mode are refused with 5019.
    ''' Otherwise the presenter compares the appointment's type with that of the target column,
    ''' identified by the edited appointment's ResourceId, and returns whether it reported a
    ''' mismatch. A mismatch does not block the move. Open and close times are then enforced as in
    ''' resizing.
    ''' </summary>
    Private Sub SchedulerControl_AppointmentDrag(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentDragEventArgs) Handles SchedulerControl.AppointmentDrag
        Dim errColl As New ClientList(Of cErrorMessage)
        Dim err As cErrorMessage
        Dim proceed As Boolean = True
        Dim apptTypeMismatchReported As Boolean = False

        If _masterScheduleMode Then
            Dim appt As cAppointment = e.SourceAppointment.GetSourceObject(SchedulerStorage1)
            If appt.IsARealAppointment Then
                proceed = False
                err = _presenter.ErrService.GetErrorMessage(5019)
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
            End If
        End If
        If proceed Then
            'Check whether the column and the Appointment Type are the same.
            apptTypeMismatchReported = _presenter.CheckApptTypeAgainstColApptType(e.SourceAppointment, CInt(e.EditedAppointment.ResourceId))
            If e.EditedAppointment.Start.TimeOfDay < TimeEditOpen.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9007)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment Start Time", "the Day's Open Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            ElseIf e.EditedAppointment.End.TimeOfDay > TimeEditClose.Time.TimeOfDay Then
                err = _presenter.ErrService.GetErrorMessage(9008)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, "Appointment End Time", "the Day's Close Time")
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
                proceed = False
            End If
        End If
        If Not proceed Then
            _presenter.DisplayErrors(errColl)
        ElseIf Not apptTypeMismatchReported Then
            _presenter.DisplayErrors(Nothing)
        End If
        e.Allow = proceed
        e.Handled = True


    End Sub

    ''' <summary>
    ''' Only the real-appointment rule is repeated at drop; the time limits and the type check were
    ''' applied during AppointmentDrag.
    ''' </summary>
    Private Sub SchedulerControl_AppointmentDrop(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentDragEventArgs) Handles SchedulerControl.AppointmentDrop
        Dim errColl As New ClientList(Of cErrorMessage)
        Dim err As cErrorMessage
        Dim proceed As Boolean = True
        If _masterScheduleMode Then
            Dim appt As cAppointment = e.SourceAppointment.GetSourceObject(SchedulerStorage1)
            If appt.IsARealAppointment Then
                proceed = False
                err = _presenter.ErrService.GetErrorMessage(5019)
                errColl.Add(err)
                _presenter.DisplayErrors(errColl)
            End If
        End If
        e.Allow = proceed
        e.Handled = True
    End Sub

#End Region

End Class
