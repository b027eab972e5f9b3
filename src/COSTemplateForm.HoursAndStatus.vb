' Checks and applies the day's open and close times and its Open, Closed or Holiday status in one
' of two modes. In master schedule mode, changes go to the master schedule record of each day
' visible in SchedulerControl. Otherwise they go to the current cTemplateSchedule in _bsTemplate.
' Each time editor has a Changing handler that vetoes a value by setting e.Cancel, and a Changed
' handler that stores the accepted value and resizes the day view. Errors are fetched from the
' presenter's error service and shown through DisplayErrors; passing Nothing clears them.
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.Appointment
Imports DevExpress.XtraScheduler


Partial Public Class COSTemplateForm
    Inherits BaseClass_Form

#Region "Class Variables"
#End Region

#Region "Controls"
#End Region

#Region "Times changing"
    ''' <summary>
    ''' Open time is being changed
    ''' Have to do a lot of testing if it is a change and if the new value will not be less than one hour before a current appointment,
    ''' and that the close time is later than open time.
    ''' </summary>
    Private Sub TimeEditOpen_EditValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles TimeEditOpen.EditValueChanging

        ' Collects the outcome of every check below; at the end it becomes e.Cancel, so any
        ' failure keeps the old open time in the editor.
        Dim foundError As Boolean = False
        ' While the form is loading or moving between dates, no check runs and e.Cancel stays
        ' False, so values set from code are always accepted.
        If Not (_starting Or _changingDates) Then

            ' A value of exactly midnight is taken to mean the field was cleared and is rejected
            ' without any message.
            If DateTime.Parse(e.NewValue).TimeOfDay.ToString = "00:00:00" Then 'If the user presses delete key in Time Edit field
                foundError = True
            Else
                ' Only a later open time can leave appointments too early in the day; an earlier
                ' one goes straight to the open-before-close check.
                If e.NewValue > e.OldValue Then 'If the open time > than open time currently

                    If _masterScheduleMode Then
                        ' The appointment check here runs only when one day is visible; with
                        ' several days, each day is checked in TimeEditOpen_EditValueChanged
                        ' instead.
                        If SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1 Then 'If just the one day visible, then cannot have events before new time
                            Dim aDay As Date = GetSelectedDay()
                            Dim MS As cMasterSchedule = Me.GetMasterScheduleRecord()
                            Dim apptCol As Collection = GetAppointmentsForADay(aDay)
                            For Each appt As cAppointment In apptCol
                                ' Appointments may start up to one hour before opening. With a new
                                ' open time of 09:00 the limit is 08:00, so an appointment at
                                ' 07:30 is rejected and one at 08:15 is allowed.
                                If appt.StartTimeDateTime.TimeOfDay < DateTime.Parse(e.NewValue).TimeOfDay.Subtract(New TimeSpan(1, 0, 0)) Then
                                    Dim errs As New ClientList(Of cErrorMessage)
                                    ' Message 5003 is filled with the new time and the day, and
                                    ' the loop stops at the first appointment that breaks the
                                    ' rule.
                                    Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5003)
                                    err.PublicErrorDc = String.Format(err.PublicErrorDc, (DateTime.Parse(e.NewValue).ToShortTimeString), aDay.ToShortDateString)
                                    errs.Add(err)
                                    _presenter.DisplayErrors(errs)
                                    foundError = True
                                    Exit For
                                End If
                            Next
                        End If
                    Else 'Regular templates can be done smoothly
                        'Find template record on template schedule list
                        Dim templateSchedule As TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule = Nothing
                        ' In template mode every appointment of the current template is tested,
                        ' whatever its day, and the message names "the template" instead of a
                        ' date.
                        templateSchedule = DirectCast(Me._bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule)
                        For Each cTA As cTemplateAppointment In templateSchedule.cTemplateAppointmentList
                            If cTA.StartTimeDateTime.TimeOfDay < DateTime.Parse(e.NewValue).TimeOfDay.Subtract(New TimeSpan(1, 0, 0)) Then 'One hour before open time
                                Dim errs As New ClientList(Of cErrorMessage)
                                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5003)
                                err.PublicErrorDc = String.Format(err.PublicErrorDc, (DateTime.Parse(e.NewValue).ToShortTimeString), "the template")
                                errs.Add(err)
                                _presenter.DisplayErrors(errs)
                                foundError = True
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If


            ' This check runs whether the open time moved later or earlier. Opening at 18:00 with
            ' a 17:00 close is rejected with message 9021, while equal times pass.
            If Not foundError Then
                If DateTime.Parse(e.NewValue).TimeOfDay > TimeEditClose.Time.TimeOfDay Then
                    Dim errs As New ClientList(Of cErrorMessage)
                    Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9021)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Close time", "Open Time")
                    errs.Add(err)
                    _presenter.DisplayErrors(errs)
                    foundError = True
                End If
            End If

            ' A value that passes every check also clears any message left over from an earlier
            ' attempt.
            If Not foundError Then
                _presenter.DisplayErrors(Nothing)
            End If
            e.Cancel = foundError
        End If

    End Sub


    ''' <summary>
    ''' Runs only after the Changing handler has accepted the value. It stores the open time, then
    ''' resizes the scheduler's day view.
    ''' </summary>
    Private Sub TimeEditOpen_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeEditOpen.EditValueChanged

        Dim foundError As Boolean = False
        ' Holds one message per failing day so that all of them are shown together after the loop.
        Dim errs As New ClientList(Of cErrorMessage)

        If Not (_starting Or _changingDates) Then

            If _masterScheduleMode Then
                ' Saved before the loop so the selection can be restored afterwards when several
                ' days are shown.
                Dim selectedDay As DateTime = GetSelectedDay()

                Dim MS As cMasterSchedule = Nothing
                ' Each visible interval's Start is used as the day whose appointments and record
                ' are checked.
                For Each intv As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
                    Dim aDay As DateTime = intv.Start
                    Dim dayHasError As Boolean = False
                    ' This can return Nothing when the day has no record yet; such a day gets no
                    ' open time, unlike the text handlers, which create a record.
                    MS = Me.GetMasterScheduleRecordForADay(aDay)
                    Dim apptCol As Collection = GetAppointmentsForADay(aDay)
                    For Each appt As cAppointment In apptCol
                        ' Applies the same one-hour rule as the Changing handler, this time to
                        ' each visible day.
                        If appt.StartTimeDateTime.TimeOfDay < TimeEditOpen.Time.TimeOfDay.Subtract(New TimeSpan(1, 0, 0)) Then
                            Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5003)
                            err.PublicErrorDc = String.Format(err.PublicErrorDc, (TimeEditOpen.Time.ToShortTimeString), aDay.ToShortDateString)
                            errs.Add(err)
                            dayHasError = True
                            foundError = True
                            Exit For
                        End If
                    Next

                    ' A day that breaks the rule keeps its old open time while the other days take
                    ' the new one, so visible days can end up with different hours.
                    If Not dayHasError Then
                        If Not MS Is Nothing Then
                            MS.OpenTime = TimeEditOpen.Time
                        End If
                    End If

                Next

                'Reselect the day
                If SchedulerControl.ActiveView.GetVisibleIntervals.Count > 1 Then
                    ResetDaySelected(selectedDay)
                End If
                ' Messages are shown only on failure; on success this handler does not clear the
                ' message area.
                If foundError Then
                    _presenter.DisplayErrors(errs)
                End If

            Else
                Dim templateSchedule As TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule = Nothing
                templateSchedule = DirectCast(Me._bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule)
                ' In template mode the value has already been checked by the Changing handler, so
                ' it is written without further tests.
                templateSchedule.OpenTime = TimeEditOpen.Time

            End If
        End If

        ' In master mode the day view is not resized if any day failed. In template mode
        ' foundError is never set here.
        If Not foundError Then
            If TimeEditOpen.Time.TimeOfDay <= TimeEditClose.Time.TimeOfDay Then
                'Set work time and visible time for appointments
                SchedulerControl.DayView.WorkTime = New TimeOfDayInterval(New TimeSpan(TimeEditOpen.Time.Hour, TimeEditOpen.Time.Minute, TimeEditOpen.Time.Second), New TimeSpan(TimeEditClose.Time.Hour, TimeEditClose.Time.Minute, TimeEditClose.Time.Second))
                ' The visible range adds one hour before opening and one after closing. Open 08:30
                ' and close 17:15 give a range of 07:30 to 18:15.
                Dim startVistime As TimeSpan = TimeEditOpen.Time.TimeOfDay
                Dim endVisTime As TimeSpan = TimeEditClose.Time.TimeOfDay
                ' Guards against a negative hour: an open time of 00:45 gives a visible start of
                ' 00:00, not 23:45.
                If startVistime.Hours - 1 < 0 Then
                    startVistime = New TimeSpan(0, 0, 0)
                Else
                    startVistime = New TimeSpan(startVistime.Hours - 1, startVistime.Minutes, startVistime.Seconds)
                End If
                ' A TimeSpan of 24 hours marks the end of the day. A close time of 23:30 therefore
                ' makes the range run to midnight.
                If endVisTime.Hours + 1 >= 24 Then
                    endVisTime = New TimeSpan(24, 0, 0)
                Else
                    endVisTime = New TimeSpan(endVisTime.Hours + 1, endVisTime.Minutes, endVisTime.Seconds)
                End If
                SchedulerControl.DayView.VisibleTime = New TimeOfDayInterval(startVistime, endVisTime)
            End If
        End If

    End Sub

    Private Sub TimeEditClose_EditValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles TimeEditClose.EditValueChanging

        Dim foundError As Boolean = False
        ' Same loading and date-change guard as the open-time handler.
        If Not (_starting Or _changingDates) Then

            ' As with the open time, a cleared field shows as midnight and is silently rejected.
            If DateTime.Parse(e.NewValue).TimeOfDay.ToString = "00:00:00" Then 'If the user presses delete key in Time Edit field
                foundError = True
            Else
                ' Only an earlier close time can leave appointments ending too late.
                If e.NewValue < e.OldValue Then 'If the close time < close time currently

                    If _masterScheduleMode Then
                        If SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1 Then 'If just the one day visible, then cannot have events after new time
                            Dim aDay As Date = GetSelectedDay.Date
                            Dim MS As cMasterSchedule = Me.GetMasterScheduleRecord()
                            Dim apptCol As Collection = GetAppointmentsForADay(aDay)
                            For Each appt As cAppointment In apptCol
                                ' Appointments may end up to one hour after closing. With a new
                                ' close time of 17:00 the limit is 18:00, so an appointment ending
                                ' at 18:30 is rejected and one ending at 17:45 is allowed.
                                If appt.EndTime.TimeOfDay > DateTime.Parse(e.NewValue).TimeOfDay.Add(New TimeSpan(1, 0, 0)) Then
                                    Dim errs As New ClientList(Of cErrorMessage)
                                    Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5004)
                                    err.PublicErrorDc = String.Format(err.PublicErrorDc, (DateTime.Parse(e.NewValue).ToShortTimeString), aDay.ToShortDateString)
                                    errs.Add(err)
                                    _presenter.DisplayErrors(errs)
                                    foundError = True
                                    Exit For
                                End If
                            Next
                        End If
                    Else 'Regular templates can be done smoothly
                        'Find template record on template schedule list
                        Dim templateSchedule As TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule = Nothing
                        Dim selectedDay As DateTime = Me.GetSelectedDay()
                        templateSchedule = DirectCast(Me._bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule)
                        ' As in the open-time check, all appointments of the current template are
                        ' tested and the loop stops at the first one that breaks the rule.
                        For Each cTA As cTemplateAppointment In templateSchedule.cTemplateAppointmentList
                            If cTA.EndTime.TimeOfDay > DateTime.Parse(e.NewValue).TimeOfDay.Add(New TimeSpan(1, 0, 0)) Then 'One hour after close
                                Dim errs As New ClientList(Of cErrorMessage)
                                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5004)
                                err.PublicErrorDc = String.Format(err.PublicErrorDc, (DateTime.Parse(e.NewValue).ToShortTimeString), "the template")
                                errs.Add(err)
                                _presenter.DisplayErrors(errs)
                                foundError = True
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If

            If Not foundError Then
                ' Compares the current open time with the new close time, because the close editor
                ' still holds its old value at this point.
                If TimeEditOpen.Time.TimeOfDay > DateTime.Parse(e.NewValue).TimeOfDay Then
                    Dim errs As New ClientList(Of cErrorMessage)
                    Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9021)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Close time", "Open Time")
                    errs.Add(err)
                    _presenter.DisplayErrors(errs)
                    foundError = True
                End If
            End If

            If Not foundError Then
                _presenter.DisplayErrors(Nothing)
            End If
            ' Cancelling returns the editor to its old value.
            e.Cancel = foundError
        End If


    End Sub

    ''' <summary>
    ''' Mirrors TimeEditOpen_EditValueChanged for the close time: each visible day is checked again
    ''' and records are updated only for days that pass.
    ''' </summary>
    Private Sub TimeEditClose_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeEditClose.EditValueChanged

        Dim foundError As Boolean = False
        Dim errs As New ClientList(Of cErrorMessage)

        If Not (_starting Or _changingDates) Then

            If _masterScheduleMode Then
                Dim selectedDay As DateTime = GetSelectedDay()

                Dim MS As cMasterSchedule = Nothing
                For Each intv As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
                    Dim aDay As DateTime = intv.Start
                    Dim dayHasError As Boolean = False
                    MS = Me.GetMasterScheduleRecordForADay(aDay)
                    Dim apptCol As Collection = GetAppointmentsForADay(aDay)
                    For Each appt As cAppointment In apptCol
                        ' A day fails if any appointment ends more than one hour after the new
                        ' close time.
                        If appt.EndTime.TimeOfDay > TimeEditClose.Time.TimeOfDay.Add(New TimeSpan(1, 0, 0)) Then
                            Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5004)
                            err.PublicErrorDc = String.Format(err.PublicErrorDc, (TimeEditClose.Time.ToShortTimeString), aDay.ToShortDateString)
                            errs.Add(err)
                            dayHasError = True
                            foundError = True
                            Exit For
                        End If
                    Next
                    ' A day without a record, or one that failed, keeps its old close time.
                    If Not dayHasError Then
                        If Not MS Is Nothing Then
                            MS.CloseTime = TimeEditClose.Time
                        End If
                    End If
                Next
                'Reselect the day
                If SchedulerControl.ActiveView.GetVisibleIntervals.Count > 1 Then
                    ResetDaySelected(selectedDay)
                End If
                ' As with the open time, messages are shown only when some day failed.
                If foundError Then
                    _presenter.DisplayErrors(errs)
                End If

            Else
                Dim templateSchedule As TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule = Nothing

                templateSchedule = DirectCast(Me._bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule)
                ' In template mode the accepted close time goes straight onto the current
                ' template.
                templateSchedule.CloseTime = TimeEditClose.Time
            End If
        End If

        If Not foundError Then
            ' Uses the same resizing as the open-time handler, so the day view matches both
            ' editors whichever of them changed last.
            If TimeEditOpen.Time.TimeOfDay <= TimeEditClose.Time.TimeOfDay Then
                'Set work time and visible time for appointments
                SchedulerControl.DayView.WorkTime = New TimeOfDayInterval(New TimeSpan(TimeEditOpen.Time.Hour, TimeEditOpen.Time.Minute, TimeEditOpen.Time.Second), New TimeSpan(TimeEditClose.Time.Hour, TimeEditClose.Time.Minute, TimeEditClose.Time.Second))
                Dim startVistime As TimeSpan = TimeEditOpen.Time.TimeOfDay
                Dim endVisTime As TimeSpan = TimeEditClose.Time.TimeOfDay
                ' Start and end are clamped as in the open-time handler: never below 00:00 and
                ' never past 24:00.
                If startVistime.Hours - 1 < 0 Then
                    startVistime = New TimeSpan(0, 0, 0)
                Else
                    startVistime = New TimeSpan(startVistime.Hours - 1, startVistime.Minutes, startVistime.Seconds)
                End If
                If endVisTime.Hours + 1 >= 24 Then
                    endVisTime = New TimeSpan(24, 0, 0)
                Else
                    endVisTime = New TimeSpan(endVisTime.Hours + 1, endVisTime.Minutes, endVisTime.Seconds)
                End If
                SchedulerControl.DayView.VisibleTime = New TimeOfDayInterval(startVistime, endVisTime)
            End If
        End If


    End Sub


#End Region

#Region "Holidays, Closed and Open groupings"

    Private Sub rdbClosed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbClosed.Click
        ' Moving focus to the reason box raises its GotFocus handler, which at once shows the
        ' required-field message if the box is empty.
        If Not (_starting Or _changingDates) Then
            SetOpenCloseHolidayWhenChanged()
            txtClosedReason.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Check to see if the Closed Reason is blank
    ''' </summary>
    ''' <returns>True if Closed Reason is blank or empty</returns>
    Private Function IsClosedReasonBlank() As Boolean
        Dim IsBlank As Boolean = False
        ' Trim makes a reason made only of spaces count as blank. Calling this function also shows
        ' or clears the error message.
        If String.IsNullOrEmpty(txtClosedReason.Text.Trim) Then
            Dim errs As New ClientList(Of cErrorMessage)
            Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9003)

            err.PublicErrorDc = String.Format(err.PublicErrorDc, "Closed Reason", "the Closed radio button")
            errs.Add(err)
            _presenter.DisplayErrors(errs)
            IsBlank = True
        Else
            _presenter.DisplayErrors(Nothing)
            IsBlank = False
        End If
        Return IsBlank
    End Function

    Private Sub txtClosedReason_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClosedReason.GotFocus

        ' This handler only shows the required-field message; the Return adds no further
        ' behaviour.
        If IsClosedReasonBlank() Then Return  'If nothing in txtClosedReason, then get out of here

    End Sub


    Private Sub txtClosedReason_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClosedReason.TextChanged
        ' In master mode every visible day receives the reason. A day with no record gets a new
        ' one dated that day, so typing can create records.
        If Not (_starting Or _changingDates) Then
            If _masterScheduleMode Then
                Dim MS As cMasterSchedule = Nothing
                For Each intv As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
                    Dim aDay As DateTime = intv.Start
                    ' MS is reset for each day so that a record found for one day is never reused
                    ' for the next.
                    MS = Nothing
                    MS = Me.GetMasterScheduleRecordForADay(aDay)
                    If MS Is Nothing Then
                        MS = CreateNewMasterScheduleRecord(True)
                        MS.MasterScheduleDt = aDay.Date
                        MS.MasterScheduleDtDate = aDay.Date
                    End If
                    MS.ClosedReason = txtClosedReason.Text
                Next
            Else
                ' In template mode the reason is not written when _bsTemplate is empty or when
                ' _changingTemplates is set.
                If _bsTemplate.Count <> 0 And Me._changingTemplates = False Then
                    DirectCast(_bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule).ClosedReason = txtClosedReason.Text
                End If
            End If
        End If
    End Sub
    Private Sub txtClosedReason_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtClosedReason.Validating

        Dim foundError As Boolean = False
        ' When focus is moving to the Open or Holiday radio button, a blank reason is allowed,
        ' since the day is about to leave the Closed state.
        If rdbOpen.Focused Or rdbHoliday.Focused Then
            foundError = False
        Else
            If IsClosedReasonBlank() Then
                foundError = True
            End If
        End If

        ' e.Cancel is never set here. Instead, a blank reason disables date navigation and makes
        ' the form read-only until the reason is filled in.
        DateNavigator1.Enabled = (Not (foundError))
        If foundError Then
            MakeReadOnly(True)
            ' After the whole form is made read-only, the reason box and the three status buttons
            ' are enabled again, so the user can type a reason or choose another status.
            txtClosedReason.ReadOnly = False
            txtClosedReason.Focus()
            rdbOpen.Enabled = True
            rdbHoliday.Enabled = True
            rdbClosed.Enabled = True
            Return
        End If

        ' A valid reason unlocks the form and refreshes the group box appearance.
        MakeReadOnly(False)
        SetColumnGroupBoxAppearance()

    End Sub

    Private Sub rdbHoliday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbHoliday.Click
        ' Moving focus to the holiday name box raises its GotFocus handler, which shows the
        ' required-field message if the box is empty.
        If Not (_starting Or _changingDates) Then
            SetOpenCloseHolidayWhenChanged()
            txtHolidayName.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Check to see if the holiday name is blank
    ''' </summary>
    ''' <returns>True if holiday name is blank or empty</returns>
    Private Function IsHolidayNameBlank() As Boolean

        Dim IsBlank As Boolean = False
        ' Same rule as IsClosedReasonBlank: names made only of spaces count as blank, and the
        ' message area is updated as a side effect.
        If String.IsNullOrEmpty(txtHolidayName.Text.Trim) Then
            Dim errs As New ClientList(Of cErrorMessage)
            Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(9003)

            err.PublicErrorDc = String.Format(err.PublicErrorDc, "Holiday Name", "the Holiday radio button")
            errs.Add(err)
            _presenter.DisplayErrors(errs)
            IsBlank = True
        Else
            _presenter.DisplayErrors(Nothing)
            IsBlank = False
        End If
        Return IsBlank
    End Function

    Private Sub txtHolidayName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHolidayName.GotFocus
        ' As with the closed reason, this only shows the required-field message.
        If IsHolidayNameBlank() Then Return  'If nothing in txtholidayName, then get out of here
    End Sub

    Private Sub txtHolidayName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHolidayName.TextChanged
        If Not (_starting Or _changingDates) Then
            ' In master mode every visible day receives the holiday name, and any missing record
            ' is created first and dated that day.
            If _masterScheduleMode Then
                Dim MS As cMasterSchedule = Nothing
                For Each intv As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
                    Dim aDay As DateTime = intv.Start
                    MS = Nothing
                    MS = Me.GetMasterScheduleRecordForADay(aDay)
                    If MS Is Nothing Then
                        MS = CreateNewMasterScheduleRecord(True)
                        MS.MasterScheduleDt = aDay.Date
                        MS.MasterScheduleDtDate = aDay.Date
                    End If
                    MS.HolidayName = txtHolidayName.Text

                Next
            Else
                ' Unlike the closed-reason handler, this only requires that _bsTemplate is not
                ' empty; _changingTemplates is not checked.
                If _bsTemplate.Count <> 0 Then
                    DirectCast(_bsTemplate.Current, TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cTemplateSchedule).HolidayName = txtHolidayName.Text
                End If
            End If
        End If
    End Sub

    Private Sub txtHolidayName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHolidayName.Validating


        Dim foundError As Boolean = False
        ' Moving to the Open or Closed button allows a blank name, since the Holiday state is
        ' being left.
        If rdbOpen.Focused Or rdbClosed.Focused Then
            foundError = False
        Else
            If IsHolidayNameBlank() Then
                foundError = True
            End If
        End If
        ' Locks the form exactly as the closed-reason check does, keeping only the name box and
        ' the status buttons usable.
        DateNavigator1.Enabled = (Not (foundError))
        If foundError Then
            MakeReadOnly(True)
            txtHolidayName.ReadOnly = False
            txtHolidayName.Focus()
            rdbOpen.Enabled = True
            rdbHoliday.Enabled = True
            rdbClosed.Enabled = True
            Return
        End If

        ' A valid name unlocks the form and refreshes the group box appearance.
        MakeReadOnly(False)
        SetColumnGroupBoxAppearance()
    End Sub

    Private Sub SetOpenClosedHolidayGroupBoxAppearance()
        ' Sets the controls for whichever of the three status buttons is checked; if none is
        ' checked, nothing changes.
        If rdbOpen.Checked Then
            TimeEditOpen.ResetForeColor()
            TimeEditClose.ResetForeColor()

            ' Clearing these boxes raises their TextChanged handlers, which write empty text to
            ' the records unless loading or a date change is in progress.
            txtHolidayName.Text = Nothing
            txtHolidayName.Enabled = False
            txtClosedReason.Text = Nothing
            txtClosedReason.Enabled = False
            TimeEditOpen.Enabled = True
            TimeEditClose.Enabled = True
            ' Only the Open state shows the scheduler and lets both time editors be edited.
            SchedulerControl.Visible = True

        ElseIf rdbClosed.Checked Then
            txtClosedReason.Enabled = True
            txtHolidayName.Text = Nothing
            txtHolidayName.Enabled = False
            TimeEditOpen.Enabled = False
            TimeEditClose.Enabled = False
            SchedulerControl.Visible = False

            ' The time editors are disabled, and their text is hidden by painting it in the
            ' background colour. The Open branch brings the text back with ResetForeColor.
            TimeEditOpen.ForeColor = TimeEditOpen.BackColor
            TimeEditClose.ForeColor = TimeEditClose.BackColor

        ElseIf rdbHoliday.Checked Then
            txtHolidayName.Enabled = True
            ' Choosing Holiday clears the closed reason, just as choosing Closed clears the
            ' holiday name.
            txtClosedReason.Text = Nothing
            txtClosedReason.Enabled = False
            TimeEditOpen.Enabled = False
            TimeEditClose.Enabled = False
            SchedulerControl.Visible = False

            TimeEditOpen.ForeColor = TimeEditOpen.BackColor
            TimeEditClose.ForeColor = TimeEditClose.BackColor

        End If

    End Sub


#End Region

End Class
