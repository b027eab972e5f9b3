' Copies one scheduler day's setup, meaning its master schedule record, columns and non-real
' appointments, onto other days chosen by weekday checkboxes. The copy runs either across a
' start-to-end date range or for a number of weeks after the source day. btnCopy_Click validates
' the inputs and then walks week by week, using NextWeekday to find each target date. For each
' target it calls CopyMasterScheduleRecord first and CopyAppointments second. Days that already
' hold real appointments are skipped and reported, and all errors are shown at the end after the
' bindings and scheduler are refreshed.
#Region "Option Statements"
Option Explicit On
Option Infer Off
Option Strict On
#End Region

#Region "Imports Statements"
Imports System.Linq
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
#End Region

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IMasterSchedule

#Region "Class Level Variable Declarations"

#End Region

#Region "Form Event Handlers"

    ''' <summary>
    ''' Validation errors stop the copy, but the refresh and error display at the end still run.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click

        ' Only filled in the "next weeks" mode, where it bounds the For loop; in range mode it
        ' stays 0 and is unused.
        Dim NumberOfWeeksToCopy As Integer
        ' Collects validation errors and also per-day conflict errors (5021) raised during the
        ' copy, so one DisplayErrors call reports everything.
        Dim errColl As New ClientList(Of cErrorMessage)
        ' Tracks validation failures only; conflict errors added during the copy loops do not set
        ' it.
        Dim ErrorsFound As Boolean = False

        'validate copy days are selected and valid

        If (chkMondays.Checked Or chkTuesdays.Checked Or chkWednesdays.Checked _
            Or ChkThursdays.Checked Or chkFridays.Checked Or chkSaturdays.Checked Or chkSundays.Checked) = False Then
            ' None of the seven weekday boxes is checked, so there would be no target days.
            Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5006)
            errColl.Add(errMsg)
            ErrorsFound = True
        End If

        'validate copy range

        If rdoCopyStarttoEnd.Checked = True Then
            ' The end date must fall strictly before the same calendar date one year after today's
            ' UTC date; exactly one year ahead is rejected, one day earlier passes. The start date
            ' is not checked here.
            If DateEditCopyEnd.DateTime.Date >= DateTime.UtcNow.Date.AddYears(1) Then
                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5009)
                errColl.Add(errMsg)
                ErrorsFound = True
            End If
        Else
            ' TryParse also fails on blank text, so an empty week count is rejected with 5001
            ' rather than treated as zero.
            If Integer.TryParse(txtTheNextXDays.Text, NumberOfWeeksToCopy) = False Then
                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5001)
                errColl.Add(errMsg)
                ErrorsFound = True
            ElseIf NumberOfWeeksToCopy < 1 Or NumberOfWeeksToCopy > 52 Then
                ' Accepted range is 1 to 52 inclusive, so 0 and 53 both give 5002.
                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5002)
                errColl.Add(errMsg)
                ErrorsFound = True
            End If
        End If


        ' Copy only when every validation check passed; any error skips straight to the refresh
        ' and display below.
        If ErrorsFound = False Then

            'get current date's master schedule record, it is getting copied from, and the appointments for that day

            Cursor.Current = Cursors.WaitCursor
            Dim NewDate As DateTime
            Dim WeekToProcessStart As DateTime
            ' The source is the day currently selected in the scheduler. If it has no record, a
            ' new one marked "Closed" is used, so copying an empty day writes closed days to the
            ' targets.
            Dim CopyFromMS As cMasterSchedule = GetMasterScheduleRecordForADay(GetSelectedDay())
            If CopyFromMS Is Nothing Then
                CopyFromMS = CreateNewMasterScheduleRecord(False)
                CopyFromMS.ClosedReason = "Closed"
            End If
            ' NewDate first holds the source date to load its appointments; later it is reused for
            ' each target date.
            NewDate = CopyFromMS.MasterScheduleDtDate.Value
            ' Source appointments are read once and the same collection is copied to every target
            ' day.
            Dim AptsToCopy As Collection = GetAppointmentsForADay(NewDate.Date)

            'for each date in the user chosen range, create a master schedule record and appointments for each day of the week they have checked

            If rdoCopyStarttoEnd.Checked = True Then 'looping by beginning and end date range

                ' Starts one day before the chosen start because NextWeekday returns a date
                ' strictly after its argument. With a Monday start, the base is Sunday, so Monday
                ' maps to the start itself and Sunday maps to six days later.
                WeekToProcessStart = DateEditCopyStart.DateTime.AddDays(-1)
                ' BeginUpdate and EndUpdate bracket the bulk changes so the scheduler control is
                ' updated once at the end rather than per record.
                SchedulerControl.BeginUpdate()
                ' Each pass covers the seven days after WeekToProcessStart. The advance at the
                ' loop's end passes the base's own weekday to NextWeekday, which adds exactly
                ' seven days. Target days in the last partial week that pass the end date are
                ' dropped by the per-day check.
                While WeekToProcessStart <= DateEditCopyEnd.DateTime.Date
                    _presenter.DisplayStatus("Processing week " & WeekToProcessStart.Date.ToString)

                    If chkMondays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Monday)
                        ' A target must not be later than the end date and must not be the source
                        ' day itself, so the source is never copied over.
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            ' A day with real appointments is left unchanged and reported with its
                            ' date placed into the 5021 message text; the remaining days are still
                            ' processed.
                            If AreRealApptsOnDay(NewDate) = False Then
                                ' The record copy runs first because, for an existing target day,
                                ' CopyMasterScheduleRecord deletes that day's appointments before
                                ' CopyAppointments adds the copies.
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    ' The Tuesday through Sunday blocks repeat the Monday logic; only the
                    ' DayOfWeek passed to NextWeekday differs.
                    If chkTuesdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Tuesday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    If chkWednesdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Wednesday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    If ChkThursdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Thursday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    If chkFridays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Friday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    If chkSaturdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Saturday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If
                    If chkSundays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Sunday)
                        If NewDate <= DateEditCopyEnd.DateTime.Date And NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If AreRealApptsOnDay(NewDate) = False Then
                                CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                CopyAppointments(AptsToCopy, NewDate)
                            Else
                                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                errColl.Add(errMsg)
                            End If
                        End If
                    End If

                    'move start date to the next week
                    WeekToProcessStart = NextWeekday(WeekToProcessStart, WeekToProcessStart.DayOfWeek)
                End While
                SchedulerControl.EndUpdate()

            ElseIf rdoCopyToTheNext.Checked = True Then
                ' Here the base is the source date itself, so week one's targets are the seven
                ' days after it. With a Wednesday source, Monday lands five days later and
                ' Wednesday lands seven days later; in week two they land 12 and 14 days later.
                WeekToProcessStart = CopyFromMS.MasterScheduleDtDate.Value.Date
                SchedulerControl.BeginUpdate()
                ' NumberOfWeeksToCopy holds the validated 1 to 52 value here, so at most 52 weeks
                ' are processed.
                For counter As Integer = 1 To NumberOfWeeksToCopy
                    'display status
                    _presenter.DisplayStatus("Processing week " & counter.ToString)
                    If chkMondays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Monday)
                        ' NextWeekday always returns a date after WeekToProcessStart, and the base
                        ' never moves before the source date, so in this branch the source day is
                        ' excluded here too.
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            ' Targets on or past the limit are skipped silently; no error is added
                            ' for them.
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    ' The remaining day blocks follow the Monday pattern with their own DayOfWeek.
                    If chkTuesdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Tuesday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    If chkWednesdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Wednesday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    If ChkThursdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Thursday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    If chkFridays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Friday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    If chkSaturdays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Saturday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    If chkSundays.Checked = True Then
                        NewDate = NextWeekday(WeekToProcessStart, DayOfWeek.Sunday)
                        If NewDate.Date <> CopyFromMS.MasterScheduleDtDate.Value.Date Then
                            If NewDate < CDate("6/6/2079 23:59:59") Then 'gets highest possible date for sqlserver smalldatetime
                                If AreRealApptsOnDay(NewDate) = False Then
                                    CopyMasterScheduleRecord(CopyFromMS, NewDate)
                                    CopyAppointments(AptsToCopy, NewDate)
                                Else
                                    Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                                    errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, NewDate.ToShortDateString)
                                    errColl.Add(errMsg)
                                End If
                            End If
                        End If
                    End If
                    'move start date to the next week
                    WeekToProcessStart = NextWeekday(WeekToProcessStart, WeekToProcessStart.DayOfWeek)
                Next
                SchedulerControl.EndUpdate()

            End If

            ' After a successful copy the form is reset for a new copy: the checkboxes and week
            ' count are cleared and the "next" mode is selected.
            chkMondays.Checked = False
            chkTuesdays.Checked = False
            chkWednesdays.Checked = False
            ChkThursdays.Checked = False
            chkFridays.Checked = False
            chkSaturdays.Checked = False
            chkSundays.Checked = False
            txtTheNextXDays.Text = ""
            ' Prefills the start date with the day after the navigator's date, converted through a
            ' culture-dependent string.
            DateEditCopyStart.Text = CStr(DateNavigator1.DateTime.AddDays(1))    'Populate the copy field with the next day
            rdoCopyToTheNext.Select()
        End If
        ' Runs whether or not the copy happened, so the binding sources, storage and control
        ' reload and show any newly copied records.
        _presenter.DisplayStatus("Refreshing Data...")
        Cursor.Current = Cursors.WaitCursor
        _bsAppointment.ResetBindings(False)
        _bsMasterSchedule.ResetBindings(False)
        SchedulerStorage1.RefreshData()
        SchedulerControl.RefreshData()
        Cursor.Current = Cursors.Default
        _presenter.DisplayStatus("Ready")
        ' Validation errors and per-day conflicts are shown together here, after all processing.
        _presenter.DisplayErrors(errColl)
    End Sub

#End Region

#Region "Support Functions"

    ''' <summary>
    ''' Returns the first date strictly after d that falls on WhatDay, keeping d's time of day. The
    ''' result is always 1 to 7 days later, and is exactly 7 days later when d is already on
    ''' WhatDay.
    ''' </summary>
    Public Function NextWeekday(ByVal d As DateTime, ByVal WhatDay As DayOfWeek) As DateTime
        Dim iOffset As Integer
        ' DayOfWeek values run from Sunday = 0 to Saturday = 6, so the offset is between -6 and 6.
        iOffset = CInt(WhatDay - d.DayOfWeek)
        ' A positive offset is used as is; zero or negative adds 7. For example, from Friday (5)
        ' to Monday (1), the offset is -4, so 3 days are added; from Friday to Friday, the offset
        ' is 0, so 7 days are added.
        NextWeekday = DateAdd("d", CDbl(IIf(iOffset > 0, iOffset, 7 + iOffset)), d)
    End Function

    ''' <summary>
    ''' Makes the master schedule record for day d match model, either by creating a record or by
    ''' reusing and clearing the one already there.
    ''' </summary>
    Private Sub CopyMasterScheduleRecord(ByVal model As cMasterSchedule, ByVal d As DateTime)
        Dim MSCheck As cMasterSchedule = Nothing
        Dim newMS As cMasterSchedule = Nothing, MS As cMasterSchedule
        Dim newRecord As Boolean = False
        'does destination date have a master schedule record

        MSCheck = GetMasterScheduleRecordForADay(d)
        ' Whether a record exists decides both the creation path and whether the date fields and
        ' list insertion happen below.
        If MSCheck Is Nothing Then
            newRecord = True
        Else
            newRecord = False
        End If


        'set the reference variable that holds the record that will hold the data we will copy

        If newRecord = True Then
            ' The new record is not placed in the presenter's list until all its fields are set at
            ' the end of this method.
            newMS = _presenter.CreateNewMasterSchedule()
            MS = newMS
        Else
            MS = MSCheck

            ' An existing target day loses its appointments and master schedule columns before
            ' being refilled, so nothing from its old setup is merged with the copy.
            DeleteAppointmentsForADay(MS.MasterScheduleDtDate.Value.Date)
            DeleteMasterScheduleColumnsForADay(MSCheck)
        End If

        'copy the information from the model to the record
        With MS

            ' Date fields are set only on new records; a reused record already carries d's date.
            If newRecord = True Then
                .MasterScheduleDt = d.Date
                .MasterScheduleDtDate = d.Date
            End If
            .Cln_ID = model.Cln_ID
            ' Combines the target date with the model's time of day by building a short date and
            ' time string and parsing it back. Seconds are dropped, and the round trip depends on
            ' the current culture's formats.
            .OpenTimeDateTime = CDate(d.Date.ToShortDateString & " " & model.OpenTimeDateTime.ToShortTimeString)

            .CloseTimeDateTime = CDate(d.Date.ToShortDateString & " " & model.CloseTimeDateTime.ToShortTimeString)

            ' The closed reason and holiday name are copied as is, so a closed or holiday source
            ' makes the target closed or a holiday too.
            .ClosedReason = model.ClosedReason


            .HolidayName = model.HolidayName
            ' Columns are matched by SR_ID, and only SR_IDs missing from the target are added. If
            ' the model has SR_IDs 3 and 7 and the target already has 3, only 7 is added, so no
            ' SR_ID appears twice.
            For Each model_MasterScheduleColumn As cMasterScheduleColumn In model.cMasterScheduleColumnList
                Dim bFoundSR_ID As Boolean = False 'initialize flag
                For Each chk_MasterScheduleColumn As cMasterScheduleColumn In MS.cMasterScheduleColumnList
                    If chk_MasterScheduleColumn.SR_ID = model_MasterScheduleColumn.SR_ID Then
                        bFoundSR_ID = True
                        Exit For
                    End If
                Next
                If bFoundSR_ID = False Then 'if SR_ID not found, then this is a new record
                    'create a new record in the mastershedule record
                    Dim MSC As cMasterScheduleColumn = _presenter.CreateNewMasterScheduleColumn()
                    MSC.SR_ID = model_MasterScheduleColumn.SR_ID
                    ' Links the column to the target record by its ID; for a new record this is
                    ' whatever ID CreateNewMasterSchedule gave it.
                    MSC.MS_Id = MS.ID
                    MSC.DisplayText = model_MasterScheduleColumn.DisplayText
                    .cMasterScheduleColumnList.Add(MSC)
                End If
            Next
            ' Stamps the change with the UTC time and the presenter's user on both new and reused
            ' records.
            .ModifyDt = DateTime.UtcNow
            .ModifyStfpID = _presenter.UserID
            If newRecord = True Then
                ' A reused record is already in the list, so only a newly created one is added.
                _presenter.Data.cMasterScheduleList.Add(newMS)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the source day's appointments onto newDate through the presenter, leaving out real
    ''' appointments and the three status codes tested below.
    ''' </summary>
    Private Sub CopyAppointments(ByVal AptColl As Collection, ByVal newDate As DateTime)
        Dim counter As Integer
        With AptColl
            ' The VB Collection is 1-based, so the loop runs from 1 to Count.
            For counter = 1 To AptColl.Count
                Dim A As cAppointment = CType(AptColl(counter), cAppointment)
                If A.IsARealAppointment = False Then  'if a real appointment, don't copy it
                    ' Each status code is trimmed before comparing, so codes padded with spaces
                    ' still match and are excluded.
                    If A.AppointmentStatusCd.Trim <> "4" And A.AppointmentStatusCd.Trim <> "5" And A.AppointmentStatusCd.Trim <> "6" Then 'don'tcopy group classes
                        _presenter.CopyAppointmentRecord(CType(AptColl(counter), cAppointment), newDate)
                    End If
                End If
            Next
        End With

    End Sub

#End Region

#Region "Control Event Handlers"

    ''' <summary>
    ''' Clearing the text when the box is disabled keeps an old week count from carrying over; the
    ''' clear also raises TextChanged, which sees blank text and reports no errors.
    ''' </summary>
    Private Sub txtTheNextXDays_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTheNextXDays.EnabledChanged
        If txtTheNextXDays.Enabled = False Then
            txtTheNextXDays.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Checks the week count live as it is typed, using the same 5001 and 5002 rules as the copy
    ''' button.
    ''' </summary>
    Private Sub txtTheNextXDays_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTheNextXDays.TextChanged
        ' Under Mono, setting the mask in InitializeComponent raises TextChanged with prompt
        ' characters, before the presenter is set.
        If _starting Then Return
        ' A fresh collection on each change means only errors for the current text are passed on.
        Dim errColl As New ClientList(Of cErrorMessage)
        ' Blank text is allowed while typing, unlike the copy button, where blank text fails
        ' TryParse.
        If txtTheNextXDays.Text.Trim <> String.Empty Then
            Dim NumberOfWeeksToCopy As Integer
            If Integer.TryParse(txtTheNextXDays.Text, NumberOfWeeksToCopy) = False Then
                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5001)
                errColl.Add(errMsg)
            ElseIf NumberOfWeeksToCopy < 1 Or NumberOfWeeksToCopy > 52 Then
                Dim errMsg As cErrorMessage = _presenter.ErrService.GetErrorMessage(5002)
                errColl.Add(errMsg)
            End If
        End If
        ' Called on every change, including with an empty collection when the text is blank or
        ' valid.
        _presenter.DisplayErrors(errColl)
    End Sub

    ''' <summary>
    ''' Reacts to the Open option only when it is clicked outside form startup and outside a date
    ''' change.
    ''' </summary>
    Private Sub rdbOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbOpen.Click
        If _starting = True Then
            Exit Sub
        End If

        ' While _changingDates is set, clicks are ignored so the open, closed and holiday settings
        ' are not changed during a date change.
        If _changingDates = True Then
            Exit Sub
        End If

        ' Applies the open, closed and holiday state once both guard flags are clear.
        SetOpenCloseHolidayWhenChanged()

    End Sub

#End Region

End Class
