Imports TALMEBEX.SystemAdmin.Scheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports Xunit

''' <summary>The screen's day templates: choosing one, saving a day as one, copying, applying, removing and clearing.</summary>
Public Class TemplateTests
    Inherits ScreenTest

    ''' <summary>
    ''' Tomorrow at midnight. The apply test builds day2 to day4 as the three days after it.
    ''' </summary>
    Private Shared ReadOnly Day1 As Date = Date.Today.AddDays(1)

    ''' <summary>The start times of the slots the scheduler shows.</summary>
    Private Shared Function Slots(screen As COSTemplateForm) As Date()
        ' Reads what the grid draws rather than the presenter's data. Template slots come out on
        ' Seed.TemplateDay.
        Return Scheduler(screen).ViewInfo.Appointments.Select(Function(a) a.Appointment.Start).ToArray()
    End Function

    Private Shared Function Templates(screen As COSTemplateForm) As List(Of cTemplateSchedule)
        ' In these tests entry 0 is Morning and entry 1 is Afternoon, matching the template
        ' combo's indexes.
        Return screen._presenter.TemplateData.cTemplateScheduleList
    End Function

    ''' <summary>Opens the screen on two templates: Morning (8-12, Nurse Amy, a 9:00 slot) and Afternoon (13-17, Room 2, a 14:00 slot).</summary>
    Private Function OpenOnTemplates(Optional templateMode As Boolean = True) As COSTemplateForm
        ' Morning's slot is 30 minutes at 9:00 on column 1, and Afternoon's is 20 minutes at 14:00
        ' on column 2. Passing False keeps the screen on the dated schedule instead of template
        ' mode.
        Dim morning = Seed.Template("Morning", 8, 12, 1)
        Seed.TemplateSlot(morning, 9, 30, 1)
        Dim afternoon = Seed.Template("Afternoon", 13, 17, 2)
        Seed.TemplateSlot(afternoon, 14, 20, 2)
        SaveTemplates(morning, afternoon)
        Dim screen = OpenScreen()
        If templateMode Then screen.cboMode.SelectedValue = "TMPL"
        Return screen
    End Function

    ''' <summary>Saves through the shell's menu, then loads the clinic again by switching away and back.</summary>
    Private Sub SaveAndReload(screen As COSTemplateForm)
        ClickMenu("&File", "&Save")
        ' The asserts that follow a switch to the second clinic and back check the reloaded data,
        ' not the copy that was being edited.
        screen.cboLAClinic.SelectedValue = Seed.SecondClinic
        screen.cboLAClinic.SelectedValue = Seed.HomeClinic
    End Sub

    Private Shared Sub AnswerName(name As String)
        ' The answer must be set up before the button that opens the name popup is pressed.
        Ui.Answer(Of TemplateNamePopup)(Sub(p)
                                            p.txtTemplateName.Text = name
                                            p.btnOK.PerformClick()
                                        End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingATemplateShowsItsDayToEdit()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {})
        Ui.Run(Sub()
                   Dim screen = OpenOnTemplates()
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ' Selecting index 1 (Afternoon) switches the day shown: open, 1 PM to 5 PM,
                   ' Room 2 only, with its 14:00 slot.
                   screen.cboTemplate.SelectedIndex = 1
                   Assert.Equal("Afternoon", screen.cboTemplate.Text)
                   Assert.True(screen.rdbOpen.Checked)
                   Assert.Equal("01:00 PM", screen.TimeEditOpen.Text)
                   Assert.Equal("05:00 PM", screen.TimeEditClose.Text)
                   Assert.Equal({"Room 2"}, Columns(screen))
                   Assert.Equal({Seed.TemplateDay.AddHours(14)}, Slots(screen))
                   Assert.Empty(Messages())
                   ' Editing the close time writes straight into the selected template: Morning
                   ' stays at 12 while Afternoon becomes 18.
                   screen.TimeEditClose.EditValue = Seed.TemplateDay.AddHours(18)
                   Assert.Equal({12, 18}, Templates(screen).Select(Function(t) t.CloseTime.Value.Hour))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsTemplateMakesTheSelectedDayANamedTemplate()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(Day1, 8, 17, 1)},
                           {Seed.Slot(Day1.AddHours(9), 30, 1), Seed.Slot(Day1.AddHours(10), 30, 1, booked:=True)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(Day1)
                   AnswerName("Clinic day")
                   screen.btnSaveAsTemplate.PerformClick()
                   Assert.Equal("Clinic day", screen.cboTemplate.Text)
                   Assert.True(screen.grpTemplate.Enabled)
                   ' Day1+1 has no open day, so saving it as a template yields a closed template
                   ' whose reason is "Closed".
                   Pick(screen, Day1.AddDays(1))
                   AnswerName("Day off")
                   screen.btnSaveAsTemplate.PerformClick()
                   SaveAndReload(screen)
                   Assert.Equal("Closed", Templates(screen).Single(Function(t) t.Name = "Day off").ClosedReason)
                   Dim template = Templates(screen).Single(Function(t) t.Name = "Clinic day")
                   ' The day is moved onto Seed.TemplateDay: the 8-to-17 hours, the single column
                   ' and the 9:00 slot come across, but the booked 10:00 slot is left out.
                   Assert.Equal({Seed.TemplateDay.AddHours(8), Seed.TemplateDay.AddHours(17)}, {template.OpenTime.Value, template.CloseTime.Value})
                   Assert.Equal({1}, template.cTemplateScheduleColumnList.Select(Function(c) c.SR_ID))
                   Assert.Equal({Seed.TemplateDay.AddHours(9)}, template.cTemplateAppointmentList.Select(Function(a) a.StartTime))
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyMakesTheCurrentTemplateANewTemplate()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {})
        Ui.Run(Sub()
                   Dim screen = OpenOnTemplates()
                   AnswerName("Early")
                   ' Copy duplicates the current template (Morning) under the new name, with its
                   ' hours, column and slot. After the reload there are three templates.
                   screen.btnTemplateSaveas.PerformClick()
                   Assert.Equal("Early", screen.cboTemplate.Text)
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   Assert.Equal({Seed.TemplateDay.AddHours(9)}, Slots(screen))
                   SaveAndReload(screen)
                   Dim early = Templates(screen).Single(Function(t) t.Name = "Early")
                   Assert.Equal(3, Templates(screen).Count)
                   Assert.Equal(8, early.OpenTime.Value.Hour)
                   Assert.Equal({1}, early.cTemplateScheduleColumnList.Select(Function(c) c.SR_ID))
                   Assert.Equal({Seed.TemplateDay.AddHours(9)}, early.cTemplateAppointmentList.Select(Function(a) a.StartTime))
               End Sub)
    End Sub

    <Fact>
    Public Sub ApplyGivesTheVisibleDaysTheTemplateAndSkipsBookedDays()
        Dim day2 = Day1.AddDays(1), day3 = Day1.AddDays(2), day4 = Day1.AddDays(3)
        ' Day1 and day2 are open 10 to 15 on Room 2, and day2 holds a booked slot. Day3 and day4
        ' have no schedule.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(Day1, 10, 15, 2), Seed.OpenDay(day2, 10, 15, 2)},
                           {Seed.Slot(Day1.AddHours(11), 30, 2), Seed.Slot(day2.AddHours(11), 30, 2, booked:=True)})
        Ui.Run(Sub()
                   Dim screen = OpenOnTemplates(templateMode:=False)
                   ' Day1 to day3 are the visible days. Applying Morning gives Day1 and day3 the
                   ' hours 8 to 12, Nurse Amy and one 9:00 slot, replacing Day1's old 11:00 slot.
                   ' Day2 is skipped with a message because of its booked slot.
                   Pick(screen, Day1, day3)
                   screen.btnTemplateApply.PerformClick()
                   Assert.Equal({day2.ToShortDateString() & " was skipped because it has booked appointments."}, Messages())
                   Assert.Equal("08:00 AM", screen.TimeEditOpen.Text)
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   Assert.Equal({Day1.AddHours(9)}, Slots(screen))
                   ' Afternoon is then applied to day4 alone, which opens it at 1 PM with Room 2.
                   screen.cboTemplate.SelectedIndex = 1
                   Pick(screen, day4)
                   screen.btnTemplateApply.PerformClick()
                   Assert.Equal("01:00 PM", screen.TimeEditOpen.Text)
                   Assert.Equal({"Room 2"}, Columns(screen))
                   SaveAndReload(screen)
                   Dim data = screen._presenter.Data
                   For Each d In {Day1, day3}
                       Dim ms = data.cMasterScheduleList.Single(Function(m) m.MasterScheduleDtDate = d)
                       Assert.Equal({d.AddHours(8), d.AddHours(12)}, {ms.OpenTime.Value, ms.CloseTime.Value})
                       Assert.Equal({1}, ms.cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
                       Assert.Equal({d.AddHours(9)}, data.cAppointmentList.Where(Function(a) a.StartTime.Date = d).Select(Function(a) a.StartTime))
                   Next
                   ' After the save, the skipped day2 still has only its own Room 2 column.
                   Assert.Equal({2}, data.cMasterScheduleList.Single(Function(m) m.MasterScheduleDtDate = day2).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveDropsTheCurrentTemplate()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {})
        Ui.Run(Sub()
                   Dim screen = OpenOnTemplates()
                   AnswerName("Late")
                   screen.btnTemplateSaveas.PerformClick()
                   ' Removing the current template selects another one: deleting the new Late
                   ' shows Afternoon, and deleting Afternoon shows Morning.
                   screen.btnTemplateDelete.PerformClick()
                   Assert.Equal("Afternoon", screen.cboTemplate.Text)
                   Assert.Equal({"Room 2"}, Columns(screen))
                   screen.btnTemplateDelete.PerformClick()
                   Assert.Equal("Morning", screen.cboTemplate.Text)
                   SaveAndReload(screen)
                   Assert.Equal({"Morning"}, Templates(screen).Select(Function(t) t.Name))
                   ' Removing the last template disables the template group and hides the grid.
                   screen.btnTemplateDelete.PerformClick()
                   Assert.False(screen.grpTemplate.Enabled)
                   Assert.False(Scheduler(screen).Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearAsksThenRemovesTheTemplatesColumnsAndSlots()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {})
        Ui.Run(Sub()
                   Dim screen = OpenOnTemplates()
                   ' Cancel on the confirmation leaves the template's column in place. OK clears
                   ' it: the day is marked closed and its column and slot are gone, both on screen
                   ' and after the save.
                   Ui.AnswerMessageBox(DialogResult.Cancel)
                   screen.btnTemplateClear.PerformClick()
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ' The returned object records the caption and text of the message box that was
                   ' answered.
                   Dim shown = Ui.AnswerMessageBox(DialogResult.OK)
                   screen.btnTemplateClear.PerformClick()
                   Assert.Equal("Confirm Clear", shown.Caption)
                   Assert.StartsWith("Clear the template?", shown.Text)
                   Assert.True(screen.rdbClosed.Checked)
                   Assert.DoesNotContain("Nurse Amy", Columns(screen))
                   Assert.Empty(Slots(screen))
                   screen.txtClosedReason.Text = "Not in use"
                   SaveAndReload(screen)
                   Dim morning = Templates(screen).Single(Function(t) t.Name = "Morning")
                   Assert.Empty(morning.cTemplateScheduleColumnList)
                   Assert.Empty(morning.cTemplateAppointmentList)
               End Sub)
    End Sub

    <Fact>
    Public Sub TemplateNameIsRequiredAndUnique()
        Ui.Run(Sub()
                   ' No master schedule is saved here, so only the two templates from
                   ' OpenOnTemplates exist.
                   Dim screen = OpenOnTemplates()
                   ' The popup is expected to show the required-name message when it opens.
                   ' "Morning" with trailing spaces is refused as a duplicate, so names are
                   ' compared after trimming.
                   Ui.Answer(Of TemplateNamePopup)(Sub(p)
                                                       Assert.Equal({"Template Name is required."}, Messages())
                                                       p.txtTemplateName.Text = "Morning  "
                                                       p.btnOK.PerformClick()
                                                       Assert.Equal({"Template Name must be unique."}, Messages())
                                                   End Sub)
                   ' The popup is expected to stay open after the refused OK, and this second
                   ' answer cancels it. No template is added and the messages are cleared.
                   Ui.Answer(Of TemplateNamePopup)(Sub(p)
                                                       p.btnCancel.Focus()
                                                       p.btnCancel.PerformClick()
                                                   End Sub)
                   screen.btnTemplateSaveas.PerformClick()
                   Assert.Equal(2, Templates(screen).Count)
                   Assert.Empty(Messages())
               End Sub)
    End Sub

End Class
