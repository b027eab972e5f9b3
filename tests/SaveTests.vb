Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SystemAdmin.Scheduler
Imports Xunit

''' <summary>Loading a clinic, switching clinic, saving from the shell, the change check and closing.</summary>
Public Class SaveTests
    Inherits ScreenTest

    ''' <summary>
    ''' The three test days are computed from today, starting two days ahead and running on
    ''' consecutive days. Being Shared ReadOnly, they are fixed once for the whole test class, so
    ''' every test uses the same future dates.
    ''' </summary>
    Private Shared ReadOnly DayA As Date = Date.Today.AddDays(2)
    Private Shared ReadOnly DayB As Date = DayA.AddDays(1)
    Private Shared ReadOnly DayC As Date = DayA.AddDays(2)
    ''' <summary>
    ''' This id is stamped onto the update history as the last modifier, to play another session's
    ''' save that the signed-in user has not loaded.
    ''' </summary>
    Private Shared ReadOnly OtherStaff As Guid = Guid.Parse("e99f8c00-50fe-4bda-a9a1-4210ed203502")

    ''' <summary>
    ''' Reads the master schedule straight from the service rather than from the presenter, so it
    ''' shows only what was persisted. Sorting the dates lets tests compare whole arrays in order,
    ''' and .Value fails on any stored row without a date.
    ''' </summary>
    Private Function StoredDays(clinic As Guid) As Date()
        Return Proxy.GetSchedulerMasterScheduleByClinicID(clinic).MasterScheduleList.Select(Function(m) m.MasterScheduleDt.Value).OrderBy(Function(d) d).ToArray()
    End Function

    ''' <summary>Picks the day and marks it open: a new day record.</summary>
    Private Shared Sub OpenADay(screen As COSTemplateForm, d As Date)
        ' Picking one day and clicking Open creates a day record the presenter did not load. The
        ' tests rely on this to make the screen report unsaved changes.
        Pick(screen, d)
        screen.rdbOpen.PerformClick()
    End Sub

    <Fact>
    Public Sub OpeningLoadsTheClinicsDataThroughTheServices()
        ' Seeds one resource, an open day with a column for resource 1, and a template before the
        ' screen opens, so everything asserted below must have come back through the service
        ' calls.
        SaveMasterSchedule({Seed.Resource("Room 1")}, {Seed.OpenDay(DayA, 8, 17, 1)})
        SaveTemplates(Seed.Template("Morning", 8, 12, 1))
        Ui.Run(Sub()
                   Dim p = OpenScreen()._presenter
                   ' With the default security service two clinics are offered, and the home
                   ' clinic is selected when the screen opens.
                   Assert.Equal({"Eastside Clinic", "Riverside Clinic"}, p.ClinicCodes.Select(Function(c) c.Name))
                   Assert.Equal(Seed.HomeClinic, p.SelectedClinicId)
                   Assert.Equal(DayA, p.Data.cMasterScheduleList.Single().MasterScheduleDtDate.Value)
                   Assert.Equal("Room 1", p.Data.cScheduleResourceList.Single().DisplayText)
                   Assert.Equal("Morning", p.TemplateData.cTemplateScheduleList.Single().Name)
                   ' The with-space list holds one entry more than the full list (7 + 1 = 8), and
                   ' the next assert shows it is a leading blank code. The active-only list keeps
                   ' 5 of the 7.
                   Assert.Equal({7, 5, 8}, {p.DataWICApptTypeCd, p.DataWICApptTypeCdActiveOnly, p.DataWICApptTypeCodesWithSpace}.Select(Function(c) c.cCodeList.Count))
                   Assert.Equal("", p.DataWICApptTypeCodesWithSpace.cCodeList(0).AssignedCd)
                   Assert.Equal("WIC Appointment", p.DataApptTypeCd.cCodeList(0).LongDc)
                   ' The spoken-language list also begins with a blank code ahead of the real
                   ' languages.
                   Assert.Equal({"", "ENG", "SPA", "VIE", "CHI", "SOM"}, p.SpokenLanguageCd.cCodeList.Select(Function(c) c.AssignedCd))
                   Assert.Equal({"MSCH", "TMPL"}, p.ScheduleModeCd.cCodeList.Select(Function(c) c.AssignedCd))
                   ' The staff list starts with a placeholder entry before the three staff names.
                   Assert.Equal({"Selection", "Ana Torres", "Ben Okafor", "Carla Nguyen"}, p.StaffPerson.Select(Function(s) s.FirstLastName))
                   Assert.Equal(9, p.AppointmentDurations.cAppointmentDurationList.Count)
                   Assert.Equal(Guid.Parse("69d69149-302d-4a29-8b83-210c55d49715"), p.UserID)
               End Sub)
    End Sub

    ''' <summary>The signed-in user's execute level, whatever the unit and view.</summary>
    Private Class UserLevel
        Implements ISecurityService
        ''' <summary>
        ''' Set for each case before the screen opens. GetExecutePermissionLevel returns it whatever
        ''' unit or view is asked for.
        ''' </summary>
        Public Level As Level

        ''' <summary>
        ''' Throws rather than returning a default, so any call made while the screen loads shows up
        ''' as an error instead of passing silently.
        ''' </summary>
        Public Function GetUnitPermission(unitCd As String, viewName As String, Optional laid As Guid = Nothing, Optional clinicId As Guid = Nothing) As IUnitAccess Implements ISecurityService.GetUnitPermission
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' The clinic list the screen offers depends only on this value in the next test.
        ''' </summary>
        Public Function GetExecutePermissionLevel(unitCd As String, viewName As String) As Level Implements ISecurityService.GetExecutePermissionLevel
            Return Level
        End Function
    End Class

    <Fact>
    Public Sub TheClinicsOfferedFollowTheUsersExecuteLevel()
        Ui.Run(Sub()
                   ' Three cases: Self offers the home clinic alone, State offers all three
                   ' clinics, and None offers an empty list.
                   For Each offered In {New With {.Level = Level.Self, .Names = {"Eastside Clinic"}},
                                        New With {.Level = Level.State, .Names = {"Eastside Clinic", "Riverside Clinic", "Hillcrest Clinic"}},
                                        New With {.Level = Level.None, .Names = New String() {}}}
                       ' Registered before each OpenScreen, so the screen reads this case's level
                       ' when it fills its clinic combo.
                       Window.RootWorkItem.Services.Add(Of ISecurityService)(New UserLevel With {.Level = offered.Level})
                       Dim screen = OpenScreen()
                       Assert.Equal(offered.Names, screen.cboLAClinic.Items.Cast(Of Object)().Select(Function(c) screen.cboLAClinic.GetItemText(c)))
                       ' Removing the screen from the workspace lets the next OpenScreen find
                       ' exactly one form with Single().
                       Window.MainWorkspace.Controls.Remove(screen)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub SwitchingClinicShowsItsScheduleAndKeepsEachClinicApart()
        SaveMasterSchedule({Seed.Resource("Room 1")}, {Seed.OpenDay(DayA, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(DayA)
                   ' Nothing has changed yet, so setting the combo switches clinic without a save
                   ' prompt and loads the second clinic's empty schedule.
                   screen.cboLAClinic.SelectedValue = Seed.SecondClinic
                   Assert.Equal(Seed.SecondClinic, screen._presenter.SelectedClinicId)
                   Assert.Empty(screen._presenter.Data.cMasterScheduleList)
                   Assert.Equal(TimeSpan.FromMinutes(20), Scheduler(screen).DayView.TimeScale)
                   OpenADay(screen, DayB)
                   ' The save goes to the selected clinic, so DayB is stored under the second
                   ' clinic only.
                   ClickMenu("&File", "&Save")
                   screen.cboLAClinic.SelectedValue = Seed.HomeClinic
                   Assert.Equal({DayA}, screen._presenter.Data.cMasterScheduleList.Select(Function(m) m.MasterScheduleDtDate.Value))
                   Assert.Equal({DayA}, StoredDays(Seed.HomeClinic))
                   Assert.Equal({DayB}, StoredDays(Seed.SecondClinic))
                   ' After switching clinics twice, the storage still has two custom field
                   ' mappings, so reloading does not add them again.
                   Assert.Equal(2, screen.SchedulerStorage1.Appointments.CustomFieldMappings.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub SwitchingClinicWithChangesAsksToSaveThemFirst()
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   OpenADay(screen, DayA)
                   ' Arranges the answer to the next message box and captures its text and caption
                   ' for the asserts after the switch.
                   Dim cancelled = Ui.AnswerMessageBox(DialogResult.Cancel)
                   screen.cboLAClinic.SelectedValue = Seed.SecondClinic
                   Assert.Equal(("Do you want to save your changes before switching to another clinic?", "Save Confirmation"), (cancelled.Text, cancelled.Caption))
                   ' Cancel leaves both the combo and the presenter on the home clinic.
                   Assert.Equal(Seed.HomeClinic, screen.cboLAClinic.SelectedValue)
                   Assert.Equal(Seed.HomeClinic, screen._presenter.SelectedClinicId)
                   ' With the service removed, answering Yes makes the save throw. The exception
                   ' comes out of the combo assignment and the clinic stays as it was.
                   screen._presenter.SystemAdminSchedulerProxyService = Nothing
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   Assert.Throws(Of NullReferenceException)(Sub() screen.cboLAClinic.SelectedValue = Seed.SecondClinic)
                   screen._presenter.SystemAdminSchedulerProxyService = Proxy
                   Assert.Equal(Seed.HomeClinic, screen.cboLAClinic.SelectedValue)
                   ' The unsaved DayA record survives the failed save, and clicking Closed on it
                   ' fills in the default closure reason.
                   screen.rdbClosed.PerformClick()
                   Assert.Equal("Multi-Day closure", Day(screen, DayA).ClosedReason)

                   ' Answering No switches without saving, so DayA is never stored for the home
                   ' clinic.
                   Ui.AnswerMessageBox(DialogResult.No)
                   screen.cboLAClinic.SelectedValue = Seed.SecondClinic
                   Assert.Equal(Seed.SecondClinic, screen._presenter.SelectedClinicId)
                   Assert.Empty(StoredDays(Seed.HomeClinic))

                   screen.cboLAClinic.SelectedValue = Seed.HomeClinic
                   OpenADay(screen, DayB)
                   ' Only DayB is saved for home: the DayA change was dropped by the earlier No,
                   ' and the second clinic stays empty.
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   screen.cboLAClinic.SelectedValue = Seed.SecondClinic
                   Assert.Equal(Seed.SecondClinic, screen._presenter.SelectedClinicId)
                   Assert.Equal({DayB}, StoredDays(Seed.HomeClinic))
                   Assert.Empty(StoredDays(Seed.SecondClinic))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveFromTheShellSendsNewChangedAndDeletedRows()
        ' DayA and DayC are seeded open with a column each, and DayA also has one 30-minute slot
        ' at 9 o'clock, so the save has rows to delete and change.
        SaveMasterSchedule({Seed.Resource("Room 1")}, {Seed.OpenDay(DayA, 8, 17, 1), Seed.OpenDay(DayC, 9, 16, 1)}, {Seed.Slot(DayA.AddHours(9), 30, 1)})
        SaveTemplates(Seed.Template("Morning", 8, 12, 1))
        Ui.Run(Sub()
                   Dim screen = OpenOn(DayA)
                   ' Clear asks for confirmation first; OK lets it go ahead on the picked DayA.
                   Ui.AnswerMessageBox(DialogResult.OK)
                   screen.btnClear.PerformClick()
                   OpenADay(screen, DayB)
                   Pick(screen, DayC)
                   screen.rdbClosed.PerformClick()
                   screen.txtClosedReason.Text = "Staff training"
                   ' In template mode the next Closed click and reason apply to the template, not
                   ' to DayC. DayC keeps "Staff training".
                   screen.cboMode.SelectedValue = "TMPL"
                   screen.rdbClosed.PerformClick()
                   screen.txtClosedReason.Text = "Inventory"

                   ClickMenu("&File", "&Save")

                   Dim stored = Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic)
                   Assert.Equal({DayA, DayB, DayC}, StoredDays(Seed.HomeClinic))
                   ' In date order: DayA carries "Cleared" from Clear, the new open DayB has an
                   ' empty reason, and DayC keeps its closure reason.
                   Assert.Equal({"Cleared", "", "Staff training"}, stored.MasterScheduleList.OrderBy(Function(m) m.MasterScheduleDt).Select(Function(m) m.ClosedReason))
                   ' No stored day keeps a column: Clear and the closure removed the seeded ones,
                   ' and DayB never had any.
                   Assert.All(stored.MasterScheduleList, Sub(m) Assert.Empty(m.MasterScheduleColumnList))
                   Assert.Empty(stored.AppointmentList)
                   Dim template = Proxy.GetSchedulerTemplatesByClinicID(Seed.HomeClinic).TemplateScheduleList.Single()
                   Assert.Equal("Inventory", template.ClosedReason)
                   Assert.Empty(template.TemplateScheduleColumnList)
                   Dim p = screen._presenter
                   ' After the save the presenter holds the same three days, the closure reason
                   ' and the template change as the service.
                   Assert.Equal(3, p.Data.cMasterScheduleList.Count)
                   Assert.Equal("Staff training", Day(screen, DayC).ClosedReason)
                   Assert.Empty(p.Data.cAppointmentList)
                   Assert.Equal("Inventory", p.TemplateData.cTemplateScheduleList.Single().ClosedReason)
                   Assert.Equal("Ready", Window.StatusLabel.Text)
                   ' No changes remain after the save, so closing the shell raises no prompt and
                   ' disposes the window.
                   Window.Close()
                   Assert.True(Window.IsDisposed)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveIsRefusedWhenAnotherSessionSavedFirst()
        SaveMasterSchedule({Seed.Resource("Room 1")}, {Seed.OpenDay(DayA, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   ' Plays another session: its current data is taken, the history is stamped with
                   ' OtherStaff, DayC replaces the days, and the result is saved ahead of this
                   ' screen.
                   Dim other = Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic)
                   other.MasterScheduleUpdateHistoryList(0).ModifyStfpID = OtherStaff
                   other.MasterScheduleList = {Seed.OpenDay(DayC, 8, 17)}
                   Proxy.SaveMasterScheduleByClinicID(Seed.HomeClinic, other)
                   Pick(screen, DayA)
                   screen.rdbClosed.PerformClick()
                   screen.txtClosedReason.Text = "Flood"
                   Dim refused = Ui.AnswerMessageBox(DialogResult.OK)
                   ClickMenu("&File", "&Save")
                   Assert.Equal("Save Error", refused.Caption)
                   Assert.StartsWith("The master schedule was not saved because Ben Okafor saved changes to it after you loaded it.", refused.Text)
                   ' The refused save leaves DayA without a closure reason in the service.
                   Assert.Null(Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).MasterScheduleList.Single(Function(m) m.MasterScheduleDt = DayA).ClosedReason)
                   ' After the refusal the screen shows DayA open with no reason, and DayC from
                   ' the other session now appears in its data.
                   Assert.True(screen.rdbOpen.Checked)
                   Assert.Equal("", screen.txtClosedReason.Text)
                   Assert.NotNull(Day(screen, DayC))

                   ' A service call that fails keeps the changes for the next save.
                   screen._presenter.SystemAdminSchedulerProxyService = Nothing
                   screen.rdbClosed.PerformClick()
                   screen.txtClosedReason.Text = "Flood"
                   Assert.Throws(Of NullReferenceException)(Sub() ClickMenu("&File", "&Save"))
                   ' The failed call leaves the change check true, so the change is still pending
                   ' for the next save.
                   Assert.True(screen._presenter.ManualChangeCheck())
                   Assert.NotNull(Day(screen, DayC))
                   screen._presenter.SystemAdminSchedulerProxyService = Proxy
                   ' The second save is accepted, and DayA's new closure reason reaches the
                   ' service.
                   ClickMenu("&File", "&Save")
                   Assert.Equal("Flood", Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).MasterScheduleList.Single(Function(m) m.MasterScheduleDt = DayA).ClosedReason)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheChangeCheckFindsAChangeInEachListItWalks()
        ' The template and the master schedule each get a column and a slot, so every list the
        ' changes below touch has a first element.
        Dim template = Seed.Template("Morning", 8, 12, 1)
        Seed.TemplateSlot(template, 9, 30, 1)
        SaveMasterSchedule({Seed.Resource("Room 1")}, {Seed.OpenDay(DayA, 8, 17, 1)}, {Seed.Slot(DayA.AddHours(9), 30, 1)})
        SaveTemplates(template)
        Ui.Run(Sub()
                   Dim p = OpenScreen()._presenter
                   ' Each entry changes one list: it adds a row to a deleted list, edits a field
                   ' of an existing row, or adds a new row.
                   Dim changes As New List(Of Action) From {
                       Sub() p.Data.cAppointmentDeletedList.Add(p.Data.cAppointmentList(0)),
                       Sub() p.Data.cMasterScheduleDeletedList.Add(p.Data.cMasterScheduleList(0)),
                       Sub() p.Data.cScheduleResourceDeletedList.Add(p.Data.cScheduleResourceList(0)),
                       Sub() p.TemplateData.cTemplateScheduleDeletedList.Add(p.TemplateData.cTemplateScheduleList(0)),
                       Sub() p.TemplateData.cTemplateScheduleList(0).Name = "Early",
                       Sub() p.TemplateData.cTemplateScheduleList.Add(p.CreateNewTemplateSchedule()),
                       Sub() p.TemplateData.cTemplateScheduleList(0).cTemplateAppointmentDeletedList.Add(p.TemplateData.cTemplateScheduleList(0).cTemplateAppointmentList(0)),
                       Sub() p.TemplateData.cTemplateScheduleList(0).cTemplateScheduleColumnDeletedList.Add(p.TemplateData.cTemplateScheduleList(0).cTemplateScheduleColumnList(0)),
                       Sub() p.TemplateData.cTemplateScheduleList(0).cTemplateScheduleColumnList(0).SR_ID = 2,
                       Sub() p.TemplateData.cTemplateScheduleList(0).cTemplateAppointmentList(0).Subject = "Walk-in",
                       Sub() p.Data.cMasterScheduleList(0).ClosedReason = "Staff training",
                       Sub() p.Data.cMasterScheduleList.Add(p.CreateNewMasterSchedule()),
                       Sub() p.Data.cMasterScheduleList(0).cMasterScheduleColumnDeletedList.Add(p.Data.cMasterScheduleList(0).cMasterScheduleColumnList(0)),
                       Sub() p.Data.cMasterScheduleList(0).cMasterScheduleColumnList(0).SR_ID = 2,
                       Sub() p.Data.cAppointmentList(0).Subject = "Walk-in",
                       Sub() p.Data.cScheduleResourceList(0).DisplayText = "Room 9"}
                   For Each change In changes
                       ' Assigning the clinic again returns the presenter to an unchanged state;
                       ' the next assert checks the previous change is gone before the next one is
                       ' made.
                       p.SelectedClinicId = Seed.HomeClinic
                       Assert.False(p.ManualChangeCheck())
                       change()
                       ' The failure message carries the change's index, so a miss points to the
                       ' list entry that was not detected.
                       Assert.True(p.ManualChangeCheck(), "change " & changes.IndexOf(change))
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheShellAsksToSaveTheChanges()
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   OpenADay(screen, DayA)
                   ' Cancel on the closing prompt keeps the shell visible, the screen in the
                   ' workspace, and nothing stored.
                   Dim cancelled = Ui.AnswerMessageBox(DialogResult.Cancel)
                   Window.Close()
                   Assert.Equal(("Do you want to save your changes before closing?", "Save Confirmation"), (cancelled.Text, cancelled.Caption))
                   Assert.True(Window.Visible)
                   Assert.Contains(screen, Window.MainWorkspace.Controls.Cast(Of Control)())
                   Assert.Empty(StoredDays(Seed.HomeClinic))

                   ' Yes saves DayA first and then lets the shell close.
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   Window.Close()
                   Assert.True(Window.IsDisposed)
                   Assert.Equal({DayA}, StoredDays(Seed.HomeClinic))
               End Sub)
    End Sub

    <Fact>
    Public Sub FileCloseAsksToSaveAndClosesTheScreenAlone()
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   ' The screen is hosted borderless inside the shell's workspace, not as a
                   ' separate window.
                   Assert.Equal(FormBorderStyle.None, screen.FormBorderStyle)
                   OpenADay(screen, DayA)
                   Dim cancelled = Ui.AnswerMessageBox(DialogResult.Cancel)
                   ClickMenu("&File", "&Close")
                   Assert.Equal("Do you want to save your changes before closing?", cancelled.Text)
                   Assert.Contains(screen, Window.MainWorkspace.Controls.Cast(Of Control)())
                   ' No closes the screen without saving and leaves the shell open with an empty
                   ' workspace.
                   Ui.AnswerMessageBox(DialogResult.No)
                   ClickMenu("&File", "&Close")
                   Assert.Empty(Window.MainWorkspace.Controls)
                   Assert.True(Window.Visible)
                   ' With no screen open, Exit closes the shell without a prompt.
                   ClickMenu("&File", "E&xit")
                   Assert.True(Window.IsDisposed)
                   Assert.Empty(StoredDays(Seed.HomeClinic))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheShellWithoutSavingDropsTheChanges()
        Ui.Run(Sub()
                   OpenADay(OpenScreen(), DayA)
                   ' No drops the new day, so the shell closes and the service stores nothing.
                   Ui.AnswerMessageBox(DialogResult.No)
                   Window.Close()
                   Assert.True(Window.IsDisposed)
                   Assert.Empty(StoredDays(Seed.HomeClinic))
               End Sub)
    End Sub

End Class
