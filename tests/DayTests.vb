Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler
Imports Xunit

''' <summary>The screen's day jobs: opening it, the mode, picking days, their state, hours, clearing and copying.</summary>
Public Class DayTests
    Inherits ScreenTest

    ''' <summary>
    ''' Read once for the class, so every test compares against the same today.
    ''' </summary>
    Private Shared ReadOnly Today As Date = Date.Today
    ''' <summary>The 8th of next month: the days after it used here share its month in the date navigator.</summary>
    Private Shared ReadOnly D As Date = New Date(Today.Year, Today.Month, 8).AddMonths(1)
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own dictionary. It is
    ''' filled by the handler OpenWatched adds and read by Drawn.
    ''' </summary>
    Private ReadOnly _drawn As New Dictionary(Of Date, String)

    ''' <summary>Opens the screen and notes how the date navigator draws each day as it paints.</summary>
    Private Function OpenWatched() As COSTemplateForm
        Dim screen = OpenScreen()
        ' A handled cell is recorded as Nothing. Otherwise the fore colour name is kept, plus "
        ' bold" when the font is bold: for example "Black bold" for an open day and "Red" for a
        ' day with no record or a shut one. Repaints overwrite earlier entries.
        AddHandler screen.DateNavigator1.CustomDrawDayNumberCell, Sub(s, e) _drawn(e.Date) = If(e.Handled, Nothing, e.Style.ForeColor.Name & If(e.Style.Font.Bold, " bold", ""))
        Return screen
    End Function

    ''' <summary>How the date navigator shows the day once pending paints are done: Nothing when blank, else its colour and boldness.</summary>
    Private Function Drawn(screen As COSTemplateForm, day As Date) As String
        ' DoEvents processes queued messages so the invalidations from the last change take
        ' effect, and Update then paints what is still invalid before the lookup. A day that was
        ' never painted throws KeyNotFoundException.
        Application.DoEvents()
        screen.DateNavigator1.Update()
        Return _drawn(day)
    End Function

    ''' <summary>
    ''' Turns a seeded open day into a closed day or a holiday by setting one of the two fields. It
    ''' returns the same object, so it can be written inline in the seed array.
    ''' </summary>
    Private Shared Function Shut(day As MasterSchedule, Optional reason As String = Nothing, Optional holiday As String = Nothing) As MasterSchedule
        day.ClosedReason = reason
        day.HolidayName = holiday
        Return day
    End Function

    Private Shared Function WeekdayBox(screen As COSTemplateForm, d As Date) As CheckBox
        ' DayOfWeek runs from Sunday at 0 to Saturday at 6, matching the array order; a Monday
        ' picks chkMondays at index 1.
        Return {screen.chkSundays, screen.chkMondays, screen.chkTuesdays, screen.chkWednesdays, screen.ChkThursdays, screen.chkFridays, screen.chkSaturdays}(d.DayOfWeek)
    End Function

    Private Shared Function SkippedMessage(d As Date) As String
        ' The date is in the current culture's short format, which the screen's message must match
        ' for the tests to pass.
        Return d.ToShortDateString() & " was skipped because it has booked appointments."
    End Function

    <Fact>
    Public Sub OpeningShowsTheClinicsDaysAndTodaysColumns()
        ' Today is open 8 to 5 with column 1; tomorrow is open 9 to 12 with columns 1 and 2. The
        ' screen opens on today, so today's hours and single column show.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(Today, 8, 17, 1), Seed.OpenDay(Today.AddDays(1), 9, 12, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenWatched()
                   Assert.Equal({"Master Schedule", "Eastside Clinic", "08:00 AM", "05:00 PM"}, {screen.cboMode.Text, screen.cboLAClinic.Text, screen.TimeEditOpen.Text, screen.TimeEditClose.Text})
                   Assert.True(screen.rdbOpen.Checked)
                   Assert.True(Scheduler(screen).Visible)
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ' The column combo offers both resources even though only one is a column
                   ' today.
                   Assert.Equal(2, screen.cboResource.Items.Count)
                   Assert.Equal("Black bold", Drawn(screen, Today))
                   Assert.Equal("Black bold", Drawn(screen, Today.AddDays(1)))
                   ' The day after tomorrow has no record and draws red; days before today are
                   ' left blank.
                   Assert.Equal("Red", Drawn(screen, Today.AddDays(2)))
                   Assert.All(_drawn.Where(Function(cell) cell.Key < Today), Sub(cell) Assert.Null(cell.Value))
                   Assert.Equal("Ready", Window.StatusLabel.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ModeSwitchShowsTheTemplateAndComesBackToTheCalendar()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(Today, 8, 17, 1)})
        SaveTemplates(Seed.Template("Short day", 9, 13, 2))
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   ' Index 1 is template mode. The date navigator, the copy and master groups and
                   ' the apply button hide, the template clear button shows, and the hours and
                   ' columns come from the template.
                   screen.cboMode.SelectedIndex = 1
                   Assert.Equal({False, False, False, True, False}, {screen.DateNavigator1.Visible, screen.grpCopyThisDay.Visible, screen.grpMasterSchedule.Visible, screen.btnTemplateClear.Visible, screen.btnTemplateApply.Visible})
                   Assert.Equal("09:00 AM", screen.TimeEditOpen.Text)
                   Assert.Equal({"Room 2"}, Columns(screen))
                   ' Back at index 0, each of those flips back, and today's hours and column
                   ' return.
                   screen.cboMode.SelectedIndex = 0
                   Assert.Equal({True, True, True, False, True}, {screen.DateNavigator1.Visible, screen.grpCopyThisDay.Visible, screen.grpMasterSchedule.Visible, screen.btnTemplateClear.Visible, screen.btnTemplateApply.Visible})
                   Assert.Equal("08:00 AM", screen.TimeEditOpen.Text)
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
               End Sub)
    End Sub

    <Fact>
    Public Sub TemplateModeWithoutTemplatesSaysSo()
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   ' With no templates, template mode reports it and disables the template group.
                   screen.cboMode.SelectedIndex = 1
                   Assert.Equal({"This clinic has no templates yet."}, Messages())
                   Assert.False(screen.grpTemplate.Enabled)
                   ' Returning to master mode with no data creates no day record and shows the day
                   ' as closed.
                   screen.cboMode.SelectedIndex = 0
                   Assert.Empty(screen._presenter.Data.cMasterScheduleList)
                   Assert.True(screen.rdbClosed.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub PickingDaysShowsTheirState()
        ' D is open 7 to 3 with column 1; D+1 is closed with a reason; D+2 is a holiday.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 7, 15, 1), Shut(Seed.OpenDay(D.AddDays(1), 8, 17), "Staff training"), Shut(Seed.OpenDay(D.AddDays(2), 8, 17), holiday:="New Year")})
        Ui.Run(Sub()
                   Dim screen = OpenWatched()
                   Pick(screen, D)
                   Assert.True(screen.rdbOpen.Checked)
                   Assert.Equal("07:00 AM", screen.TimeEditOpen.Text)
                   Assert.True(Scheduler(screen).Visible)
                   ' The day view scrolls so that its top row is the 7:00 open time.
                   Assert.Equal(TimeSpan.FromHours(7), Scheduler(screen).DayView.TopRowTime)
                   Pick(screen, D.AddDays(1))
                   ' A closed day shows its reason, hides the scheduler and locks the open time.
                   Assert.True(screen.rdbClosed.Checked)
                   Assert.Equal("Staff training", screen.txtClosedReason.Text)
                   Assert.False(Scheduler(screen).Visible)
                   Assert.False(screen.TimeEditOpen.Enabled)
                   Pick(screen, D.AddDays(2))
                   Assert.True(screen.rdbHoliday.Checked)
                   Assert.Equal("New Year", screen.txtHolidayName.Text)
                   ' Only the open day draws black bold; the closed day and the holiday both draw
                   ' red.
                   Assert.Equal({"Black bold", "Red", "Red"}, {Drawn(screen, D), Drawn(screen, D.AddDays(1)), Drawn(screen, D.AddDays(2))})
                   ' A copy click while the holiday is current, then a pick of three days, leaves
                   ' no message. The multi-day pick hides the scheduler and disables copying,
                   ' columns and save as template.
                   screen.btnCopy.PerformClick()
                   Pick(screen, D, D.AddDays(2))
                   Assert.Empty(Messages())
                   Assert.Equal({False, False, False, False}, {Scheduler(screen).Visible, screen.grpCopyThisDay.Enabled, screen.grpColumn.Enabled, screen.btnSaveAsTemplate.Enabled})
               End Sub)
    End Sub

    <Fact>
    Public Sub MarkingPickedDaysOpenClosedOrHoliday()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenWatched()
                   ' Neither D+1 nor D+2 has a record, so both draw red until Open creates a new
                   ' record for each picked day.
                   Pick(screen, D.AddDays(1), D.AddDays(2))
                   Assert.Equal("Red", Drawn(screen, D.AddDays(2)))
                   screen.rdbOpen.PerformClick()
                   Assert.Equal({D.AddDays(1), D.AddDays(2)}, screen._presenter.Data.cMasterScheduleList.Where(Function(m) m.isNew).Select(Function(m) m.MasterScheduleDtDate.Value))
                   Assert.Equal("Black bold", Drawn(screen, D.AddDays(2)))
                   Pick(screen, D, D.AddDays(1))
                   ' Marking D and D+1 as a holiday gives both the default multi-day name. D's
                   ' column moves to its deleted list, and the scheduler shows only D, the first
                   ' picked day.
                   screen.rdbHoliday.PerformClick()
                   Assert.Equal({"Multi-Day holiday", "Multi-Day holiday"}, {Day(screen, D).HolidayName, Day(screen, D.AddDays(1)).HolidayName})
                   Assert.Empty(Day(screen, D).cMasterScheduleColumnList)
                   Assert.Single(Day(screen, D).cMasterScheduleColumnDeletedList)
                   Assert.Equal({D}, Scheduler(screen).ActiveView.GetVisibleIntervals().Select(Function(i) i.Start))
                   ' Closed replaces the holiday with the default multi-day reason, clears the
                   ' holiday box, draws D red and hides the scheduler.
                   screen.rdbClosed.PerformClick()
                   Assert.Equal("Multi-Day closure", Day(screen, D).ClosedReason)
                   Assert.Equal("", screen.txtHolidayName.Text)
                   Assert.Equal("Red", Drawn(screen, D))
                   Assert.False(Scheduler(screen).Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub ADayWithSlotsCannotBeClosed()
        ' A 9:00 slot on D, which blocks closing the day.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)}, {Seed.Slot(D.AddHours(9), 30, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' The refusal leaves Open checked, sets no reason and keeps the column in
                   ' place.
                   screen.rdbClosed.PerformClick()
                   Assert.Contains(D.ToShortDateString() & " has appointment slots and cannot be closed. Delete its slots first.", Messages())
                   Assert.True(screen.rdbOpen.Checked)
                   Assert.True(String.IsNullOrEmpty(Day(screen, D).ClosedReason))
                   Assert.Single(Day(screen, D).cMasterScheduleColumnList)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosedReasonAndHolidayNameAreAskedForAndKept()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' Closing with no reason prompts for one, and the typed reason is written
                   ' straight to the day record.
                   screen.rdbClosed.PerformClick()
                   Assert.Equal({"Enter a Closed Reason when the Closed radio button is selected."}, Messages())
                   screen.txtClosedReason.Text = "Staff training"
                   Assert.Equal("Staff training", Day(screen, D).ClosedReason)
                   ' D+1 has no record. Marking it a holiday creates one, so Day returns it with
                   ' the typed name.
                   Pick(screen, D.AddDays(1))
                   screen.rdbHoliday.PerformClick()
                   Assert.Equal({"Enter a Holiday Name when the Holiday radio button is selected."}, Messages())
                   screen.txtHolidayName.Text = "Winter break"
                   Assert.Equal("Winter break", Day(screen, D.AddDays(1)).HolidayName)
               End Sub)
    End Sub

    <Fact>
    Public Sub ABlankClosedReasonLocksTheScreenUntilOneIsTyped()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' Moving focus away while the reason is blank disables the navigator and copy.
                   ' Typing a reason and leaving the box again enables them.
                   screen.rdbClosed.PerformClick()
                   screen.btnClear.Focus()
                   Assert.False(screen.DateNavigator1.Enabled)
                   Assert.False(screen.btnCopy.Enabled)
                   screen.rdbClosed.Focus()
                   screen.txtClosedReason.Focus()
                   screen.txtClosedReason.Text = "Staff training"
                   screen.rdbClosed.Focus()
                   Assert.True(screen.DateNavigator1.Enabled)
                   Assert.True(screen.btnCopy.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsksForTheHolidayNameFirst()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' Holiday with no name: saving shows the prompt in a message box, and the
                   ' stored day keeps no holiday name.
                   screen.rdbHoliday.PerformClick()
                   Dim shown = Ui.AnswerMessageBox(DialogResult.OK)
                   ClickMenu("&File", "&Save")
                   Assert.Equal("Enter a Holiday Name when the Holiday radio button is selected.", shown.Text)
                   Assert.Null(Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).MasterScheduleList.Single().HolidayName)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenAndCloseTimesMustLeaveTheSlotsInside()
        ' Slots at 9:00 and 16:00 on D; D+1 has none.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(1), 8, 17, 1)}, {Seed.Slot(D.AddHours(9), 30, 1), Seed.Slot(D.AddHours(16), 30, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' 11:00 is refused and the editor reverts to 8:00. 9:30 is then accepted, and
                   ' the day view's work time moves with it.
                   screen.TimeEditOpen.Text = "11:00 AM"
                   Assert.Equal({"The open time 11:00 AM would leave appointment slots before it on " & D.ToShortDateString() & ". Move or delete those slots first."}, Messages())
                   Assert.Equal("08:00 AM", screen.TimeEditOpen.Text)
                   screen.TimeEditOpen.Text = "09:30 AM"
                   Assert.Empty(Messages())
                   Assert.Equal(New TimeSpan(9, 30, 0), Day(screen, D).OpenTime.Value.TimeOfDay)
                   Assert.Equal(New TimeSpan(9, 30, 0), Scheduler(screen).DayView.WorkTime.Start)
                   screen.TimeEditClose.Text = "03:00 PM"
                   ' The message writes the time without a leading zero, unlike the editor's text.
                   Assert.Equal({"The close time 3:00 PM would leave appointment slots after it on " & D.ToShortDateString() & ". Move or delete those slots first."}, Messages())
                   screen.TimeEditClose.Text = "03:30 PM"
                   Assert.Equal(New TimeSpan(15, 30, 0), Day(screen, D).CloseTime.Value.TimeOfDay)
                   ' The day view still shows up to 16:30, past the new 15:30 close.
                   Assert.Equal(New TimeSpan(16, 30, 0), Scheduler(screen).DayView.VisibleTime.End)
                   Pick(screen, D.AddDays(1))
                   ' On D+1, an open time after the 5 PM close is refused by the order check and
                   ' reverts.
                   screen.TimeEditOpen.Text = "06:00 PM"
                   Assert.Equal({"Close time must not be before Open Time."}, Messages())
                   Assert.Equal("08:00 AM", screen.TimeEditOpen.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewHoursGoToEveryPickedDayWithoutSlotsInTheWay()
        ' D has an 8:00 slot, D+1 has none and D+2 has no record.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(1), 8, 17, 1)}, {Seed.Slot(D.AddHours(8), 30, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Pick(screen, D, D.AddDays(2))
                   ' The new open time goes to each picked day it fits. D refuses it with a
                   ' message and keeps 8, D+1 takes 10, D+2 gains no record, and the scheduler
                   ' still shows only D.
                   screen.TimeEditOpen.Text = "10:00 AM"
                   Assert.Equal({"The open time 10:00 AM would leave appointment slots before it on " & D.ToShortDateString() & ". Move or delete those slots first."}, Messages())
                   Assert.Equal({8, 10}, {Day(screen, D).OpenTime.Value.Hour, Day(screen, D.AddDays(1)).OpenTime.Value.Hour})
                   Assert.Null(Day(screen, D.AddDays(2)))
                   Assert.Equal({D}, Scheduler(screen).ActiveView.GetVisibleIntervals().Select(Function(i) i.Start))
               End Sub)
    End Sub

    <Fact>
    Public Sub TheTemplatesStateAndHoursKeepItsSlotsInside()
        ' The template has a 9:00 slot in column 1, so closing the template and an 11:00 open are
        ' refused just as they are for a day.
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {})
        Dim morning = Seed.Template("Morning", 8, 12, 1)
        Seed.TemplateSlot(morning, 9, 30, 1)
        SaveTemplates(morning)
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   screen.cboMode.SelectedIndex = 1
                   screen.rdbClosed.PerformClick()
                   Assert.Equal({"The template has appointment slots and cannot be closed. Delete its slots first."}, Messages())
                   Assert.True(screen.rdbOpen.Checked)
                   screen.TimeEditOpen.Text = "11:00 AM"
                   Assert.Equal({"The open time 11:00 AM would leave appointment slots before it on the template. Move or delete those slots first."}, Messages())
                   ' 9:30 is kept, the 12:00 close is unchanged and no closed reason is set.
                   screen.TimeEditOpen.Text = "09:30 AM"
                   Dim template = screen._presenter.TemplateData.cTemplateScheduleList.Single()
                   Assert.Equal({New TimeSpan(9, 30, 0), TimeSpan.FromHours(12)}, {template.OpenTime.Value.TimeOfDay, template.CloseTime.Value.TimeOfDay})
                   Assert.True(String.IsNullOrEmpty(template.ClosedReason))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesThePickedDaysButSkipsBookedOnes()
        ' D+2's slot is booked and D+1's is not; D has no record.
        Dim booked = Seed.Slot(D.AddDays(2).AddHours(10), 30, 1, booked:=True)
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D.AddDays(1), 8, 17, 1), Seed.OpenDay(D.AddDays(2), 8, 17, 1)}, {Seed.Slot(D.AddDays(1).AddHours(9), 30, 1), booked})
        Ui.Run(Sub()
                   Dim screen = OpenWatched()
                   Pick(screen, D, D.AddDays(2))
                   ' Cancelling the confirmation changes nothing: D+1 keeps its column and draws
                   ' black bold.
                   Ui.AnswerMessageBox(DialogResult.Cancel)
                   screen.btnClear.PerformClick()
                   Assert.Single(Day(screen, D.AddDays(1)).cMasterScheduleColumnList)
                   Assert.Equal("Black bold", Drawn(screen, D.AddDays(1)))
                   ' With OK, D+1 is closed with reason "Cleared", its column is removed and its
                   ' unbooked slot goes to the deleted list. D+2 is skipped with a message because
                   ' of its booked slot. D gets no record, and both D and D+1 draw red.
                   Dim shown = Ui.AnswerMessageBox(DialogResult.OK)
                   screen.btnClear.PerformClick()
                   Assert.Equal({"Confirm Clear", "Clear the selected day(s)? Their resource columns and appointment slots will be removed."}, {shown.Caption, shown.Text})
                   Assert.Equal({SkippedMessage(D.AddDays(2))}, Messages())
                   Assert.Equal("Cleared", Day(screen, D.AddDays(1)).ClosedReason)
                   Assert.Empty(Day(screen, D.AddDays(1)).cMasterScheduleColumnList)
                   Assert.Single(screen._presenter.Data.cAppointmentDeletedList)
                   Assert.Equal({booked.ID}, screen._presenter.Data.cAppointmentList.Select(Function(a) a.ID))
                   Assert.Single(Day(screen, D.AddDays(2)).cMasterScheduleColumnList)
                   Assert.Null(Day(screen, D))
                   Assert.Equal({"Red", "Red"}, {Drawn(screen, D), Drawn(screen, D.AddDays(1))})
                   ' Picking the cleared day again shows it closed with that reason.
                   Pick(screen, D.AddDays(1))
                   Assert.True(screen.rdbClosed.Checked)
                   Assert.Equal("Cleared", screen.txtClosedReason.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyFillsTheNextWeeksOnTheChosenWeekdays()
        ' D opens 8 to 5 with column 1, a free 9:00 slot and a booked 10:00 slot. D+1 opens 10 to
        ' 12 with column 2. D+8 has a booked slot.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(1), 10, 12, 2), Seed.OpenDay(D.AddDays(8), 7, 12, 1)},
                           {Seed.Slot(D.AddHours(9), 30, 1), Seed.Slot(D.AddHours(10), 30, 1, booked:=True), Seed.Slot(D.AddDays(1).AddHours(11), 30, 2), Seed.Slot(D.AddDays(8).AddHours(11), 30, 1, booked:=True)})
        Ui.Run(Sub()
                   Dim screen = OpenWatched()
                   Pick(screen, D)
                   ' D's and D+1's weekdays are checked with 2 weeks. Within the fourteen days
                   ' after D, those weekdays fall on D+1, D+7, D+8 and D+14.
                   WeekdayBox(screen, D).Checked = True
                   WeekdayBox(screen, D.AddDays(1)).Checked = True
                   screen.txtTheNextXDays.Text = "2"
                   Assert.Equal("Red", Drawn(screen, D.AddDays(7)))
                   ' The copy overwrites D+1, D+7 and D+14 with D's hours, column 1 and only its
                   ' free 9:00 slot; the booked slot is not carried. D+8 is skipped with a message
                   ' and keeps its 7:00 opening.
                   screen.btnCopy.PerformClick()
                   Assert.Equal("Black bold", Drawn(screen, D.AddDays(7)))
                   Assert.Equal({SkippedMessage(D.AddDays(8))}, Messages())
                   For Each target In {D.AddDays(1), D.AddDays(7), D.AddDays(14)}
                       Dim copy = Day(screen, target)
                       Assert.Equal({target.AddHours(8), target.AddHours(17)}, {copy.OpenTime.Value, copy.CloseTime.Value})
                       Assert.Equal({1}, copy.cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
                       Assert.Equal({target.AddHours(9)}, screen._presenter.Data.cAppointmentList.Where(Function(a) a.StartTimeDateTime.Date = target).Select(Function(a) a.StartTimeDateTime))
                   Next
                   ' D+1's old column 2 goes to its deleted list.
                   Assert.Single(Day(screen, D.AddDays(1)).cMasterScheduleColumnDeletedList)
                   Assert.Equal(7, Day(screen, D.AddDays(8)).OpenTime.Value.Hour)
                   ' A finished copy clears the weekday boxes and the week count.
                   Assert.False(WeekdayBox(screen, D).Checked)
                   Assert.Equal("", screen.txtTheNextXDays.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyFillsTheChosenWeekdaysBetweenTwoDates()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' The start date defaults to the day after D.
                   screen.rdoCopyStarttoEnd.PerformClick()
                   Assert.Equal(D.AddDays(1), screen.DateEditCopyStart.DateTime)
                   screen.DateEditCopyEnd.Text = D.AddDays(7).ToShortDateString()
                   ' Every weekday except that of D+3 is checked. From D+1 to D+7 this yields
                   ' offsets 1, 2, 4, 5, 6 and 7, since D+7 shares D's weekday.
                   For Each offset In {0, 1, 2, 4, 5, 6}
                       WeekdayBox(screen, D.AddDays(offset)).Checked = True
                   Next
                   screen.btnCopy.PerformClick()
                   Assert.Empty(Messages())
                   Assert.Equal({1, 2, 4, 5, 6, 7}, screen._presenter.Data.cMasterScheduleList.Where(Function(m) m.isNew).Select(Function(m) (m.MasterScheduleDtDate.Value - D).Days).OrderBy(Function(n) n))
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyChecksTheWeekdaysAndTheRange()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' With no weekday and no week count, both problems are reported together.
                   screen.btnCopy.PerformClick()
                   Assert.Equal({"Choose at least one day of the week to copy to.", "The number of weeks to copy must be a whole number."}, Messages())
                   screen.chkMondays.Checked = True
                   ' 53 is refused as soon as it is typed, and again on the copy click.
                   screen.txtTheNextXDays.Text = "53"
                   Assert.Equal({"The number of weeks to copy must be from 1 to 52."}, Messages())
                   screen.btnCopy.PerformClick()
                   Assert.Equal({"The number of weeks to copy must be from 1 to 52."}, Messages())
                   screen.rdoCopyStarttoEnd.PerformClick()
                   ' An end date a year from today is refused; after all three refusals only D's
                   ' original record exists.
                   screen.DateEditCopyEnd.Text = Today.AddYears(1).ToShortDateString()
                   screen.btnCopy.PerformClick()
                   Assert.Equal({"The copy end date must be less than one year from today."}, Messages())
                   Assert.Single(screen._presenter.Data.cMasterScheduleList)
               End Sub)
    End Sub

End Class
