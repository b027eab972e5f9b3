' Drives the day and template editing of a clinic scheduling form, which works in one of two modes
' chosen in cboMode: a master-schedule mode with real calendar days and a template mode with
' reusable day patterns. SetMode switches the layout and limits of SchedulerControl, and the mode
' appearance routines and SetSchedulerVisibility decide which groups are enabled and whether the
' grid is shown. Moving between days or templates (VisibleIntervalChanged,
' _bsTemplate.CurrentChanged) reloads the current record and refreshes the appearance, guarded by
' the _starting, _changingDates and _changingTemplates flags. Templates and days are copied into
' each other through CopyDay and CopySlot, which keep only the time of day, and templates always
' live on 1/1/1900.
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports DevExpress.XtraScheduler
Imports DevExpress.Utils
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports System.Drawing.Printing
Imports DevExpress.XtraScheduler.UI
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.XtraEditors
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.UserController.Interface.BusinessEntities
Imports TALMEBEX.WICAppointmentDetails.Interface.BusinessEntities

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IMasterSchedule

#Region " Private Properties "

#End Region

    ''' <summary>
    ''' Runs whenever the visible dates change, but not while the form is starting. _changingDates
    ''' stays True until the end so other handlers can tell a date move is in progress.
    ''' </summary>
    Private Sub SchedulerControl_VisibleIntervalChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SchedulerControl.VisibleIntervalChanged
        If Not _starting Then
            _changingDates = True
            SchedulerControl.BeginUpdate()

            ' These controls act on a single day. If the navigator selects three days, the count
            ' is 3, so the grid is hidden and the copy, column and save-as-template controls are
            ' disabled.
            grpCopyThisDay.Enabled = SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1
            grpColumn.Enabled = SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1
            btnSaveAsTemplate.Enabled = SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1
            SchedulerControl.Visible = SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1

            If SchedulerControl.ActiveView.GetVisibleIntervals.Count = 1 Then

                Dim selectedDay As DateTime

                selectedDay = GetSelectedDay()
                If _masterScheduleMode Then
                    _lastDateSelected = selectedDay
                End If

                ' In start-to-end copy mode, the copy start defaults to the day after the one
                ' shown.
                If Me.rdoCopyStarttoEnd.Checked Then
                    DateEditCopyStart.Text = selectedDay.AddDays(1)
                End If

                If _masterScheduleMode Then
                    _currentMasterScheduleRecord = Nothing
                    If Not _bsMasterSchedule Is Nothing AndAlso _bsMasterSchedule.Count <> 0 Then
                        ' Only a day that is neither closed nor a holiday scrolls to its open
                        ' time.
                        _currentMasterScheduleRecord = GetMasterScheduleRecordForADay(GetSelectedDay())
                        If Not _currentMasterScheduleRecord Is Nothing AndAlso
                            (String.IsNullOrEmpty(_currentMasterScheduleRecord.ClosedReason) And
                            String.IsNullOrEmpty(_currentMasterScheduleRecord.HolidayName)) Then
                            With _currentMasterScheduleRecord
                                If .OpenTime.HasValue Then
                                    SchedulerControl.BeginUpdate()
                                    ' Only the hour of OpenTime goes into the interval, while
                                    ' TopRowTime keeps the minutes and seconds. An open time of
                                    ' 8:30 moves the view to 8:00 on that date and puts 8:30 in
                                    ' the top row.
                                    SchedulerControl.ActiveView.GotoTimeInterval(New TimeInterval(.MasterScheduleDtDate.Value.Date().AddHours(.OpenTime.Value.Hour), New TimeSpan(0, 0, 0)))
                                    SchedulerControl.Views.DayView.TopRowTime = New TimeSpan(.OpenTime.Value.Hour, .OpenTime.Value.Minute, .OpenTime.Value.Second)
                                    SchedulerControl.EndUpdate()
                                End If
                            End With
                        End If
                    End If
                End If
                SetOpenClosedHolidayFromData()
                SetSchedulerVisibility()
                SchedulerControl.ActiveView.LayoutChanged()
            End If
            SchedulerControl.EndUpdate()
            _changingDates = False
        End If
    End Sub

    ''' <summary>
    ''' The grid is shown only when the current day record (master mode) or the current template
    ''' (template mode) has at least one resource column. A missing record or an empty template list
    ''' also hides it.
    ''' </summary>
    Private Sub SetSchedulerVisibility()
        Dim visible As Boolean
        visible = False
        If _masterScheduleMode Then
            If _currentMasterScheduleRecord Is Nothing Then
                visible = False
            Else
                If _currentMasterScheduleRecord.cMasterScheduleColumnList.Count = 0 Then
                    visible = False
                Else
                    visible = True
                End If
            End If
        Else
            If _bsTemplate.Count = 0 Then
                visible = False
            Else
                Dim template As cTemplateSchedule = CType(_bsTemplate.Current(), cTemplateSchedule)
                If template.cTemplateScheduleColumnList.Count = 0 Then
                    visible = False
                Else
                    visible = True
                End If
            End If

        End If
        SchedulerControl.Visible = visible
    End Sub

    ''' <summary>
    ''' Reloads the current view after the presenter saves. In master mode the day record is looked
    ''' up again, because saving can replace the record objects held by _bsMasterSchedule.
    ''' </summary>
    Public Sub RefreshAfterSave() Implements IMasterSchedule.RefreshAfterSave

        _presenter.DisplayStatus("Refreshing...")
        Cursor.Current = Cursors.WaitCursor

        If _masterScheduleMode Then
            _currentMasterScheduleRecord = GetMasterScheduleRecordForADay(GetSelectedDay())
            SetMasterScheduleModeAppearance()
        Else
            BindTemplateAppointments()
            SetTemplateModeAppearance()
        End If

        _presenter.DisplayStatus("Ready")
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Uses the start of the visible range, so when several days are visible this is the first of
    ''' them.
    ''' </summary>
    Private Function GetSelectedDay() As DateTime
        Return SchedulerControl.ActiveView.GetVisibleIntervals().Start
    End Function

    ''' <summary>
    ''' In master mode the grid shares the width with grpCopyThisDay and is never narrower than 585.
    ''' With a form width of 800 and a group width of 200, it gets 570 and is raised to 585. The
    ''' resource list always follows the grid's width.
    ''' </summary>
    Private Sub COSTemplateForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If (MasterScheduleMode = True) Then
            SchedulerControl.Width = Me.Width - grpCopyThisDay.Width - 30
            If SchedulerControl.Width < 585 Then
                SchedulerControl.Width = 585
            End If
        Else
            SchedulerControl.Width = Me.Width - 30
        End If
        ResourcesPopupCheckedListBoxControl1.Width = SchedulerControl.Width
    End Sub

    Private Sub SchedulerControl_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchedulerControl.MouseDown
        ' A single click clears any errors on display, but only once the presenter has data.
        If _presenter.Data IsNot Nothing AndAlso e.Clicks = 1 Then
            _presenter.DisplayErrors(Nothing)
        End If

        If SchedulerControl IsNot Nothing AndAlso SchedulerControl.ActiveView IsNot Nothing Then
            Dim hi As SchedulerHitInfo = SchedulerControl.ActiveView.ViewInfo.CalcHitInfo(e.Location, False)
            ' Clicking a cell or an appointment selects that column's resource in cboResource,
            ' keeping the combo in step with the grid.
            If hi.HitTest = SchedulerHitTest.Cell Or hi.HitTest = SchedulerHitTest.AppointmentContent Then
                Me.cboResource.SelectedValue = SchedulerControl.SelectedResource.Id
            End If
        End If
    End Sub

    Public Sub FocusReset() Implements IMasterSchedule.FocusReset
        txtFocus.Focus()
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, with one message box for each failure:
    ''' closed reason, then holiday name, then (master mode only) a resource name that is present
    ''' and unique. The Closed and Holiday checks apply only when a day record exists, or at least
    ''' one template exists.
    ''' </summary>
    Public Shadows Function Validated() As Boolean Implements IMasterSchedule.Validated
        Dim validOK As Boolean = True
        Dim err As cErrorMessage

        If _masterScheduleMode Then

            'closed reason
            If validOK Then
                If rdbClosed.Checked AndAlso Not GetMasterScheduleRecord() Is Nothing Then
                    validOK = Not IsClosedReasonBlank()
                End If
                If validOK = False Then
                    err = _presenter.ErrService.GetErrorMessage(9003)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Closed Reason", "the Closed radio button")
                    MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            'holiday name
            If validOK Then
                If rdbHoliday.Checked AndAlso Not GetMasterScheduleRecord() Is Nothing Then
                    validOK = Not IsHolidayNameBlank()
                End If
                If validOK = False Then
                    err = _presenter.ErrService.GetErrorMessage(9003)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Holiday Name", "the Holiday radio button")
                    MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            If validOK Then
                validOK = IsResourceNameEntered()
                If validOK = False Then
                    err = _presenter.ErrService.GetErrorMessage(9001)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Resource Name")
                    MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' A missing resource name disables the rest of the form through
                    ' enableControls(False) until a name is entered.
                    _resourceNameRequired = Not validOK
                    enableControls(validOK)
                End If
            End If

            ' skipUniqueResourceNameValidate lets a caller bypass only the uniqueness check. The
            ' required-name check still runs.
            If Not skipUniqueResourceNameValidate Then
                If validOK Then
                    validOK = IsResourceNameUnique()
                    If validOK = False Then
                        err = _presenter.ErrService.GetErrorMessage(9006)
                        err.PublicErrorDc = String.Format(err.PublicErrorDc, "Resource Name")
                        MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Else

            'closed reason
            If validOK Then
                If rdbClosed.Checked AndAlso _bsTemplate.Count <> 0 Then
                    validOK = Not IsClosedReasonBlank()
                End If
                If validOK = False Then
                    err = _presenter.ErrService.GetErrorMessage(9003)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Closed Reason", "the Closed radio button")
                    MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _resourceNameRequired = Not validOK
                    enableControls(validOK)
                End If
            End If

            'holiday name
            If validOK Then
                If rdbHoliday.Checked AndAlso _bsTemplate.Count <> 0 Then
                    validOK = Not IsHolidayNameBlank()
                End If
                If validOK = False Then
                    err = _presenter.ErrService.GetErrorMessage(9003)
                    err.PublicErrorDc = String.Format(err.PublicErrorDc, "Holiday Name", "the Holiday radio button")
                    MessageBox.Show(err.PublicErrorDc, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        End If

        Return validOK
    End Function

    ''' <summary>
    ''' Shadows the form's own SuspendLayout so that callers of the interface pause the storage and
    ''' the grid instead. This must be paired with ResumeLayout.
    ''' </summary>
    Public Shadows Sub SuspendLayout() Implements IMasterSchedule.SuspendLayout
        SchedulerStorage1.BeginUpdate()
        SchedulerControl.BeginUpdate()
    End Sub

    Public Shadows Sub ResumeLayout() Implements IMasterSchedule.ResumeLayout
        SchedulerStorage1.EndUpdate()
        SchedulerControl.EndUpdate()
    End Sub

    ''' <summary>
    ''' The time ruler uses the selected clinic's ScheduleIntervalNr in minutes, or 15 when no
    ''' clinic is selected, the clinic is not in the list, or it has no value. A value of 20 gives
    ''' 20-minute rows.
    ''' </summary>
    Public Sub UpdateTimeRulerInterval() Implements IMasterSchedule.UpdateTimeRulerInterval

        Dim intervalNbr As Integer = 15
        If Not _presenter.SelectedClinicId = Guid.Empty Then
            For Each clinic As cClinicList In _presenter.clinicList
                If clinic.ID = _presenter.SelectedClinicId Then
                    If clinic.ScheduleIntervalNr.HasValue Then
                        intervalNbr = clinic.ScheduleIntervalNr.Value
                    End If
                    Exit For
                End If
            Next
        End If

        SchedulerControl.DayView.TimeScale = New TimeSpan(0, intervalNbr, 0)


    End Sub

    ''' <summary>
    ''' Turns the main editing controls on or off together. In template mode, the
    ''' open/closed/holiday group stays disabled while no template exists, even when enabled is
    ''' True.
    ''' </summary>
    Public Sub enableControls(ByVal enabled As Boolean)
        btnAddResource.Enabled = enabled
        SchedulerControl.Enabled = enabled
        grpColumn.Enabled = enabled
        grpCopyThisDay.Enabled = enabled
        If Me.MasterScheduleMode = False Then

            If _bsTemplate.Count <> 0 Then
                grpOpenCloseHolidy.Enabled = enabled
            Else
                grpOpenCloseHolidy.Enabled = False
            End If
        Else
            grpOpenCloseHolidy.Enabled = enabled
        End If

        grpTemplate.Enabled = enabled
        grpMasterSchedule.Enabled = enabled
        DateNavigator1.Enabled = enabled

        ResourcesPopupCheckedListBoxControl1.Enabled = enabled
        cboLAClinic.Enabled = enabled
        cboMode.Enabled = enabled

    End Sub

    'when the form is shown focus is set on the mode combobox so a scroll does not change what mode is active
    'since the combo box only has two items the arrow keys can be used instead
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        cboMode.Focus()
    End Sub


    ''' <summary>
    ''' Each binding source stops raising list-change events before its data source is detached, so
    ''' bound controls are not notified while it is being torn down. The field is then set to
    ''' Nothing, and a second call skips anything that is already cleared.
    ''' </summary>
    Public Sub CleanUp() Implements IMasterSchedule.CleanUp
        If Not _bsMasterSchedule Is Nothing Then
            Me._bsMasterSchedule.RaiseListChangedEvents = False
            Me._bsMasterSchedule.DataSource = Nothing
            Me._bsMasterSchedule = Nothing
        End If

        If Not _bsAppointment Is Nothing Then
            Me._bsAppointment.RaiseListChangedEvents = False
            Me._bsAppointment.DataSource = Nothing
            Me._bsAppointment = Nothing
        End If

        If Not _bsAppointmentType Is Nothing Then
            Me._bsAppointmentType.RaiseListChangedEvents = False
            Me._bsAppointmentType.DataSource = Nothing
            Me._bsAppointmentType = Nothing
        End If

        If Not _bsWICAppointmentType Is Nothing Then
            Me._bsWICAppointmentType.RaiseListChangedEvents = False
            Me._bsWICAppointmentType.DataSource = Nothing
            Me._bsWICAppointmentType = Nothing
        End If

        If Not _bsStaffPerson Is Nothing Then
            Me._bsStaffPerson.RaiseListChangedEvents = False
            Me._bsStaffPerson.DataSource = Nothing
            Me._bsStaffPerson = Nothing
        End If

        If Not _bsSpokenLanguage Is Nothing Then
            Me._bsSpokenLanguage.RaiseListChangedEvents = False
            Me._bsSpokenLanguage.DataSource = Nothing
            Me._bsSpokenLanguage = Nothing
        End If

        If Not _bsTemplate Is Nothing Then
            Me._bsTemplate.RaiseListChangedEvents = False
            Me._bsTemplate.DataSource = Nothing
            Me._bsTemplate = Nothing
        End If

        If Not _bsTemplateAppointments Is Nothing Then
            Me._bsTemplateAppointments.RaiseListChangedEvents = False
            Me._bsTemplateAppointments.DataSource = Nothing
            Me._bsTemplateAppointments = Nothing
        End If

        ' The extender is cleaned up before it is disposed, and the scheduler storage is released
        ' last.
        If Not Me.extBase Is Nothing Then
            Me.extBase.CleanUp()
            Me.extBase.Dispose()
            Me.extBase = Nothing
        End If

        If Not SchedulerStorage1 Is Nothing Then
            SchedulerStorage1.Dispose()
            SchedulerStorage1 = Nothing
        End If

    End Sub

    'set the layout for Resource Template Mode and Master Schedule mode respectively
    Private Sub SetTemplateModeAppearance()
        SetTemplateGroupboxAppearance()
        ' The open/closed/holiday group is only filled and enabled when there is a template to
        ' show.
        If _bsTemplate.Count <> 0 Then
            SetOpenClosedHolidayFromData()
            grpOpenCloseHolidy.Enabled = True
        Else
            grpOpenCloseHolidy.Enabled = False
        End If

        SetColumnGroupBoxAppearance()
        SetSchedulerVisibility()
    End Sub

    Private Sub SetMasterScheduleModeAppearance()
        SetOpenClosedHolidayFromData()
        SetTemplateGroupboxAppearance()
        SetResourceGroupBoxAppearance()

        SetSchedulerVisibility()

        ' Forces the grid to redraw its layout after the visibility and groups have changed.
        SchedulerControl.ActiveView.LayoutChanged()

        grpOpenCloseHolidy.Enabled = True
    End Sub

    Private Sub cboMode_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMode.SelectedValueChanged
        SetMode()
    End Sub

    ''' <summary>
    ''' Selects the mode from cboMode, where "MSCH" means master schedule and any other value means
    ''' template mode. It then rebinds data (except during startup) and rearranges the grid and the
    ''' controls for that mode inside one update.
    ''' </summary>
    Private Sub SetMode()
        If cboMode.SelectedValue IsNot Nothing Then
            _masterScheduleMode = cboMode.SelectedValue.ToString.IsEqual("MSCH")
        End If

        If Not _starting Then
            BindData()
        End If

        MyBase.SuspendLayout()
        SchedulerControl.BeginUpdate()

        SchedulerControl.DayView.ShowDayHeaders = _masterScheduleMode
        If _masterScheduleMode = True Then
            ' Master mode narrows the grid and moves it right to leave room for the date navigator
            ' and the copy group. Template mode uses almost the full width.
            SchedulerControl.Size = New Size(596, SchedulerControl.Size.Height)
            SchedulerControl.Location = New Point(188, SchedulerControl.Location.Y)
        Else
            SchedulerControl.Size = New Size(775, SchedulerControl.Size.Height)
            SchedulerControl.Location = New Point(3, SchedulerControl.Location.Y)
        End If
        DateNavigator1.Visible = _masterScheduleMode
        grpCopyThisDay.Visible = _masterScheduleMode
        btnTemplateDelete.Visible = Not _masterScheduleMode
        btnTemplateClear.Visible = Not _masterScheduleMode
        btnTemplateApply.Visible = _masterScheduleMode
        btnTemplateSaveas.Visible = Not _masterScheduleMode
        grpMasterSchedule.Visible = _masterScheduleMode

        If _masterScheduleMode Then
            ' Master days can run from today up to the fixed end date, and the view opens on a
            ' one-day interval starting now.
            SchedulerControl.LimitInterval = New TimeInterval(Now.Date, CDate("6/6/2079 11:59:59"))
            SchedulerControl.Start = Now
            Dim dateInterval As New TimeInterval(SchedulerControl.Start, TimeSpan.FromDays(1))
            Dim collection As New DevExpress.XtraScheduler.TimeIntervalCollection()
            collection.Add(dateInterval)
            SchedulerControl.ActiveView.SetVisibleIntervals(collection)

            SetMasterScheduleModeAppearance()

            If Not _starting Then
                _presenter.DisplayErrors(Nothing)
            End If
        Else
            ' Template mode confines the grid to 1/1/1900, the date that AddTemplateFrom gives
            ' every template's hours and slots.
            SchedulerControl.LimitInterval = New TimeInterval(CDate("1/1/1900"), CDate("1/1/1900 11:59:59"))
            ' With no templates, the message for error 5013 is shown and the visible interval is
            ' left as it was. Errors are cleared only when templates exist.
            If _bsTemplate.Count = 0 Then
                Dim errlist As New ClientList(Of cErrorMessage)
                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5013)
                errlist.Add(err)
                _presenter.DisplayErrors(errlist)
            Else
                SchedulerControl.Start = New DateTime(1900, 1, 1)
                Dim dateInterval As New TimeInterval(SchedulerControl.Start, TimeSpan.FromDays(1))
                Dim collection As New DevExpress.XtraScheduler.TimeIntervalCollection()
                collection.Add(dateInterval)
                SchedulerControl.ActiveView.SetVisibleIntervals(collection)
            End If

            SetTemplateModeAppearance()

            If _bsTemplate.Count <> 0 Then _presenter.DisplayErrors(Nothing)
        End If

        SchedulerControl.EndUpdate()
        MyBase.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Adds a record for the selected day to _bsMasterSchedule. Both date fields get the day's date
    ''' with no time. Unless the caller passes False, the new record becomes the current one.
    ''' </summary>
    Private Function CreateNewMasterScheduleRecord(Optional ByVal setCurrentRecToNewRec As Boolean = True) As cMasterSchedule
        Dim newRec As cMasterSchedule = _presenter.CreateNewMasterSchedule()
        newRec.MasterScheduleDt = GetSelectedDay.Date
        newRec.MasterScheduleDtDate = GetSelectedDay().Date
        _bsMasterSchedule.Add(newRec)
        If setCurrentRecToNewRec Then
            _currentMasterScheduleRecord = newRec
        End If
        Return newRec
    End Function

    Public Function GetMasterScheduleRecord() As cMasterSchedule
        If Not _currentMasterScheduleRecord Is Nothing Then
            Return _currentMasterScheduleRecord
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Walks _bsMasterSchedule from the first record and leaves its Position on the match, or on
    ''' the last record. The loop never tests the last record itself, so the check after it covers
    ''' that case. The binding source's Current therefore changes as a side effect of every lookup.
    ''' The result is Nothing when no record has that date or the list is empty.
    ''' </summary>
    Private Function GetMasterScheduleRecordForADay(ByVal d As DateTime) As cMasterSchedule
        Dim ms As cMasterSchedule = Nothing
        If Not _bsMasterSchedule Is Nothing AndAlso _bsMasterSchedule.Count <> 0 Then
            _bsMasterSchedule.MoveFirst()
            While _bsMasterSchedule.Position + 1 < _bsMasterSchedule.Count
                If CType(_bsMasterSchedule.Current, cMasterSchedule).MasterScheduleDtDate.Value = d.Date Then
                    Exit While
                End If
                _bsMasterSchedule.MoveNext()
            End While

            If _bsMasterSchedule.Current.MasterScheduleDtDate.Date = d.Date Then
                ms = CType(_bsMasterSchedule.Current, cMasterSchedule)
            End If
        End If
        Return ms
    End Function

    ''' <summary>
    ''' A day counts as open only when it has a record with neither a closed reason nor a holiday
    ''' name. A day with no record is closed.
    ''' </summary>
    Friend Overloads Function IsOpenOn(ByVal d As DateTime) As Boolean

        Dim openBol As Boolean = False

        Dim record As cMasterSchedule = GetMasterScheduleRecordForADay(d)

        If record Is Nothing OrElse Not String.IsNullOrEmpty(record.ClosedReason) OrElse Not String.IsNullOrEmpty(record.HolidayName) Then
            openBol = False
        Else
            openBol = True
        End If

        Return openBol

    End Function

    ''' <summary>
    ''' After confirmation, each visible day that has a record is emptied of columns and
    ''' appointments and marked with the closed reason "Cleared". Days with no record are left
    ''' alone. Days that hold real appointments are not changed, and each one is reported with error
    ''' 5021 and its date.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click

        Dim errorlist As New ClientList(Of cErrorMessage)
        Dim err As cErrorMessage
        Dim day As DateTime

        err = _presenter.ErrService.GetErrorMessage(5005)
        If MessageBox.Show(err.PublicErrorDc, "Confirm Clear", MessageBoxButtons.OKCancel, err.MessageboxIcon) = Windows.Forms.DialogResult.OK Then

            Dim hasAppts As Boolean = False
            For Each item As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals

                day = item.Start
                'set masterschedule close reason to Cleared
                Dim ms As cMasterSchedule = GetMasterScheduleRecordForADay(day)
                If Not ms Is Nothing Then
                    'is there appointment data on the date 
                    If AreRealApptsOnDay(day) Then
                        Dim errmessage As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                        errmessage.PublicErrorDc = String.Format(errmessage.PublicErrorDc, day.ToShortDateString())
                        errorlist.Add(errmessage)
                        hasAppts = True
                    Else
                        DeleteAppointmentsForADay(day)
                        DeleteMasterScheduleColumnsForADay(ms)
                        ms.ClosedReason = "Cleared"
                    End If
                End If
            Next

            ' When any day was refused, the collected errors are shown. Otherwise the status
            ' returns to Ready.
            If hasAppts Then
                _presenter.DisplayErrors(errorlist)
            Else
                _presenter.DisplayStatus("Ready")
            End If

            ' The day view, the column group and the status radios are refreshed from the changed
            ' records.
            ResetDaySelected(GetSelectedDay())
            SchedulerControl.Refresh()
            SetColumnGroupBoxAppearance()
            SetOpenClosedHolidayFromData()

            SchedulerControl.ActiveView.LayoutChanged()

        End If
    End Sub

    Private Sub SetTemplateGroupboxAppearance()
        grpTemplate.Enabled = _bsTemplate.Count <> 0
    End Sub

    ''' <summary>
    ''' Removes every column and appointment of the current template and leaves it closed with an
    ''' empty reason. The reason must then be filled in before the closed-reason check in Validated
    ''' passes.
    ''' </summary>
    Private Sub btnTemplateClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateClear.Click
        Dim template As cTemplateSchedule
        Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5012)
        If MessageBox.Show(err.PublicErrorDc, "Confirm Clear", MessageBoxButtons.OKCancel, err.MessageboxIcon) = Windows.Forms.DialogResult.OK Then

            template = CType(_bsTemplate.Current, cTemplateSchedule)

            DeleteTemplateColumnsAndAppointments(template)

            template.ClosedReason = ""
            rdbClosed.Checked = True

            SetOpenClosedHolidayGroupBoxAppearance()
            SetColumnGroupBoxAppearance()

            ' RefreshData makes the storage drop the deleted appointments from the grid.
            SchedulerStorage1.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' In template mode the chosen template is shown: its status, hours, columns and slots.
    ''' </summary>
    Private Sub _bsTemplate_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _bsTemplate.CurrentChanged
        ' _changingTemplates marks the rebind so that handlers raised during it can tell a
        ' template switch is in progress.
        If Not (_starting Or _masterScheduleMode) Then
            _changingTemplates = True
            BindTemplateAppointments()
            SchedulerStorage1.RefreshData()
            SetTemplateModeAppearance()
            _changingTemplates = False
        End If
    End Sub

    Private Sub btnSaveAsTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAsTemplate.Click
        Dim day As Date = GetSelectedDay().Date
        ' A day with no record is closed, as in the copy.
        Dim ms As cMasterSchedule = If(GetMasterScheduleRecordForADay(day), New cMasterSchedule With {.ClosedReason = "Closed"})
        ' The template takes the day's resource columns and only its slots, meaning appointments
        ' that are not real. A day with three appointments, one of them real, gives a template
        ' with two slots.
        AddTemplateFrom(ms, ms.cMasterScheduleColumnList.Select(Function(c) c.SR_ID), GetAppointmentsForADay(day).Cast(Of cAppointment).Where(Function(a) Not a.IsARealAppointment))
    End Sub

    ''' <summary>
    ''' Duplicates the current template under a new name, with its columns and slots.
    ''' </summary>
    Private Sub btnTemplateSaveas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateSaveas.Click
        Dim template As cTemplateSchedule = CType(_bsTemplate.Current, cTemplateSchedule)
        AddTemplateFrom(template, template.cTemplateScheduleColumnList.Select(Function(c) c.SR_ID), template.cTemplateAppointmentList)
    End Sub

    ''' <summary>
    ''' Asks for a name and adds a template, made current, with the status, hours, resource columns
    ''' and slots of the day or template model. Nothing is added when the name is cancelled.
    ''' </summary>
    Private Sub AddTemplateFrom(ByVal model As cScheduleDay, ByVal resourceIds As IEnumerable(Of Integer), ByVal slots As IEnumerable)
        Dim name As String = Nothing
        Using popup As New TemplateNamePopup
            popup.Owner = Me
            If popup.ShowDialog() = Windows.Forms.DialogResult.OK Then name = popup.templateName
        End Using
        ' A cancelled popup leaves name as Nothing, so nothing is created.
        If name Is Nothing Then Return

        Dim template As cTemplateSchedule = _presenter.CreateNewTemplateSchedule()
        template.Name = name
        ' Templates always sit on 1/1/1900. Hours of 8:00 to 17:00 on any model day become 8:00 to
        ' 17:00 on that date.
        CopyDay(model, template, CDate("1/1/1900"))
        For Each id As Integer In resourceIds
            Dim col As cTemplateScheduleColumn = _presenter.CreateNewTemplateScheduleColumn()
            col.SR_ID = id
            ' The new columns and slots point to template.Id, so the Id must already be set when
            ' CreateNewTemplateSchedule returns.
            col.TS_Id = template.Id
            template.cTemplateScheduleColumnList.Add(col)
        Next
        For Each slot As cScheduleSlot In slots
            Dim newSlot As cTemplateAppointment = _presenter.CreateNewTemplateAppointment()
            CopySlot(slot, newSlot, CDate("1/1/1900"))
            newSlot.TS_ID = template.Id
            template.cTemplateAppointmentList.Add(newSlot)
        Next
        ' Setting Position to the index returned by Add makes the new template current. This
        ' raises CurrentChanged, which binds and displays it.
        _bsTemplate.Position = _bsTemplate.Add(template)
        SetTemplateGroupboxAppearance()
    End Sub

    ''' <summary>
    ''' Gives every visible day the status, hours, columns and slots of the selected template, in
    ''' place of its own. A day holding real appointments is left as it is and reported (5021).
    ''' </summary>
    Private Sub btnTemplateApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateApply.Click
        Dim template As cTemplateSchedule = CType(_bsTemplate.Current, cTemplateSchedule)
        Dim errorlist As New ClientList(Of cErrorMessage)
        For Each item As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
            Dim day As DateTime = item.Start.Date
            If AreRealApptsOnDay(day) Then
                Dim err As cErrorMessage = _presenter.ErrService.GetErrorMessage(5021)
                err.PublicErrorDc = String.Format(err.PublicErrorDc, day.ToShortDateString())
                errorlist.Add(err)
                Continue For
            End If
            Dim ms As cMasterSchedule = GetMasterScheduleRecordForADay(day)
            ' A day with no record gets a new one. An existing record first loses its appointments
            ' and columns, so the template replaces the day's contents instead of adding to them.
            If ms Is Nothing Then
                ms = _presenter.CreateNewMasterSchedule()
                ms.MasterScheduleDt = day
                ms.MasterScheduleDtDate = day
                _bsMasterSchedule.Add(ms)
            Else
                DeleteAppointmentsForADay(day)
                DeleteMasterScheduleColumnsForADay(ms)
            End If
            CopyDay(template, ms, day)
            For Each templateCol As cTemplateScheduleColumn In template.cTemplateScheduleColumnList
                Dim col As cMasterScheduleColumn = _presenter.CreateNewMasterScheduleColumn()
                col.SR_ID = templateCol.SR_ID
                col.MS_Id = ms.Id
                ' The column caption is taken from the resource with the same SR_ID in the grid.
                col.DisplayText = GetResource(templateCol.SR_ID).Caption
                ms.cMasterScheduleColumnList.Add(col)
            Next
            For Each slot As cTemplateAppointment In template.cTemplateAppointmentList
                Dim appt As cAppointment = _presenter.CreateNewAppointment()
                CopySlot(slot, appt, day)
                _presenter.Data.cAppointmentList.Add(appt)
            Next
        Next

        ' The new appointments are added straight to the presenter's list, so the binding source
        ' and the storage must both be told to reread it.
        _bsAppointment.ResetBindings(False)
        SchedulerStorage1.RefreshData()
        ' The current record is looked up again because the selected day may now have a new
        ' record.
        _currentMasterScheduleRecord = GetMasterScheduleRecordForADay(GetSelectedDay())
        ResetDaySelected(GetSelectedDay())
        DateNavigator1.Refresh()
        _presenter.DisplayErrors(errorlist)
    End Sub

    ''' <summary>
    ''' Gives target the status of model and its hours on the day d.
    ''' </summary>
    Private Sub CopyDay(ByVal model As cScheduleDay, ByVal target As cScheduleDay, ByVal d As Date)
        target.ClosedReason = model.ClosedReason
        target.HolidayName = model.HolidayName
        target.OpenTimeDateTime = d.Date + model.OpenTimeDateTime.TimeOfDay
        target.CloseTimeDateTime = d.Date + model.CloseTimeDateTime.TimeOfDay
    End Sub

    ''' <summary>
    ''' Gives target the resource, types, subject and overbooking of model and its times on the day d.
    ''' </summary>
    Private Sub CopySlot(ByVal model As cScheduleSlot, ByVal target As cScheduleSlot, ByVal d As Date)
        target.Resource_ID = model.Resource_ID
        target.AppointmentTypeCd = model.AppointmentTypeCd
        target.WICAppointmentTypeCd = model.WICAppointmentTypeCd
        target.Subject = model.Subject
        target.OverBookAllowIn = model.OverBookAllowIn
        target.StartTimeDateTime = d.Date + model.StartTimeDateTime.TimeOfDay
        target.EndTimeDateTime = d.Date + model.EndTimeDateTime.TimeOfDay
    End Sub

    Private Sub btnTemplateDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateDelete.Click
        ' The current template is deleted through the presenter, and the binding source is then
        ' reset so the list reflects the deletion.
        _presenter.DeleteTemplateSchedule(CType(_bsTemplate.Current, cTemplateSchedule))
        ' The combo can drop its selection on a reset, and an emptied list raises no CurrentChanged.
        _bsTemplate.ResetBindings(False)
        cboTemplate.SelectedIndex = _bsTemplate.Position
        ' Calling the handler directly rebinds and redraws for whatever template is now current,
        ' or for an empty list.
        _bsTemplate_CurrentChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Reapplies the current mode, which rebinds the data and rebuilds the layout through SetMode.
    ''' </summary>
    Private Sub ButtonTemplateEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SetMode()
    End Sub

End Class
