' Edits one scheduler appointment slot through an AppointmentSlotFormController that holds the
' pending values. The constructor sets up the editors and then calls UpdateForm, which copies the
' controller's values into them. The change handlers push user edits back into the controller and
' re-run the checks, which report problems through the parent presenter's DisplayErrors. The OK
' click runs every check, then fills the controller and calls ApplyChanges. The suspendUpdateCount
' counter is the shared state: code that fills editors raises it, and handlers stay passive while
' it is above zero.
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.WICAppointmentDetails.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>
''' Any failed check sets DialogResult to Abort, and the FormClosing handler cancels the close on
''' Abort, so the dialog stays open with the error shown.
''' </summary>
Public Class OpenAppointmentSlot
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The scheduler whose storage supplies the appointment labels used by UpdateForm and the label
    ''' editor.
    ''' </summary>
    Private control As DevExpress.XtraScheduler.SchedulerControl
    Private apt As DevExpress.XtraScheduler.Appointment
    Dim openRecurrenceForm As Boolean = False
    ''' <summary>
    ''' Nesting depth of SuspendUpdate calls. Zero means editor changes come from the user, so
    ''' handlers may write to the controller and validate.
    ''' </summary>
    Private suspendUpdateCount As Integer
    ''' <summary>
    ''' Holds the pending appointment values. Editors are filled from it and edits are written back
    ''' to it, and nothing reaches the appointment until ApplyChanges or DeleteAppointment.
    ''' </summary>
    Dim controller As AppointmentSlotFormController
    ''' <summary>
    ''' Supplies master-schedule mode, open-day checks, resource lookup and the scheduler storage
    ''' used to find the source appointment.
    ''' </summary>
    Dim _parent As COSTemplateForm
    ''' <summary>
    ''' Source of the error service and the DisplayErrors call that every check reports through.
    ''' DisplayErrors(Nothing) clears the display.
    ''' </summary>
    Dim _parentPresenter As MasterSchedulePresenter

    Public Sub New(ByVal control As DevExpress.XtraScheduler.SchedulerControl, ByVal apt As DevExpress.XtraScheduler.Appointment, ByVal WICApptTypeCds As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType, ByVal parent As COSTemplateForm)

        ' AllDay is cleared before the controller is built, so the controller starts from a timed
        ' appointment with real start and end times.
        apt.AllDay = False
        controller = New AppointmentSlotFormController(control, apt)
        Me.apt = apt
        Me.control = control
        _parent = parent
        ' The parent's presenter must already be set. Otherwise every later error report fails on
        ' a Nothing reference.
        _parentPresenter = parent._presenter

        ' Suspending keeps change events raised by InitializeComponent and the lookup setup from
        ' writing half-built values into the controller or running validation.
        SuspendUpdate()
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            LookUpEditWICApptTypeCd.Properties.DataSource = WICApptTypeCds.cCodeList
            ' The code list stores AssignedCd as the value but shows only the LongDc column,
            ' without header or footer.
            LookUpEditWICApptTypeCd.Properties.ValueMember = "AssignedCd"
            LookUpEditWICApptTypeCd.Properties.DisplayMember = "LongDc"
            ' UpdateForm later replaces this value with the controller's WICAppointmentTypeCd.
            LookUpEditWICApptTypeCd.EditValue = "LongDc"
            LookUpEditWICApptTypeCd.Properties.Columns.Clear()
            LookUpEditWICApptTypeCd.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("LongDc"))
            LookUpEditWICApptTypeCd.Properties.ShowHeader = False
            LookUpEditWICApptTypeCd.Properties.ShowFooter = False
            'This used to make sure there is no value clinics that are not using WIC Appts Type field.
            LookUpEditWICApptTypeCd.Properties.NullText = ""
            ' Outside master-schedule mode the slot keeps its date. The date editor is disabled,
            ' and its text is hidden by matching the foreground to the background.
            If Not parent._masterScheduleMode Then
                dtStart.Enabled = False
                dtStart.ForeColor = dtStart.BackColor
                lblDate.Enabled = False
            End If
            ' Label id 0 is the appointment label, so it starts with overbooking allowed.
            ' UpdateForm then copies this into the checkbox.
            If Me.apt.LabelId = 0 Then '  Appointment
                controller.AllowOverbooks = True
            End If
            ' The calendar cannot go before today. DrawItem also leaves past days unpainted.
            dtStart.Properties.MinValue = Now.Date
            dtStart.Properties.MaxValue = "6/6/2079 11:59:59"
        Finally
            ' Resuming in Finally returns the counter to zero even if setup throws, so the
            ' handlers are not left disabled for good.
            ResumeUpdate()
        End Try
        ' UpdateForm runs after the resume and does its own suspend and resume, which lets its
        ' closing UpdateIntervalControls call take effect.
        UpdateForm()
    End Sub

#Region " Infrastructure "

    ''' <summary>
    ''' UpdateForm indexes this storage's Labels collection by the controller's LabelId.
    ''' </summary>
    Protected ReadOnly Property Appointments() As DevExpress.XtraScheduler.AppointmentStorage
        Get
            Return control.Storage.Appointments
        End Get
    End Property

    Protected ReadOnly Property IsUpdateSuspended() As Boolean
        Get
            Return suspendUpdateCount > 0
        End Get
    End Property

    ''' <summary>
    ''' Calls must be paired with ResumeUpdate in a Try/Finally, as every caller here does. An
    ''' unpaired call leaves every handler silent.
    ''' </summary>
    Protected Sub SuspendUpdate()
        suspendUpdateCount += 1
    End Sub

    Protected Sub ResumeUpdate()
        ' The guard keeps the count from going negative, so an extra resume leaves it at zero.
        If suspendUpdateCount > 0 Then
            suspendUpdateCount -= 1
        End If
    End Sub

#End Region

    'When OK Button is clicked, changes of AppointmentStoreage will be saved and new row wil be added to the Appointment table.
    Private Sub SimpleButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonOK.Click
        ' The checks run in order, and the first failure stops the save. Each failing check shows
        ' its own message, and Abort keeps the dialog open.
        If Not IsResourcesValid() Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
            Return
        End If
        If Not IsDayValid() Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
            Return
        End If
        If Not IsIntervalValid() Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
            Return
        End If
        If Not IsSubjectEntered() Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
            Return
        End If


        ' Subject and label go to the controller first, so the LabelId tested next reflects the
        ' label chosen in the editor rather than the original one.
        controller.Subject = txtSubject.Text
        controller.SetLabel(AppointmentLabelEditApptType.Label)


        If controller.LabelId = 0 Then
            ' An appointment-label slot needs a WIC appointment type. The message for code 9001 is
            ' filled with the field name.
            If LookUpEditWICApptTypeCd.EditValue Is Nothing OrElse LookUpEditWICApptTypeCd.EditValue.Trim = "" Then
                Dim ErrorCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(9001)
                tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "WIC Appt Type")
                ErrorCol.Add(tempError)
                _parentPresenter.DisplayErrors(ErrorCol)
                DialogResult = System.Windows.Forms.DialogResult.Abort
                Return
            End If
        End If
        ' The checkbox value replaces the default set in the constructor.
        controller.AllowOverbooks = cbxAllowOverbooks.Checked
        ' Setting controller properties
        controller.StatusId = 0 'This is used in the Schedule Status field.
        ' Start and end take the date from dtStart and the time of day from each time editor. A
        ' date D with a start of 09:30 and an end of 10:00 gives D 09:30 to D 10:00.
        controller.Start = dtStart.DateTime.Date + timeStart.Time.TimeOfDay
        controller.End = dtStart.DateTime.Date + timeEnd.Time.TimeOfDay
        ' End of Setting controller properties
        If Not controller.IsConflictResolved() Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
            Return
        End If
        controller.WICAppointmentTypeCd = LookUpEditWICApptTypeCd.EditValue
        controller.ResourceIds.Clear()
        controller.ResourceIds.AddRange(AppointmentResourcesEdit1.ResourceIds)

        ' Only this call writes the collected controller values to the appointment.
        controller.ApplyChanges()

    End Sub

    ''' <summary>
    ''' Updating the Open Appointment Slot form with appointments from Appointment table.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateForm()
        ' Suspending stops the editors being filled below from firing handlers that would write
        ' the same values back or show errors.
        SuspendUpdate()
        Try
            ' The label is looked up by index, so LabelId must be a valid position in the
            ' storage's Labels collection.
            AppointmentLabelEditApptType.Label = Appointments.Labels(controller.LabelId)
            dtStart.DateTime = controller.StartDate
            ' The time editors need a DateTime, so each TimeSpan is added to Date.MinValue. A
            ' StartTime of 09:30 becomes 09:30 on that base day.
            timeStart.Time = Date.MinValue.AddTicks(controller.StartTime.Ticks)
            timeEnd.Time = Date.MinValue.AddTicks(controller.EndTime.Ticks)
            AppointmentLabelEditApptType.Storage = control.Storage
            cbxAllowOverbooks.Checked = controller.AllowOverbooks
            LookUpEditWICApptTypeCd.EditValue = controller.WICAppointmentTypeCd

            AppointmentResourcesEdit1.SchedulerControl = control
            AppointmentResourcesEdit1.ResourceIds.Clear()
            AppointmentResourcesEdit1.ResourceIds.AddRange(controller.ResourceIds)
            txtSubject.Text = controller.Subject
            ' An empty controller subject is replaced by one built from the label and WIC type, so
            ' the caption never starts blank when a default can be made.
            If String.IsNullOrEmpty(txtSubject.Text) Then
                CreateSubjectText()
            End If
            Me.Text = txtSubject.Text

            If _parent._masterScheduleMode Then
                ' In master-schedule mode the source cAppointment is found through the parent's
                ' storage. If it is a real appointment, the whole form is locked and both OK and
                ' Delete are disabled.
                Dim SourceAppt As cAppointment = apt.GetSourceObject(_parent.SchedulerStorage1)
                If Not SourceAppt Is Nothing Then
                    If SourceAppt.IsARealAppointment Then 'Making controls read only when the appointment is real.
                        Dim tempErrCol As New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                        Dim tempError As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(5019)
                        tempErrCol.Add(tempError)
                        _parentPresenter.DisplayErrors(tempErrCol)
                        SimpleButtonDelete.Enabled = False
                        SimpleButtonOK.Enabled = False
                        txtSubject.Properties.ReadOnly = True
                        dtStart.Properties.ReadOnly = True
                        ' Clearing the buttons removes the drop-down, so the calendar cannot be
                        ' opened either.
                        dtStart.Properties.Buttons.Clear()
                        timeEnd.Properties.ReadOnly = True
                        timeStart.Properties.ReadOnly = True
                        cbxAllowOverbooks.Enabled = False
                        AppointmentResourcesEdit1.Properties.ReadOnly = True
                        AppointmentLabelEditApptType.Properties.ReadOnly = True
                        LookUpEditWICApptTypeCd.Properties.ReadOnly = True
                    End If
                End If
            End If
        Finally
            ResumeUpdate()
        End Try
        ' This call must come after ResumeUpdate. UpdateIntervalControls does nothing while
        ' updates are suspended.
        UpdateIntervalControls()
    End Sub

    ''' <summary>
    ''' Updating the Resources.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AppointmentResourcesEdit1_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppointmentResourcesEdit1.EditValueChanged
        ' Only user edits are copied into the controller and checked, not the refill done by
        ' UpdateForm.
        If suspendUpdateCount = 0 Then
            controller.ResourceIds.Clear()
            controller.ResourceIds.AddRange(AppointmentResourcesEdit1.ResourceIds)

            Dim apptTypeMismatchReported As Boolean = False
            ' A single EmptyResource entry means no resource is selected. One resource failing the
            ' type check is enough.
            If Not (controller.ResourceIds.Count = 1 And controller.ResourceIds(0).GetType.Name = "EmptyResource") Then
                For Each ResourceId As Integer In controller.ResourceIds
                    If _parentPresenter.CheckApptTypeAgainstColApptType(apt, ResourceId) Then
                        apptTypeMismatchReported = True
                    End If
                Next
            End If
            If Not apptTypeMismatchReported Then
                _parentPresenter.DisplayErrors(Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the controller's date and times back into the editors. Running suspended keeps their
    ''' change handlers from re-entering and writing the values back.
    ''' </summary>
    Public Sub UpdateIntervalControls()
        If Not IsUpdateSuspended Then
            SuspendUpdate()
            Try
                dtStart.EditValue = controller.StartDate
                timeStart.EditValue = controller.StartTime
                timeEnd.EditValue = controller.EndTime
            Finally
                ResumeUpdate()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' If Open...Start Date is earlier than today's date, it's going to be marked as Read-Only.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dtStart_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Calendar.CustomDrawDayNumberCellEventArgs) Handles dtStart.DrawItem
        ' Setting Handled tells the calendar the cell is drawn, so past days get no default
        ' painting. Days the parent is closed are drawn red.
        If e.Date < Now.Date Then 'Disabling all dates in the past.
            e.Handled = True
        ElseIf _parent.IsOpenOn(e.Date) Then
            e.Style.ForeColor = Color.Black
        Else
            e.Style.ForeColor = Color.Red
        End If
    End Sub

    Private Sub dtStart_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtStart.EditValueChanged
        If Not IsUpdateSuspended Then
            ' IsDayValid checks the parent's open days only in master-schedule mode.
            If IsDayValid() Then
                Dim dayOpen As Boolean = True
                Dim ResourceName As String = String.Empty
                ' Stops at the first resource that is closed on the chosen day, and its caption
                ' goes into the error. A single EmptyResource entry means no resource is selected.
                If Not (AppointmentResourcesEdit1.ResourceIds.Count = 1 And AppointmentResourcesEdit1.ResourceIds(0).GetType.Name = "EmptyResource") Then
                    For Each ResourceId As Integer In Me.AppointmentResourcesEdit1.ResourceIds
                        Dim res As DevExpress.XtraScheduler.Resource = _parent.GetResource(ResourceId)
                        If Not _parentPresenter.IsResourceOpenOnDay(res, dtStart.DateTime.Date) Then 'Checking if the location is open.
                            dayOpen = False
                            ResourceName = res.Caption
                            Exit For
                        End If
                    Next
                End If
                ' The controller takes the new date only if every selected resource is open that
                ' day.
                If dayOpen Then
                    controller.StartDate = dtStart.DateTime
                Else
                    Dim ErrorCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                    Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(70021)
                    tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, ResourceName, dtStart.DateTime.ToShortDateString)
                    ErrorCol.Add(tempError)
                    _parentPresenter.DisplayErrors(ErrorCol)
                End If
            End If
        End If
        UpdateIntervalControls()
    End Sub
    Public Function IsResourcesValid() As Boolean
        Dim result As Boolean = True
        ' A single EmptyResource entry means nothing is selected. Any real selection, one or
        ' several, passes.
        If controller.ResourceIds.Count = 1 And controller.ResourceIds(0).GetType.Name = "EmptyResource" Then
            Dim ErrorCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
            Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(9057)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "Resource", "Appointment")
            ErrorCol.Add(tempError)
            _parentPresenter.DisplayErrors(ErrorCol)
            result = False
        End If
        Return result
    End Function
    Private Function IsDayValid() As Boolean
        Dim result As Boolean = False
        ' Outside master-schedule mode any day passes and the error display is left alone. In that
        ' mode a passing day clears all shown errors.
        If _parent.MasterScheduleMode Then
            If _parent.IsOpenOn(dtStart.DateTime) Then
                _parentPresenter.DisplayErrors(Nothing)
                result = True
            Else
                Dim ErrorCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                Dim cError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(5015)
                cError.PublicErrorDc = String.Format(cError.PublicErrorDc, dtStart.DateTime.ToShortDateString)
                ErrorCol.Add(cError)
                _parentPresenter.DisplayErrors(ErrorCol)
                result = False
            End If
        Else
            result = True
        End If
        Return result
    End Function
    Public Function IsIntervalValid() As Boolean
        ' Both ends are built from the date editor plus each time editor's time of day, matching
        ' how the OK click builds Start and End.
        Dim start As Date = dtStart.DateTime.AddTicks(timeStart.Time.TimeOfDay.Ticks)
        Dim [end] As Date = dtStart.DateTime.AddTicks(timeEnd.Time.TimeOfDay.Ticks)

        Dim ErrCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        Dim ErrFound As Boolean = False
        Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage

        ' All three checks run and every failure is collected, so several messages can show at
        ' once. Me.Owner must be the COSTemplateForm whose open and close editors bound the day.
        If [end].TimeOfDay > CType(Me.Owner, COSTemplateForm).TimeEditClose.Time.TimeOfDay Then
            tempError = _parentPresenter.ErrService.GetErrorMessage(9008)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "Appointment End Time", "the Day's Close Time")
            ErrCol.Add(tempError)
            ErrFound = True
        End If

        ' With open 08:00 and close 17:00, a start of 07:30 and an end of 07:00 give two messages:
        ' start before open, and end before start.
        If start.TimeOfDay < CType(Me.Owner, COSTemplateForm).TimeEditOpen.Time.TimeOfDay Then
            tempError = _parentPresenter.ErrService.GetErrorMessage(9007)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "Appointment Start Time", "the Day's Open Time")
            ErrCol.Add(tempError)
            ErrFound = True
        End If

        ' The test is strict, so an end equal to the start passes as a zero-length slot.
        If [end] < start Then
            tempError = _parentPresenter.ErrService.GetErrorMessage(9022)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "End Time", "Start Time")
            ErrCol.Add(tempError)
            ErrFound = True
        End If

        If ErrFound Then
            _parentPresenter.DisplayErrors(ErrCol)
        Else
            ' A passing interval clears the display, including messages shown earlier by other
            ' checks.
            _parentPresenter.DisplayErrors(Nothing)
        End If

        Return Not ErrFound
    End Function
    Private Function IsSubjectEntered() As Boolean
        Dim result As Boolean = True
        Dim errors As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        ' A subject of only spaces counts as missing. Success does not clear the display.
        If String.IsNullOrEmpty(txtSubject.Text.Trim()) Then
            Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(9001)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "Subject")
            errors.Add(tempError)
            _parentPresenter.DisplayErrors(errors)
            result = False
        End If
        Return result
    End Function
    Private Sub timeStart_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timeStart.EditValueChanged
        If Not IsUpdateSuspended Then
            ' The controller keeps the duration, so the end follows the new start.
            controller.StartTime = timeStart.Time.TimeOfDay
            UpdateIntervalControls()
            ' Validation runs after the editors are refreshed from the controller, so it checks
            ' the adjusted end.
            IsIntervalValid()
        End If
        ' The duration text is updated even while suspended, so it follows programmatic changes to
        ' the start time too.
        SetApptDurationText()
    End Sub
    Private Sub timeEnd_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timeEnd.EditValueChanged
        If Not IsUpdateSuspended Then
            ' A valid end goes to the controller, so later refreshes of the editors keep it.
            If IsIntervalValid() Then controller.End = controller.StartDate + timeEnd.Time.TimeOfDay
            SetApptDurationText()
        End If
    End Sub

    'This Sub is used to display the appointment duration next to the End Time
    Private Sub SetApptDurationText()
        ' Abs makes the order of the two times irrelevant. Times of 09:00 and 09:45 give 45
        ' minutes.
        Dim diffInMinutes As Integer = System.Math.Abs(DateDiff(DateInterval.Minute, timeEnd.Time, timeStart.Time))
        LblControlApptDuration.Text = diffInMinutes.ToString + " minutes"
    End Sub

    Private Sub UpdateAppointmentStatus()
    End Sub

    Private Sub AppointmentLabelEditApptType_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AppointmentLabelEditApptType.EditValueChanged
        ' Only a WIC Appointment label forces overbooking on and locks the checkbox. Every other
        ' caption, Nutrition Education Class included, leaves it editable.
        Select Case AppointmentLabelEditApptType.Label.MenuCaption
            Case "WIC Appointment"
                cbxAllowOverbooks.Checked = True
                cbxAllowOverbooks.Enabled = False
            Case "Nutrition Education Class"
                cbxAllowOverbooks.Enabled = True
            Case Else
                cbxAllowOverbooks.Enabled = True
        End Select

        ' The WIC type lookup is enabled only for WIC appointments. Its label gets an asterisk and
        ' red text to mark it required.
        If Me.AppointmentLabelEditApptType.Label.MenuCaption = "WIC Appointment" Then
            Me.LookUpEditWICApptTypeCd.Enabled = True
            lblWICApptType.Text = "*WIC Appt Type"
            lblWICApptType.ForeColor = Color.Red
        Else
            Me.LookUpEditWICApptTypeCd.Enabled = False
            lblWICApptType.Text = "WIC Appt Type"
            lblWICApptType.ForeColor = SystemColors.ControlText
        End If
        ' The subject is regenerated only on user changes, so a stored subject loaded by
        ' UpdateForm is kept.
        If suspendUpdateCount = 0 Then
            CreateSubjectText()

        End If
        Me.Text = txtSubject.Text
        If Not IsUpdateSuspended Then
            ' This calls the form's own Validate, which reports the first failing check.
            Me.Validate()
        End If
    End Sub

    Private Sub LookUpEditWICApptTypeCd_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookUpEditWICApptTypeCd.EditValueChanged
        'Will update the text for the subject
        If suspendUpdateCount = 0 Then
            CreateSubjectText()
            Me.Text = txtSubject.Text
            ' The first duration entry matching both the chosen code and the selected clinic sets
            ' the end to start plus its expected minutes. A 09:00 start with 30 gives 09:30. With
            ' no match, the end is unchanged.
            For Each existApDuration As cAppointmentDuration In _parentPresenter.AppointmentDurations.cAppointmentDurationList
                If existApDuration.AppointmentTypeCd = Me.LookUpEditWICApptTypeCd.EditValue And existApDuration.Cln_ID = _parentPresenter.SelectedClinicId Then
                    controller.End = controller.Start.AddMinutes(existApDuration.ExpectedDurationCd())
                    UpdateIntervalControls()
                    Exit For
                End If
            Next
            SetApptDurationText()
            If Not IsUpdateSuspended Then
                Me.Validate()
            End If
        End If
    End Sub
    Private Sub CreateSubjectText()
        Select Case Me.AppointmentLabelEditApptType.Label.MenuCaption
            Case "WIC Appointment"
                ' With no WIC type chosen, the subject is left as it is.
                If Me.LookUpEditWICApptTypeCd.EditValue Is Nothing Then
                    Return
                End If
                Dim WICApptType As String = String.Empty
                ' The slot name is the ShortName of the clinic's duration entry with the same
                ' code, compared after trimming. A ShortName of X gives "Open X Slot".
                For Each existApDuration As cAppointmentDuration In _parentPresenter.AppointmentDurations.cAppointmentDurationList
                    If existApDuration.Cln_ID = _parentPresenter.SelectedClinicId AndAlso existApDuration.AppointmentTypeCd.Trim = Me.LookUpEditWICApptTypeCd.EditValue.ToString.Trim Then
                        WICApptType = existApDuration.ShortName.Trim
                        Exit For
                    End If
                Next
                Me.txtSubject.Text = "Open " & WICApptType & " Slot"
            Case "Nutrition Education Class"
                Me.txtSubject.Text = "Open " & Me.AppointmentLabelEditApptType.Label.MenuCaption & " Slot"
            Case Else
                ' Any other label uses its display name as the subject.
                Me.txtSubject.Text = Me.AppointmentLabelEditApptType.Label.DisplayName
        End Select
    End Sub

    Private Sub OpenAppointmentSlot_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim err As Boolean = False
        ' Only Abort cancels the close. OK, Cancel and every other result let the form close.
        If Me.DialogResult <> DialogResult.OK Then
            If Me.DialogResult = DialogResult.Abort Then
                err = True
            End If
        End If
        e.Cancel = err
    End Sub

    Private Sub SimpleButtonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleButtonDelete.Click
        ' In master-schedule mode only slots whose source is not a real appointment are deleted. A
        ' real one is refused with a message and Abort keeps the dialog open, and a missing source
        ' deletes nothing.
        If _parent._masterScheduleMode Then
            Dim myAppointment As cAppointment = apt.GetSourceObject(_parent.SchedulerStorage1)
            If Not myAppointment Is Nothing Then
                If Not myAppointment.IsARealAppointment Then
                    controller.DeleteAppointment()
                Else
                    Dim tempErrCol As New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                    Dim tempError As ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(5019)
                    tempErrCol.Add(tempError)
                    _parentPresenter.DisplayErrors(tempErrCol)
                    DialogResult = System.Windows.Forms.DialogResult.Abort
                    Return
                End If
            End If
        Else
            controller.DeleteAppointment()
        End If
    End Sub

    Private Sub txtSubject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubject.TextChanged
        If Not IsUpdateSuspended Then
            Me.Validate()
        End If
    End Sub
    ''' <summary>
    ''' A missing subject stops here, and its message stays shown.
    ''' </summary>
    Private Sub Validate()
        If Not IsSubjectEntered() Then
            Return
        End If
        ' The display is cleared first. The AndAlso chain then stops at the first failing check,
        ' which shows its own message.
        _parentPresenter.DisplayErrors(Nothing)
        ' The WIC type message appears only when every other check passes, the label editor's text
        ' is WIC Appointment, and no type code is chosen.
        If IsResourcesValid() AndAlso IsDayValid() AndAlso IsIntervalValid() AndAlso AppointmentLabelEditApptType.Text = "WIC Appointment" _
                 AndAlso (Me.LookUpEditWICApptTypeCd.EditValue Is Nothing OrElse Me.LookUpEditWICApptTypeCd.EditValue.Trim = "") Then
            Dim ErrorCol As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
            Dim tempError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = _parentPresenter.ErrService.GetErrorMessage(9001)
            tempError.PublicErrorDc = String.Format(tempError.PublicErrorDc, "WIC Appt Type")
            ErrorCol.Add(tempError)
            _parentPresenter.DisplayErrors(ErrorCol)
        End If
    End Sub
    Private Sub lblDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDate.Click
    End Sub
    Private Sub OpenAppointmentSlot_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus starts in the subject box so the user can type a subject straight away.
        txtSubject.Focus()
    End Sub
End Class
