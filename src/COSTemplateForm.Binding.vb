Imports System.Windows.Forms
Imports TALMEBEX.Infrastructure.Control
Imports DevExpress.XtraScheduler
Imports System.ComponentModel
Imports System.Drawing
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.XtraScheduler.Native
Imports DevExpress.Utils.Menu
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities

Partial Public Class COSTemplateForm
    Inherits BaseClass_Form
    Implements IMasterSchedule

#Region "Member Fields"

    Private _starting As Boolean = True
    Private _changingDates As Boolean = False

    Friend _masterScheduleMode As Boolean = True

    Private _changingTemplates As Boolean = False

    Private _lastDateSelected As DateTime = DateTime.Now

    '*******************************************************************************
    '* The selected resource in the column area; do not save anything unless this  *
    '* set? When a new or copy is being made the correct resource is set           *
    '*******************************************************************************
    Private _resourceNameRequired As Boolean = False

    Private _maintainResourcesOpened As Boolean = False

    Private WithEvents _bsMasterSchedule As New BindingSource
    Private WithEvents _bsAppointment As New BindingSource
    Private WithEvents _bsResource As New BindingSource
    Private WithEvents _bsTemplate As New BindingSource
    Private WithEvents _bsTemplateAppointments As New BindingSource
    Private WithEvents _bsAppointmentType As New BindingSource
    Private WithEvents _bsWICAppointmentType As New BindingSource
    Private WithEvents _bsStaffPerson As New BindingSource
    Private WithEvents _bsSpokenLanguage As New BindingSource

    '*******************************************************************************
    '* used to assign colors to the appointments                                   *
    '*******************************************************************************
    Private _colors(10) As Color
    ''' <summary>
    ''' Keys are appointment type LongDc texts and WIC AssignedCd codes; values are their colors.
    ''' </summary>
    Private _colorsHashTable As New Hashtable
    ''' <summary>
    ''' Index the color rotation returns to after index 9.
    ''' </summary>
    Private _colorRestart As Integer = 5

    Private skipUniqueResourceNameValidate As Boolean = False
    ''' <summary>
    ''' The date navigator's font for open days, made once and shared by every cell paint.
    ''' </summary>
    Private _openDayFont As Font
#End Region

    Public Sub New()

        _starting = True
        Cursor.Current = Cursors.WaitCursor

        InitializeComponent()
        ' Lets the form be placed inside another container instead of opening as its own window.
        TopLevel = False

        ' set up the scheduler
        SchedulerControl.Visible = False
        rdbClosed.Checked = True
        TimeEditOpen.Enabled = False
        TimeEditClose.Enabled = False
        ' Appointments with no resource are not shown in any column.
        SchedulerControl.OptionsView.ShowOnlyResourceAppointments = True
        SchedulerControl.ResourceNavigator.Visibility = ResourceNavigatorVisibility.Auto
        SchedulerControl.DayView.ShowWorkTimeOnly = False
        ' Appointments are drawn at their exact times, so a 20-minute appointment does not stretch
        ' to whole 15-minute cells.
        SchedulerControl.DayView.AppointmentDisplayOptions.SnapToCellsMode = AppointmentSnapToCellsMode.Never
        SchedulerControl.DayView.AppointmentDisplayOptions.StartTimeVisibility = AppointmentTimeVisibility.Never
        SchedulerControl.DayView.AppointmentDisplayOptions.EndTimeVisibility = AppointmentTimeVisibility.Never
        DateNavigator1.ShowTodayButton = False
        DateNavigator1.ShowWeekNumbers = False
        DateNavigator1.BoldAppointmentDates = False
        SchedulerControl.GroupType = SchedulerGroupType.Resource
        ' Only the last GroupType assignment takes effect, so the day view ends up grouped by
        ' date.
        SchedulerControl.GroupType = SchedulerGroupType.Date

        'validation does not work across grids
        SchedulerControl.DayView.ShowAllDayArea = False

        SchedulerControl.Views.DayView.NavigationButtonVisibility = NavigationButtonVisibility.Never

        'allow schedule in increments less than 30 minutes
        SchedulerControl.DayView.TimeRulers(0).ShowMinutes = True
        SchedulerControl.DayView.TimeRulers(0).ShowCurrentTime = False

        'allow 20 minute time interval
        SchedulerControl.DayView.TimeSlots.Add(New TimeSlot(New TimeSpan(0, 20, 0), "&20 minutes"))

        'allow a user to drag and drop appointments to a different resource
        SchedulerControl.OptionsCustomization.AllowAppointmentDragBetweenResources = UsedAppointmentType.Custom
        ' Custom makes the scheduler raise the matching Allow events, such as
        ' AllowAppointmentDelete below, so each operation is accepted or refused in code.
        SchedulerControl.OptionsCustomization.AllowAppointmentConflicts = AppointmentConflictsMode.Custom
        ' Lets one appointment be linked to more than one resource column.
        SchedulerStorage1.Appointments.ResourceSharing = True
        ' Appointment text cannot be typed directly in the grid.
        SchedulerControl.OptionsCustomization.AllowInplaceEditor = UsedAppointmentType.None


        SchedulerControl.OptionsCustomization.AllowAppointmentCopy = UsedAppointmentType.Custom
        SchedulerControl.OptionsCustomization.AllowAppointmentDrag = UsedAppointmentType.Custom
        SchedulerControl.OptionsCustomization.AllowAppointmentDelete = UsedAppointmentType.Custom

        Dim headerfont As New System.Drawing.Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold)
        SchedulerControl.DayView.Appearance.TimeRuler.Font = headerfont
        SchedulerControl.DayView.Appearance.TimeRuler.ForeColor = Color.Black
        SchedulerControl.DayView.Appearance.ResourceHeaderCaption.Font = headerfont
        ' Rows are 15 minutes by default; the 20-minute slot added above is offered as an
        ' alternative scale.
        SchedulerControl.DayView.TimeScale = New System.TimeSpan(0, 15, 0)

        'disable other views
        SchedulerControl.TimelineView.Enabled = False
        SchedulerControl.WeekView.Enabled = False
        SchedulerControl.WorkWeekView.Enabled = False
        SchedulerControl.MonthView.Enabled = False

        ' appointment labels
        SchedulerControl.Storage.Appointments.Statuses.Clear()
        ' A single white status, so every appointment is drawn with the same status strip.
        SchedulerControl.Storage.Appointments.Statuses.Add(Color.White, "", "")


        'set to load weekends
        SchedulerControl.BeginUpdate()
        SchedulerControl.WorkDays.Clear()
        ' Every day counts as a work day so weekend days load and display like weekdays.
        SchedulerControl.WorkDays.Add(WeekDays.EveryDay)
        SchedulerControl.EndUpdate()

        ' Labels are rebuilt from the appointment type codes in BindData.
        SchedulerStorage1.Appointments.Labels.Clear()

        'set up appointment label colors
        _colors(0) = Color.PaleGreen
        _colors(1) = Color.Pink
        _colors(2) = Color.BurlyWood
        _colors(3) = Color.PaleTurquoise
        _colors(4) = Color.LightSteelBlue
        _colors(5) = Color.PeachPuff
        _colors(6) = Color.Wheat
        _colors(7) = Color.Khaki
        _colors(8) = Color.Linen
        _colors(9) = Color.Thistle

        'hide some of the controls in the schedule
        SetCopyMode()
        SetMode()

        HeaderText = "Master Schedule/Template"
        ' Days cannot be copied into the past.
        DateEditCopyStart.Properties.MinValue = Now.Date
        ' Day and month are both 6, so this string parses to the same date under month-first or
        ' day-first cultures.
        DateEditCopyStart.Properties.MaxValue = "6/6/2079 11:59:59"
        DateEditCopyEnd.Properties.MinValue = Now.Date
        DateEditCopyEnd.Properties.MaxValue = "6/6/2079 11:59:59"
        ' Scheduler navigation is limited to today onward, in line with past days left blank in
        ' the date navigator.
        SchedulerControl.LimitInterval = New DevExpress.XtraScheduler.TimeInterval(Now.Date(), "6/6/2079 11:59:59")


    End Sub


    ''' <summary>
    ''' Initialize the form's data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BindData() Implements IMasterSchedule.BindData


        ' Setting DataSource on the combo boxes raises SelectedValueChanged; while this flag is
        ' set the clinic handler ignores those events.
        _starting = True

        _presenter.DisplayStatus("Binding Data...")
        Cursor.Current = Cursors.WaitCursor

        SchedulerControl.BeginUpdate()
        SchedulerStorage1.BeginUpdate()

        'set the appointment state labels
        SchedulerStorage1.Appointments.Labels.Clear()
        Dim apptType As cCode
        ' BindData runs again on every clinic change; without clearing, the Add calls below would
        ' meet keys from the previous run and throw.
        _colorsHashTable.Clear()
        ' Restarting at 5 on every bind gives each type the same color after a clinic change, as
        ' long as the code lists come back in the same order.
        _nextColor = _colorRestart
        For Each apptType In _presenter.DataApptTypeCd.cCodeList
            Dim apptColor As Color = Nothing
            Select Case apptType.LongDc
                Case "WIC Appointment"
                    apptColor = Color.PaleTurquoise
                Case "Nutrition Education Class"
                    apptColor = Color.PaleGreen
                Case "Non-WIC Appointment"
                    apptColor = Color.Pink
                Case "Personal Appointment"
                    apptColor = Color.BurlyWood
                Case Else
                    apptColor = _colors(_nextColor)
                    _nextColor = _nextColor + 1
                    ' Generated colors cycle through indexes 5 to 9 only; for example the sixth
                    ' unnamed type wraps from Thistle back to PeachPuff. Indexes 0 to 4 stay for
                    ' the named types and the CERT and RCRT codes.
                    If _nextColor > 9 Then
                        _nextColor = _colorRestart
                    End If
            End Select

            ' Hashtable.Add throws on an existing key, so every appointment type's LongDc must be
            ' unique; this table is keyed by display text, not by code.
            _colorsHashTable.Add(apptType.LongDc, apptColor)

            SchedulerStorage1.Appointments.Labels.Add(apptColor, apptType.LongDc, apptType.LongDc)
        Next

        'move the intelligent types into the color hashtable--even though they are duplicates with the 

        'schedule appointment types, this will make coding easier in the appointment painting
        'in the most cases, they have the same color except for the certification and recert periods
        Dim wicApptType As cCode
        For Each wicApptType In _presenter.DataWICApptTypeCd.cCodeList
            If wicApptType.AssignedCd <> "" Then
                If wicApptType.AssignedCd = "CERT" Then
                    ' CERT and RCRT always get these fixed colors and are added without a
                    ' ContainsKey check, so either code appearing twice, or matching an
                    ' appointment type's LongDc, makes Add throw.
                    _colorsHashTable.Add(wicApptType.AssignedCd, Color.PaleTurquoise)
                ElseIf wicApptType.AssignedCd = "RCRT" Then
                    _colorsHashTable.Add(wicApptType.AssignedCd, Color.LightSteelBlue)
                Else
                    ' Any other code that already has an entry, such as one equal to an
                    ' appointment type's LongDc, keeps that color and does not advance the
                    ' rotation.
                    If Not _colorsHashTable.ContainsKey(wicApptType.AssignedCd) Then
                        _colorsHashTable.Add(wicApptType.AssignedCd, _colors(_nextColor))
                        _nextColor = _nextColor + 1
                        If _nextColor > 9 Then
                            _nextColor = _colorRestart
                        End If
                    End If
                End If
            End If
        Next

        ' Without data the binding sources keep whatever lists they held before.
        If _presenter.Data IsNot Nothing Then

            ' assign cMasterScheduleList
            _presenter.Data.cMasterScheduleList.SortList("SortField", ListSortDirection.Descending)

            _bsMasterSchedule.DataSource = _presenter.Data.cMasterScheduleList

            ' assign appointment list containing new and cancelled appointments
            _bsAppointment.DataSource = _presenter.Data.cAppointmentList

            ' assign cScheduleResourceList
            _bsResource.DataSource = _presenter.Data.cScheduleResourceList

            ' bind up the template data
            _bsTemplate.DataSource = _presenter.TemplateData.cTemplateScheduleList

        End If

        'bind up the lookup types
        _bsAppointmentType.DataSource = _presenter.DataApptTypeCd.cCodeList
        _bsWICAppointmentType.DataSource = _presenter.DataWICApptTypeCd.cCodeList
        _bsStaffPerson.DataSource = _presenter.StaffPerson
        _bsSpokenLanguage.DataSource = _presenter.SpokenLanguageCd.cCodeList

        'bind up the lacd
        cboLAClinic.DataSource = _presenter.ClinicCodes
        cboLAClinic.DisplayMember = "Name"
        cboLAClinic.ValueMember = "ID"

        ' set up resource storage mapping
        SchedulerStorage1.Resources.Mappings.Id = "Resource_Id"
        SchedulerStorage1.Resources.Mappings.Caption = "DisplayText"

        'bind up the resource selector
        cboResource.DisplayMember = "DisplayText"
        cboResource.ValueMember = "Resource_Id"
        cboResource.DataSource = _bsResource

        ' append mappings
        With SchedulerStorage1.Appointments.Mappings
            .ResourceId = "Resource_ID"
            .Start = "StartTimeDateTime"
            .End = "EndTimeDateTime"
            .Subject = "Subject"
            .Label = "AppointmentTypeCd"
            .Status = "AppointmentStatusCd"

        End With

        'add custom fields, cleared first because this method runs more than once
        SchedulerStorage1.Appointments.CustomFieldMappings.Clear()
        SchedulerStorage1.Appointments.CustomFieldMappings.Add(New AppointmentCustomFieldMapping("WICAppointmentTypeCd", "WICAppointmentTypeCd"))
        ' The first name is the key used to read the field from an appointment; the second is the
        ' property on the bound item.
        SchedulerStorage1.Appointments.CustomFieldMappings.Add(New AppointmentCustomFieldMapping("AllowOverbooks", "OverBookAllowIn"))

        'set up the options grid with the selected resource's information
        txtResourceName.DataBindings.Clear()
        ' Edits here change DisplayText on the current resource, which is also its column caption
        ' in the scheduler.
        txtResourceName.DataBindings.Add("Text", _bsResource, "DisplayText")

        'bind the resource selector
        cboResourceSelector.DisplayMember = "DisplayText"
        ' The value is the display text, so picking in this combo locates a resource by name
        ' rather than by Resource_Id.
        cboResourceSelector.ValueMember = "DisplayText"
        cboResourceSelector.DataSource = _bsResource

        ' Adding a second binding to the same property throws, so each DataBindings list is
        ' cleared first because this method runs more than once.
        cboIntelligentType.DataBindings.Clear()
        cboIntelligentType.DisplayMember = "LongDc"
        cboIntelligentType.ValueMember = "AssignedCd"
        cboIntelligentType.DataSource = _presenter.DataWICApptTypeCodesWithSpace.cCodeList
        ' Changing this combo writes AppointmentTypeCd on whichever resource row is current in
        ' _bsResource.
        cboIntelligentType.DataBindings.Add("SelectedValue", _bsResource, "AppointmentTypeCd")

        cboLanguage.DataBindings.Clear()
        cboLanguage.DisplayMember = "LongDc"
        cboLanguage.ValueMember = "AssignedCd"
        cboLanguage.DataSource = _bsSpokenLanguage
        cboLanguage.DataBindings.Add("SelectedValue", _bsResource, "SpokenLanguageCd")

        cboStaffPerson.DataBindings.Clear()
        cboStaffPerson.DisplayMember = "FirstLastName"
        cboStaffPerson.ValueMember = "ID"
        cboStaffPerson.DataSource = _bsStaffPerson
        cboStaffPerson.DataBindings.Add("SelectedValue", _bsResource, "StfP_ID")

        'cboMode
        cboMode.DisplayMember = "LongDc"
        cboMode.ValueMember = "AssignedCd"
        cboMode.DataSource = _presenter.ScheduleModeCd.cCodeList

        'bind the template selectors
        cboTemplate.DisplayMember = "Name"
        cboTemplate.ValueMember = "Id"
        cboTemplate.DataSource = _bsTemplate

        ' connect scheduler storage to the resource data source
        SchedulerStorage1.Resources.DataSource = _bsResource

        'show the data
        If _masterScheduleMode Then

            ' connect scheduler storage to the appointment data source
            SchedulerStorage1.Appointments.DataSource = _bsAppointment
            SchedulerControl.GoToToday()

        Else
            'show the template
            BindTemplateAppointments()
        End If

        SchedulerStorage1.EndUpdate()
        _starting = False

        DateNavigator1.DateTime = _lastDateSelected
        ' Set after GoToToday so a rebind returns to the last chosen date instead of today;
        ' _lastDateSelected starts as the moment the form was created.
        SchedulerControl.Start = _lastDateSelected
        SetResourceGroupBoxAppearance()
        SetTemplateGroupboxAppearance()
        SchedulerControl.EndUpdate()
        Cursor.Current = Cursors.Default

        _presenter.DisplayStatus("Ready")

    End Sub

    ''' <summary>
    ''' Binds the scheduler to the slots of the template current in _bsTemplate; with no template
    ''' it shows none.
    ''' </summary>
    Private Sub BindTemplateAppointments()
        Dim template As cTemplateSchedule = CType(_bsTemplate.Current, cTemplateSchedule)
        _bsTemplateAppointments.DataSource = If(template Is Nothing, New ClientList(Of cTemplateAppointment), template.cTemplateAppointmentList)
        SchedulerStorage1.Appointments.DataSource = _bsTemplateAppointments
    End Sub

    Private Sub cboLAClinic_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLAClinic.SelectedValueChanged

        If _starting Then
            Return
        End If

        If CType(cboLAClinic.SelectedValue, Guid) <> _presenter.SelectedClinicId Then

            '*******************************************************************************
            '* Set the changing dates flag so that it does not fire setmaster schedule     *
            '* values.  Also do not check whether we really want to type the date become  *
            '* the set master schedule check, because we are already on the master        *
            '* schedule form                                                               *
            '*******************************************************************************
            _changingDates = True

            Dim shouldChangeDates As Boolean = False
            '*******************************************************************************
            '* check for changes, also, the master schedule should be saved first          *
            '*******************************************************************************
            If _presenter.ManualChangeCheck Then
                '*******************************************************************************
                '* Prompt the user for whether they want to save their changes                 *
                '*******************************************************************************
                Dim result As DialogResult
                Dim errorMessage As cErrorMessage
                errorMessage = _presenter.ErrService.GetErrorMessage(5014)

                result = MessageBox.Show(errorMessage.PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, errorMessage.MessageboxIcon)

                Select Case result
                    Case System.Windows.Forms.DialogResult.Yes
                        'Save
                        Try
                            shouldChangeDates = _presenter.SaveFromView()
                        Catch ex As Exception
                            ' A save that throws keeps the old clinic, as a refused one does.
                            cboLAClinic.SelectedValue = _presenter.SelectedClinicId
                            _changingDates = False
                            Throw
                        End Try


                    Case System.Windows.Forms.DialogResult.Cancel
                        'do not save and do not change the dates
                        shouldChangeDates = False

                    Case System.Windows.Forms.DialogResult.No
                        'Do not save, but change the date
                        shouldChangeDates = True

                End Select

            Else
                'no changes--no need to save--ok to change date
                shouldChangeDates = True

            End If

            If shouldChangeDates Then
                Try

                    SchedulerControl.Visible = False
                    SuspendLayout()
                    SchedulerControl.BeginUpdate()

                    _presenter.SelectedClinicId = CType(cboLAClinic.SelectedValue, Guid)

                    BindData()
                    ' Moving the scheduler to the day in BindData cleared the flag.
                    _changingDates = True
                    UpdateTimeRulerInterval()
                    'collapse the resource so everything is hidden
                    SchedulerControl.Visible = False

                    _presenter.DisplayStatus("Refreshing screen...")
                    Cursor.Current = Cursors.WaitCursor
                    SchedulerStorage1.RefreshData()

                    SchedulerControl.RefreshData()

                    If _masterScheduleMode Then
                        'set the current master schedule record
                        _currentMasterScheduleRecord = GetMasterScheduleRecordForADay(GetSelectedDay())

                        SetMasterScheduleModeAppearance()
                    Else
                        'template mode
                        BindTemplateAppointments()
                        SetTemplateModeAppearance()
                    End If

                    Cursor.Current = Cursors.Default
                    _presenter.DisplayStatus("Ready")

                    ResumeLayout()
                    SchedulerControl.EndUpdate()

                    'the scheduler is collapsed, so do not bother showing it
                    SetSchedulerVisibility()

                Catch ex As Exception
                    Throw
                Finally
                    ' In Finally so the flag is cleared even when rebinding throws; otherwise
                    ' later date changes would keep being treated as part of this clinic switch.
                    _changingDates = False
                    _presenter.DisplayErrors(Nothing)


                End Try

            Else
                ' Putting the old clinic back raises SelectedValueChanged again, but the ids then
                ' match and the handler does nothing.
                cboLAClinic.SelectedValue = _presenter.SelectedClinicId
                _changingDates = False
            End If

        End If

    End Sub

    '******************************************************************************
    '* Reset the errors to clear the red dot indicating required data is missing  *
    '******************************************************************************
    Private Sub DateNavigator1_EditDateModified(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateNavigator1.EditDateModified
        _presenter.DisplayErrors(Nothing)
    End Sub

    Private Sub DateNavigator1_CustomDrawDayNumberCell(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Calendar.CustomDrawDayNumberCellEventArgs) Handles DateNavigator1.CustomDrawDayNumberCell
        ' Setting Handled without drawing anything leaves the cells for past days blank.
        If e.Date < Now.Date Then
            'disable past dates
            e.Handled = True
        Else
            ' Days IsOpenOn reports as open are drawn bold black; other future days are red.
            If IsOpenOn(e.Date) Then
                e.Style.ForeColor = Color.Black
                If _openDayFont Is Nothing Then _openDayFont = New Font(e.Style.Font.FontFamily, e.Style.Font.Size, FontStyle.Bold)
                e.Style.Font = _openDayFont
            Else
                e.Style.ForeColor = Color.Red
            End If
        End If

    End Sub


#Region "Right Click Delete"
    Private Sub SchedulerControl_AllowAppointmentDelete(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentOperationEventArgs) Handles SchedulerControl.AllowAppointmentDelete

        'ALL DELETES ARE BY CODE

        If _masterScheduleMode Then
            ' for real appointments the delete should only be allowed for new appointments
            e.Allow = Not CType(e.Appointment.GetSourceObject(SchedulerStorage1), cAppointment).IsARealAppointment()


            'display error message
            If Not e.Allow Then
                Dim errors As New ClientList(Of cErrorMessage)
                Dim oneError As cErrorMessage
                oneError = _presenter.ErrService.GetErrorMessage(5019)
                errors.Add(oneError)
                _presenter.DisplayErrors(errors)
            End If

        Else
            'delete all templates
            'true by default
        End If

    End Sub

    Private Sub OnPreparePopupMenu(ByVal sender As Object, ByVal e As PreparePopupMenuEventArgs) Handles SchedulerControl.PreparePopupMenu

        Dim id As DevExpress.XtraScheduler.SchedulerMenuItemId = e.Menu.Id

        If id = DevExpress.XtraScheduler.SchedulerMenuItemId.AppointmentMenu _
            Or id = DevExpress.XtraScheduler.SchedulerMenuItemId.SelectedAppointmentsMenu Then
            'do not allow actions from this menu
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.OpenAppointment)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.DeleteAppointment)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.DeleteSeries)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.EditSeries)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.ChangeAppointmentLabel)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.ShowTimeAs)

        ElseIf id = DevExpress.XtraScheduler.SchedulerMenuItemId.DefaultMenu Then

            'remove default menu items
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.NewAllDayEvent)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.NewRecurringAppointment)
            e.Menu.EnableMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.NewAppointment)
            e.Menu.RemoveMenuItem(DevExpress.XtraScheduler.SchedulerMenuItemId.NewEvent)
            If SchedulerControl.SelectedAppointments.Count <> 0 Then

                ' Only the first selected appointment is carried in Tag, so this Delete targets
                ' that one even when several are selected.
                Dim item As New DXMenuItem("Delete", New EventHandler(AddressOf DeleteAppointmentWithCheck))
                item.Tag = SchedulerControl.SelectedAppointments(0)
                e.Menu.Items.Add(item)
            End If

        ElseIf id = DevExpress.XtraScheduler.SchedulerMenuItemId.GotoMenu Then
            'only allow normal time view
        Else
            ' do not show the other menu

        End If

    End Sub
#End Region

    Private Sub ResetDaySelected(ByVal d As DateTime)

        SchedulerControl.Start = d

        ' One day from the chosen start, so the day view shows exactly that day.
        Dim daySelectedInterval As New DevExpress.XtraScheduler.TimeInterval(SchedulerControl.Start, TimeSpan.FromDays(1))
        Dim visibleIntervals As New DevExpress.XtraScheduler.TimeIntervalCollection
        visibleIntervals.Add(daySelectedInterval)
        SchedulerControl.ActiveView.SetVisibleIntervals(visibleIntervals)
        grpCopyThisDay.Enabled = True

        ' A resource column can be edited once a day is chosen.
        grpColumn.Enabled = True
        SetOpenClosedHolidayFromData()
        SetColumnGroupBoxAppearance()
        'if an item is selected then there is a resource selected
        SetSchedulerVisibility()

    End Sub

End Class
