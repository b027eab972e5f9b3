Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.UI
Imports TALMEBEX.SystemAdmin.Scheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports Xunit
Imports StoredSlot = TALMEBEX.Services.SystemAdministration.BusinessObjects.Appointment

''' <summary>The screen's appointment slots: creating and editing them in their dialog, deleting, moving, copying and resizing them, and how the grid shows them.</summary>
Public Class SlotTests
    Inherits ScreenTest

    ''' <summary>
    ''' Tomorrow at midnight, so D.AddHours(9) is 9:00 AM tomorrow and D.AddHours(9.75) is 9:45 AM.
    ''' Open days and slots in these tests are placed relative to it, except in the template test,
    ''' which uses Seed.TemplateDay.
    ''' </summary>
    Private Shared ReadOnly D As Date = Date.Today.AddDays(1)

    ''' <summary>
    ''' The presenter's live list of master-schedule slots. Deleted slots leave it and are counted
    ''' in cAppointmentDeletedList instead.
    ''' </summary>
    Private Shared Function Slots(screen As COSTemplateForm) As List(Of cAppointment)
        Return screen._presenter.Data.cAppointmentList
    End Function

    ''' <summary>A control of the slot dialog, found by name.</summary>
    Private Shared Function Part(Of T As Control)(dialog As OpenAppointmentSlot, name As String) As T
        ' Controls.Find with True also searches nested containers. Single makes the helper throw
        ' if the name is missing or appears twice in the dialog.
        Return DirectCast(dialog.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Sub Press(dialog As OpenAppointmentSlot, button As String)
        Part(Of SimpleButton)(dialog, button).PerformClick()
    End Sub

    ''' <summary>Opens the dialog's column drop-down and returns its checked list of resources.</summary>
    Private Shared Function ColumnChoices(dialog As OpenAppointmentSlot) As CheckedListBox
        ' The popup is shown first so that its window and list can be read. The tests treat item 0
        ' as the first resource column (Nurse Amy) and item 1 as the second (Room 2).
        dialog.AppointmentResourcesEdit1.ShowPopup()
        Return DirectCast(dialog.AppointmentResourcesEdit1.PopupWindow.Controls(0), CheckedListBox)
    End Function

    ''' <summary>The slot, made one that does not allow overbooking.</summary>
    Private Shared Function Lone(slot As StoredSlot) As StoredSlot
        ' Seeded slots otherwise allow overbooking. In the overlap test a new 8:30 CERT slot of 45
        ' minutes runs to 9:15, over the plain 9:00 slot, and is still accepted.
        slot.OverBookAllowIn = False
        Return slot
    End Function

    Private Shared Function WithStatus(slot As StoredSlot, status As String) As StoredSlot
        ' The grid test gives slots the status codes 4, 5 and 6 this way and expects none of them
        ' to be drawn.
        slot.AppointmentStatusCd = status
        Return slot
    End Function

    <Fact>
    Public Sub DoubleClickingACellCreatesASlot()
        ' The dialog's answer is set up before the double click that opens it. Column numbers
        ' passed to ClickCell are 1-based: 1 is Nurse Amy and 2 is Room 2.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           ' With nothing chosen, a new slot starts as a WIC appointment on the
                           ' clicked column at the clicked time. It is 15 minutes long, and
                           ' overbooking is checked and locked on.
                           Assert.Equal("WIC Appointment", Part(Of AppointmentLabelEdit)(f, "AppointmentLabelEditApptType").Text)
                           Assert.Equal("Nurse Amy", f.AppointmentResourcesEdit1.Text)
                           Assert.Equal("09:00 AM", f.timeStart.Text)
                           Assert.Equal("15 minutes", f.LblControlApptDuration.Text)
                           Assert.True(f.cbxAllowOverbooks.Checked)
                           Assert.False(f.cbxAllowOverbooks.Enabled)
                           ' Choosing the CERT WIC type rewrites the subject and the length: 9:00
                           ' plus 45 minutes gives the 9:45 end.
                           f.LookUpEditWICApptTypeCd.EditValue = "CERT"
                           Assert.Equal("Open Cert Slot", Part(Of TextEdit)(f, "txtSubject").Text)
                           Assert.Equal("09:45 AM", f.timeEnd.Text)
                           Assert.Equal("45 minutes", f.LblControlApptDuration.Text)
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   Scheduler(screen).ClickCell(D.AddHours(9), 1, twice:=True)
                   Dim slot = Slots(screen).Single()
                   Assert.Equal({D.AddHours(9), D.AddHours(9.75)}, {slot.StartTimeDateTime, slot.EndTimeDateTime})
                   ' The subject and WIC code come from the dialog. A new open WIC slot stores the
                   ' string "0" as both its appointment type code and its status code.
                   Assert.Equal({"Open Cert Slot", "CERT", "0", "0"}, {slot.Subject, slot.WICAppointmentTypeCd, slot.AppointmentTypeCd, slot.AppointmentStatusCd})
                   ' The chosen column is stored in Resource_ID in the form Seed.ResourceXml(1)
                   ' produces.
                   Assert.Equal(Seed.ResourceXml(1), slot.Resource_ID)
                   Assert.True(slot.OverBookAllowIn)
                   Dim box = Scheduler(screen).ViewInfo.Appointments.Single()
                   Assert.Equal({"Open Cert Slot", "Nurse Amy"}, {box.Appointment.Subject, box.Column.Resource.Caption})
                   ' Colour follows the WIC type: CERT is pale turquoise. The grid test pairs RCRT
                   ' with light steel blue and MIDC with peach puff, and a non-WIC appointment is
                   ' drawn pink.
                   Assert.Equal(Color.PaleTurquoise, box.Appearance.BackColor)
                   Assert.Empty(Messages())
                   ClickMenu("&File", "&Save")
                   ' The slot is read back from the service after Save, which shows it was stored
                   ' and not just held by the presenter.
                   Assert.Equal("Open Cert Slot", Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).AppointmentList.Single().Subject)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheSlotDialogChecksResourceDayTimesAndSubject()
        ' D is open on column 1 only, D+1 on column 2 only, and D+2 has no open day. The double
        ' click lands on the existing 9:00 slot, so the dialog edits that slot. That is why the
        ' end result is still a single slot.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(1), 8, 17, 2)}, {Seed.Slot(D.AddHours(9), 30, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           Dim day = Part(Of DateEdit)(f, "dtStart"), ok = Part(Of SimpleButton)(f, "SimpleButtonOK")
                           ' A closed day is refused with a message and the date snaps back to D.
                           ' A day that is open, but not for the chosen column (Nurse Amy on D+1),
                           ' is refused the same way.
                           day.DateTime = D.AddDays(2)
                           Assert.Equal({"The clinic is not open on " & D.AddDays(2).ToShortDateString() & ". Set the day's hours before adding appointment slots."}, Messages())
                           Assert.Equal(D, day.DateTime)
                           day.DateTime = D.AddDays(1)
                           Assert.Equal({"Nurse Amy is not open on " & D.AddDays(1).ToShortDateString() & "."}, Messages())
                           Assert.Equal(D, day.DateTime)
                           ' The end follows the start and keeps the 30-minute length, so 7:30
                           ' gives an 8:00 end, even though the start itself is refused for being
                           ' before the 8:00 open.
                           f.timeStart.Text = "07:30 AM"
                           Assert.Equal({"Appointment Start Time cannot be before the Day's Open Time."}, Messages())
                           Assert.Equal("08:00 AM", f.timeEnd.Text)
                           ok.PerformClick()
                           ' 4:45 PM plus 30 minutes ends at 5:15 PM, past the 5 PM close.
                           f.timeStart.Text = "04:45 PM"
                           Assert.Equal({"Appointment End Time cannot be after the Day's Close Time."}, Messages())
                           ' An end of 4:00 against the 4:45 start puts the end before the start.
                           f.timeEnd.Text = "04:00 PM"
                           Assert.Equal({"End Time must not be before Start Time."}, Messages())
                           ' A valid 3:00 start moves the end to 3:30. Widening the end to 4:00
                           ' makes the length one hour, so a 2:00 start then moves the end to
                           ' 3:00, and going back to 3:00 restores the 3-to-4 slot.
                           f.timeStart.Text = "03:00 PM"
                           Assert.Equal("03:30 PM", f.timeEnd.Text)
                           f.timeEnd.Text = "04:00 PM"
                           Assert.Empty(Messages())
                           f.timeStart.Text = "02:00 PM"
                           Assert.Equal("03:00 PM", f.timeEnd.Text)
                           f.timeStart.Text = "03:00 PM"
                           ' A subject made only of a space counts as missing.
                           Part(Of TextEdit)(f, "txtSubject").Text = " "
                           Assert.Equal({"Subject is required."}, Messages())
                           ok.PerformClick()
                           Part(Of TextEdit)(f, "txtSubject").Text = "Late slot"
                           ' With every column unchecked, OK is refused with the resource message.
                           ColumnChoices(f).SetItemChecked(0, False)
                           day.DateTime = D.AddDays(1)
                           day.DateTime = D
                           ok.PerformClick()
                           Assert.Equal({"Choose a Resource for the Appointment."}, Messages())
                           ' Room 2 is checked and the popup closed before OK, so the edited slot
                           ' moves to column 2.
                           ColumnChoices(f).SetItemChecked(1, True)
                           f.AppointmentResourcesEdit1.ClosePopup()
                           ok.PerformClick()
                       End Sub)
                   Scheduler(screen).ClickCell(D.AddHours(9), 1, twice:=True)
                   Dim slot = Slots(screen).Single()
                   ' The edited slot is still the only one: 3 PM to 4 PM (hours 15 and 16 after D)
                   ' on Room 2, with the new subject.
                   Assert.Equal({D.AddHours(15), D.AddHours(16)}, {slot.StartTimeDateTime, slot.EndTimeDateTime})
                   Assert.Equal({"Late slot", Seed.ResourceXml(2)}, {slot.Subject, slot.Resource_ID})
               End Sub)
    End Sub

    <Fact>
    Public Sub ACheckThatFailsOnOkKeepsTheDialogOpen()
        SaveMasterSchedule({Seed.Resource("Room 5")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           f.LookUpEditWICApptTypeCd.EditValue = "CERT"
                           ' An empty subject makes OK fail. The second answer below is expected
                           ' to find the same dialog still open and showing the subject message,
                           ' and only its OK creates the slot.
                           Part(Of TextEdit)(f, "txtSubject").Text = ""
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           Assert.Equal({"Subject is required."}, Messages())
                           Part(Of TextEdit)(f, "txtSubject").Text = "Kept"
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   Scheduler(screen).ClickCell(D.AddHours(9), 1, twice:=True)
                   Assert.Equal("Kept", Slots(screen).Single().Subject)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheSlotTypeDecidesItsWicTypeOverbooksAndSubject()
        ' Nurse Amy's column carries the RCRT type and Room 2 has none. That is why a MIDC slot on
        ' column 1 later draws the mismatch warning.
        SaveMasterSchedule({Seed.Resource("Nurse Amy", "RCRT"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           Dim type = Part(Of AppointmentLabelEdit)(f, "AppointmentLabelEditApptType"), subject = Part(Of TextEdit)(f, "txtSubject")
                           ' The label index picks the slot type. 1 is a nutrition-education class
                           ' slot, with no WIC type and overbooking left free. 3 is a personal
                           ' appointment. 0 is a WIC slot, with overbooking forced on and a WIC
                           ' type required. 2 is a non-WIC appointment.
                           type.Label = type.Storage.Appointments.Labels(1)
                           Assert.Equal("Open Nutrition Education Class Slot", subject.Text)
                           Assert.True(f.cbxAllowOverbooks.Enabled)
                           Assert.False(f.LookUpEditWICApptTypeCd.Enabled)
                           type.Label = type.Storage.Appointments.Labels(3)
                           Assert.Equal("Personal Appointment", subject.Text)
                           type.Label = type.Storage.Appointments.Labels(0)
                           Assert.True(f.cbxAllowOverbooks.Checked)
                           Assert.False(f.cbxAllowOverbooks.Enabled)
                           Assert.True(f.LookUpEditWICApptTypeCd.Enabled)
                           Press(f, "SimpleButtonOK")
                           Assert.Equal({"WIC Appt Type is required."}, Messages())
                           ' MIDC sets a 20-minute length: 9:00 to 9:20.
                           f.LookUpEditWICApptTypeCd.EditValue = "MIDC"
                           Assert.Equal({"Open Mid-Cert Slot", "09:20 AM"}, {subject.Text, f.timeEnd.Text})
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   Scheduler(screen).ClickCell(D.AddHours(9), 1, twice:=True)
                   ' A WIC type that differs from the column's type only produces a warning. The
                   ' slot is still added with MIDC.
                   Assert.Equal({"The slot's WIC appointment type does not match the appointment type of its resource column."}, Messages())
                   Assert.Equal("MIDC", Slots(screen).Single().WICAppointmentTypeCd)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           Dim type = Part(Of AppointmentLabelEdit)(f, "AppointmentLabelEditApptType")
                           type.Label = type.Storage.Appointments.Labels(2)
                           f.cbxAllowOverbooks.Checked = False
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   ' The second slot goes on Room 2 at 11:00. It is non-WIC with overbooking off,
                   ' so it is stored with appointment type code "2", draws no warning and is drawn
                   ' pink.
                   Scheduler(screen).ClickCell(D.AddHours(11), 2, twice:=True)
                   Assert.Empty(Messages())
                   Dim other = Slots(screen).Last()
                   Assert.Equal({"Non-WIC Appointment", "2"}, {other.Subject, other.AppointmentTypeCd})
                   Assert.False(other.OverBookAllowIn)
                   Assert.Equal(Color.Pink, Scheduler(screen).ViewInfo.Appointments.Single(Function(a) a.Appointment.Subject = other.Subject).Appearance.BackColor)
               End Sub)
    End Sub

    <Fact>
    Public Sub AnOverlapIsRefusedUnlessBothSlotsAllowOverbooking()
        ' Column 1 has a 9:00 slot that allows overbooking and a lone 10:00 slot that does not.
        ' Column 2 has a 10:00 RCRT slot that allows overbooking.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)},
                           {Seed.Slot(D.AddHours(9), 30, 1), Lone(Seed.Slot(D.AddHours(10), 30, 1)), Seed.Slot(D.AddHours(10), 30, 2, "RCRT")})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           f.LookUpEditWICApptTypeCd.EditValue = "CERT"
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   ' 8:30 plus CERT's 45 minutes reaches 9:15, over the 9:00 slot. Both slots
                   ' allow overbooking, so the slot is added and the count goes from 3 to 4.
                   Scheduler(screen).ClickCell(D.AddHours(8.5), 1, twice:=True)
                   Assert.Equal(4, Slots(screen).Count)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           f.LookUpEditWICApptTypeCd.EditValue = "CERT"
                           Press(f, "SimpleButtonOK")
                           ' A CERT slot from 9:30 to 10:15 crosses the lone 10:00 slot, and the
                           ' message blames the existing slot. After switching to a non-WIC slot
                           ' without overbooking on column 2, it crosses the 10:00 slot there, and
                           ' the message blames the new slot instead.
                           Assert.Equal({"The slot overlaps a slot that does not allow overbooking."}, Messages())
                           Dim type = Part(Of AppointmentLabelEdit)(f, "AppointmentLabelEditApptType")
                           type.Label = type.Storage.Appointments.Labels(2)
                           f.cbxAllowOverbooks.Checked = False
                           Dim pick = ColumnChoices(f)
                           pick.SetItemChecked(0, False)
                           pick.SetItemChecked(1, True)
                           Press(f, "SimpleButtonOK")
                           Assert.Equal({"The slot overlaps another slot and does not allow overbooking."}, Messages())
                           Press(f, "SimpleButtonCancel")
                       End Sub)
                   ' The 9:30 cell on column 1 is empty, so a new slot is tried. Cancel leaves the
                   ' count at 4.
                   Scheduler(screen).ClickCell(D.AddHours(9.5), 1, twice:=True)
                   Assert.Equal(4, Slots(screen).Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub ABookedSlotOpensReadOnlyAndCannotBeDeleted()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)}, {Seed.Slot(D.AddHours(9), 30, 1, booked:=True)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           ' The booked-slot message appears as soon as the dialog opens. OK and
                           ' Delete are disabled and the subject is read-only, so Cancel is the
                           ' only way out.
                           Assert.Equal({"A booked appointment cannot be changed or removed."}, Messages())
                           Assert.False(Part(Of SimpleButton)(f, "SimpleButtonOK").Enabled)
                           Assert.False(Part(Of SimpleButton)(f, "SimpleButtonDelete").Enabled)
                           Assert.True(Part(Of TextEdit)(f, "txtSubject").Properties.ReadOnly)
                           Press(f, "SimpleButtonCancel")
                       End Sub)
                   Dim grid = Scheduler(screen)
                   grid.ClickCell(D.AddHours(9), 1, twice:=True)
                   ' The grid enforces the same block. Both the delete action on the selected slot
                   ' and the context menu's Delete show the message and leave the slot in the data
                   ' and on screen.
                   grid.ClickCell(D.AddHours(9), 1)
                   grid.DeleteSelectedAppointments()
                   Assert.Equal({"A booked appointment cannot be changed or removed."}, Messages())
                   grid.PreparePopupMenuFor(False).Items.Single(Function(i) i.Caption = "Delete").PerformClick()
                   Assert.Equal({"A booked appointment cannot be changed or removed."}, Messages())
                   Assert.Single(Slots(screen))
                   Assert.Single(grid.ViewInfo.Appointments)
               End Sub)
    End Sub

    <Fact>
    Public Sub ASlotIsDeletedByKeyMenuOrDialog()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)}, {Seed.Slot(D.AddHours(9), 30, 1), Seed.Slot(D.AddHours(10), 30, 1), Seed.Slot(D.AddHours(11), 30, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Dim grid = Scheduler(screen)
                   ' Three ways to delete, one per slot: the delete action on the selected 9:00
                   ' slot, the context-menu Delete on the 10:00 slot, and the dialog's Delete
                   ' button on the 11:00 slot.
                   grid.ClickCell(D.AddHours(9), 1)
                   grid.DeleteSelectedAppointments()
                   grid.ClickCell(D.AddHours(10), 1)
                   grid.PreparePopupMenuFor(False).Items.Single(Function(i) i.Caption = "Delete").PerformClick()
                   Ui.Answer(Of OpenAppointmentSlot)(Sub(f) Press(f, "SimpleButtonDelete"))
                   grid.ClickCell(D.AddHours(11), 1, twice:=True)
                   Assert.Empty(grid.ViewInfo.Appointments)
                   Assert.Empty(Slots(screen))
                   ' Each deleted slot is kept in cAppointmentDeletedList, and after the save the
                   ' service returns no slots.
                   Assert.Equal(3, screen._presenter.Data.cAppointmentDeletedList.Count)
                   ClickMenu("&File", "&Save")
                   Assert.Empty(Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).AppointmentList)
               End Sub)
    End Sub

    <Fact>
    Public Sub DraggingMovesCopiesAndResizesASlotWithinTheDaysHours()
        ' Column 1 (Nurse Amy, RCRT) holds a lone RCRT slot at 13:00. Column 2 holds a plain 9:00
        ' slot and a booked 11:00 slot. The copy check at the end shows that the plain slot has
        ' the CERT type.
        SaveMasterSchedule({Seed.Resource("Nurse Amy", "RCRT"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)},
                           {Seed.Slot(D.AddHours(9), 30, 2), Lone(Seed.Slot(D.AddHours(13), 30, 1, "RCRT")), Seed.Slot(D.AddHours(11), 30, 2, booked:=True)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Dim grid = Scheduler(screen)
                   Dim shown = grid.ViewInfo.Appointments.Select(Function(a) a.Appointment).ToList()
                   Dim slot = shown.Single(Function(a) a.Start.Hour = 9), lone = shown.Single(Function(a) a.Start.Hour = 13), booked = shown.Single(Function(a) a.Start.Hour = 11)
                   ' The grid appointment is mapped back to its data row, so the row's fields show
                   ' what each drag actually changed.
                   Dim row = DirectCast(slot.GetSourceObject(screen.SchedulerStorage1), cAppointment)
                   ' Moving to 10:00 on column 1 succeeds even though CERT differs from the
                   ' column's RCRT type, with only a warning. The 30-minute length is kept: 10:00
                   ' to 10:30.
                   Assert.True(grid.DragAppointment(slot, D.AddHours(10), screen.GetResource(1), False))
                   Assert.Equal({"The slot's WIC appointment type does not match the appointment type of its resource column."}, Messages())
                   Assert.Equal({D.AddHours(10), D.AddHours(10.5)}, {row.StartTimeDateTime, row.EndTimeDateTime})
                   Assert.Equal(Seed.ResourceXml(1), row.Resource_ID)
                   ' 7:30 is before the 8:00 open and 17:30 is past the 17:00 close, so both
                   ' changes are refused. Resizing the end to 10:45 is accepted and moves only the
                   ' end.
                   Assert.False(grid.DragAppointment(slot, D.AddHours(7.5), Nothing, False))
                   Assert.Equal({"Appointment Start Time cannot be before the Day's Open Time."}, Messages())
                   Assert.False(grid.ResizeAppointment(slot, D.AddHours(17.5)))
                   Assert.Equal({"Appointment End Time cannot be after the Day's Close Time."}, Messages())
                   Assert.True(grid.ResizeAppointment(slot, D.AddHours(10.75)))
                   Assert.Equal(D.AddHours(10.75), row.EndTimeDateTime)
                   ' With the new 45-minute length, a start of 12:45 gives 12:45 to 13:30. That
                   ' crosses the lone 13:00 slot, which forbids overbooking.
                   Assert.False(grid.DragAppointment(slot, D.AddHours(12.75), Nothing, False))
                   Assert.Equal({"The slot overlaps a slot that does not allow overbooking."}, Messages())
                   ' Dragging the lone slot onto 10:00 lands it on the moved slot (10:00 to
                   ' 10:45). Now the moving slot is the one that forbids overbooking, hence the
                   ' other message.
                   Assert.False(grid.DragAppointment(lone, D.AddHours(10), Nothing, False))
                   Assert.Equal({"The slot overlaps another slot and does not allow overbooking."}, Messages())
                   ' The last argument True copies instead of moving: the original stays at 10:00
                   ' and a copy appears at 14:00 on column 2, giving two CERT slots at 10 and 14.
                   Assert.True(grid.DragAppointment(slot, D.AddHours(14), screen.GetResource(2), True))
                   Assert.Equal({D.AddHours(10), D.AddHours(14)}, Slots(screen).Where(Function(a) a.WICAppointmentTypeCd = "CERT" AndAlso Not a.IsARealAppointment).Select(Function(a) a.StartTimeDateTime).OrderBy(Function(t) t))
                   ' Move, copy and resize of the booked 11:00 slot are each refused with the same
                   ' message. The grid keeps four slots (three seeded plus the copy), and the
                   ' booked slot stays at 11:00.
                   For Each change As Func(Of Boolean) In {Function() grid.DragAppointment(booked, D.AddHours(15), Nothing, False), Function() grid.DragAppointment(booked, D.AddHours(15), Nothing, True), Function() grid.ResizeAppointment(booked, D.AddHours(12))}
                       Assert.False(change())
                       Assert.Equal({"A booked appointment cannot be changed or removed."}, Messages())
                   Next
                   Assert.Equal(4, grid.ViewInfo.Appointments.Count)
                   Assert.Equal(D.AddHours(11), booked.Start)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheGridShowsTheDaysColumnsAndLiveSlotsColouredByType()
        ' D has Nurse Amy and Room 2 open, and D+1 has Room 3 only. Only the first three slots are
        ' expected on the grid. The status 4, 5 and 6 slots are left out. So are Room 3's 14:00
        ' slot, because Room 3 has no column on D, and the D+1 slot.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2"), Seed.Resource("Room 3")}, {Seed.OpenDay(D, 8, 17, 1, 2), Seed.OpenDay(D.AddDays(1), 8, 17, 3)},
                           {Seed.Slot(D.AddHours(9), 30, 1), Seed.Slot(D.AddHours(10), 30, 1, "RCRT"), Seed.Slot(D.AddHours(9), 30, 2, "MIDC"),
                            WithStatus(Seed.Slot(D.AddHours(11), 30, 1), "4"), WithStatus(Seed.Slot(D.AddHours(12), 30, 1), "5"), WithStatus(Seed.Slot(D.AddHours(13), 30, 1), "6"),
                            Seed.Slot(D.AddHours(14), 30, 3), Seed.Slot(D.AddDays(1).AddHours(9), 30, 3)})
        Ui.Run(Sub()
                   Dim grid = Scheduler(OpenOn(D))
                   ' Only the columns opened for D appear, in column order.
                   Assert.Equal({"Nurse Amy", "Room 2"}, grid.ViewInfo.Columns.Select(Function(c) c.Resource.Caption))
                   Assert.Equal({"Nurse Amy 9 PaleTurquoise", "Nurse Amy 10 LightSteelBlue", "Room 2 9 PeachPuff"},
                                grid.ViewInfo.Appointments.Select(Function(a) a.Column.Resource.Caption & " " & a.Appointment.Start.Hour & " " & a.Appearance.BackColor.Name))
               End Sub)
    End Sub

    <Fact>
    Public Sub TemplateSlotsAreCreatedAndDeletedInTheTemplate()
        ' There are no open days, and one template, Morning, runs 8 to 12 on column 1.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {})
        SaveTemplates(Seed.Template("Morning", 8, 12, 1))
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   ' The TMPL mode edits the template's generic day, Seed.TemplateDay, instead of
                   ' a dated day. The dialog's date box is disabled in this mode.
                   screen.cboMode.SelectedValue = "TMPL"
                   Ui.Answer(Of OpenAppointmentSlot)(
                       Sub(f)
                           Assert.False(Part(Of DateEdit)(f, "dtStart").Enabled)
                           f.LookUpEditWICApptTypeCd.EditValue = "RCRT"
                           Press(f, "SimpleButtonOK")
                       End Sub)
                   Dim grid = Scheduler(screen)
                   grid.ClickCell(Seed.TemplateDay.AddHours(9), 1, twice:=True)
                   ' The slot lands in the template's own slot list, linked back by TS_ID. RCRT
                   ' gives the subject Open Recert Slot and a 30-minute length.
                   Dim template = screen._presenter.TemplateData.cTemplateScheduleList.Single()
                   Dim slot = template.cTemplateAppointmentList.Single()
                   Assert.Equal({Seed.TemplateDay.AddHours(9), Seed.TemplateDay.AddHours(9.5)}, {slot.StartTimeDateTime, slot.EndTimeDateTime})
                   Assert.Equal({"Open Recert Slot", "RCRT"}, {slot.Subject, slot.WICAppointmentTypeCd})
                   Assert.Equal(template.Id, slot.TS_ID)
                   ClickMenu("&File", "&Save")
                   Assert.Single(Proxy.GetSchedulerTemplatesByClinicID(Seed.HomeClinic).TemplateScheduleList.Single().TemplateAppointmentList)
                   grid.ClickCell(Seed.TemplateDay.AddHours(9), 1)
                   ' In template mode, deleting moves the slot into the template's
                   ' cTemplateAppointmentDeletedList, not the master-schedule lists, and the save
                   ' removes it from the service.
                   grid.DeleteSelectedAppointments()
                   template = screen._presenter.TemplateData.cTemplateScheduleList.Single()
                   Assert.Empty(template.cTemplateAppointmentList)
                   Assert.Single(template.cTemplateAppointmentDeletedList)
                   ClickMenu("&File", "&Save")
                   Assert.Empty(Proxy.GetSchedulerTemplatesByClinicID(Seed.HomeClinic).TemplateScheduleList.Single().TemplateAppointmentList)
               End Sub)
    End Sub

End Class
