Imports TALMEBEX.SystemAdmin.Scheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports Xunit

''' <summary>The screen's resource columns and resources: adding and removing columns, maintaining resources, showing columns.</summary>
Public Class ColumnTests
    Inherits ScreenTest

    ''' <summary>
    ''' Tomorrow, so every seeded day lies after today. The range checks rely on this: a To date of
    ''' today falls one day before a From of D, and the calendar leaves days before today blank.
    ''' </summary>
    Private Shared ReadOnly D As Date = Date.Today.AddDays(1)

    ''' <summary>
    ''' Queues an answer for the next column-change popup: the today-only option, then OK. Each
    ''' caller runs it before the add or delete click that raises the popup.
    ''' </summary>
    Private Shared Sub AnswerJustForToday()
        Ui.Answer(Of ColumnChangePopup)(Sub(p)
                                            p.rdoToday.PerformClick()
                                            p.btnOK.PerformClick()
                                        End Sub)
    End Sub

    <Fact>
    Public Sub AddColumnJustForToday()
        ' Two resources, but both open days start with a column for resource 1 only, so resource 2
        ' is the one free to add.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(1), 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ' Index 1 is the resource with no column yet, so adding is allowed and deleting
                   ' is not; after the add the two buttons swap.
                   screen.cboResource.SelectedIndex = 1
                   Assert.True(screen.btnAddColumn.Enabled)
                   Assert.False(screen.btnDeleteColumn.Enabled)
                   AnswerJustForToday()
                   screen.btnAddColumn.PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2"}, Columns(screen))
                   Assert.False(screen.btnAddColumn.Enabled)
                   Assert.True(screen.btnDeleteColumn.Enabled)
                   ' The next day still holds only resource 1, so the today-only answer changed no
                   ' other date.
                   Assert.Equal({1}, Day(screen, D.AddDays(1)).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveColumnOverADateRangeKeepsItWhereItHasSlots()
        ' Three open days with columns 1 and 2, and one slot in column 2 on D alone, so only D
        ' should refuse the removal.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2), Seed.OpenDay(D.AddDays(1), 8, 17, 1, 2), Seed.OpenDay(D.AddDays(2), 8, 17, 1, 2)},
                           {Seed.Slot(D.AddHours(9), 30, 2)})
        Ui.Run(Sub()
                   ' The screen shows D+1 while the range chosen below spans D and D+1, so the
                   ' change also reaches a day that is not on screen.
                   Dim screen = OpenOn(D.AddDays(1))
                   screen.cboResource.SelectedIndex = 1
                   Ui.Answer(Of ColumnChangePopup)(
                       Sub(p)
                           p.rdoChangeOnAllDatesFrom.PerformClick()
                           p.DateEditFrom.Text = D.ToShortDateString()
                           p.DateEditTo.Text = D.AddDays(1).ToShortDateString()
                           p.btnOK.PerformClick()
                       End Sub)
                   screen.btnDeleteColumn.PerformClick()
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ' One message names D, the only day in range whose column has slots; D+1 goes
                   ' ahead, so the column leaves the screen.
                   Assert.Equal({"The column has appointment slots for " & D.ToShortDateString() & " and cannot be removed. Delete its slots first."}, Messages())
                   ' D keeps both columns because of its slot. D+1 moves column 2 to its deleted
                   ' list rather than dropping it. D+2 lies outside the range and is untouched.
                   Assert.Equal({1, 2}, Day(screen, D).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
                   Assert.Equal({1}, Day(screen, D.AddDays(1)).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
                   Assert.Equal({2}, Day(screen, D.AddDays(1)).cMasterScheduleColumnDeletedList.Select(Function(c) c.SR_ID))
                   Assert.Equal({1, 2}, Day(screen, D.AddDays(2)).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
               End Sub)
    End Sub

    ''' <summary>How the date editor's calendar draws each day: Nothing when left blank, else its colour.</summary>
    Private Shared Function DrawnDays(edit As DevExpress.XtraEditors.DateEdit) As Dictionary(Of Date, String)
        Dim drawn As New Dictionary(Of Date, String)
        ' Each day the calendar paints is recorded. A day whose drawing the editor handled itself
        ' counts as blank; otherwise its fore colour name is kept. A later paint of the same day
        ' overwrites the earlier entry.
        AddHandler edit.DrawItem, Sub(s, e) drawn(e.Date) = If(e.Handled, Nothing, e.Style.ForeColor.Name)
        ' The calendar only paints while its popup exists. Drawing the popup's first control into
        ' a bitmap forces the paint that fires DrawItem for the visible days, and the bitmap
        ' itself is then discarded.
        edit.ShowPopup()
        Dim calendar = edit.PopupWindow.Controls(0)
        Using bitmap As New Bitmap(calendar.Width, calendar.Height)
            calendar.DrawToBitmap(bitmap, New Rectangle(Point.Empty, bitmap.Size))
        End Using
        ' Closing the popup again leaves the dialog as it was for the steps that follow.
        edit.ClosePopup()
        Return drawn
    End Function

    ''' <summary>
    ''' The popup's validation text sits in its one red label, and Single throws if there is none or
    ''' more than one. Trimming lets a cleared status compare equal to an empty string.
    ''' </summary>
    Private Shared Function Status(p As ColumnChangePopup) As String
        Return p.Controls.OfType(Of Label)().Single(Function(l) l.ForeColor = Color.Red).Text.Trim()
    End Function

    <Fact>
    Public Sub TheColumnChangeRangeIsCheckedBeforeTheDialogCloses()
        ' Only D is open. In the From calendar, D therefore draws black and D+1, which has no
        ' record, draws red.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   screen.cboResource.SelectedIndex = 1
                   Ui.Answer(Of ColumnChangePopup)(
                       Sub(p)
                           ' The radio click runs under German culture, and Finally restores the
                           ' previous culture even if the click throws. The dates typed below
                           ' therefore still use the thread's own short date format.
                           Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                           Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("de-DE")
                           Try
                               p.rdoChangeOnAllDatesFrom.PerformClick()
                           Finally
                               Threading.Thread.CurrentThread.CurrentCulture = culture
                           End Try
                           ' Choosing the date-range option with no From date shows the
                           ' requirement at once, before OK is pressed.
                           Assert.Equal("Change on All Dates From is required.", Status(p))
                           Dim drawn = DrawnDays(p.DateEditFrom)
                           Assert.Equal({"Black", "Red"}, {drawn(D), drawn(D.AddDays(1))})
                           ' Days before today are drawn by the editor itself, so none of them
                           ' carries a colour.
                           Assert.All(drawn.Where(Function(k) k.Key < Date.Today), Sub(k) Assert.Null(k.Value))
                           ' OK with From still blank does not close the dialog; the status checks
                           ' below still run against the same popup.
                           p.btnOK.PerformClick()
                           p.DateEditFrom.Text = D.ToShortDateString()
                           p.btnOK.PerformClick()
                           Assert.Equal("Change on All Dates To is required.", Status(p))
                           ' 366 days after a From of D is one day past the 365-day limit.
                           p.DateEditTo.Text = D.AddDays(366).ToShortDateString()
                           p.btnOK.PerformClick()
                           Assert.Equal("Change on All Dates To must be within 365 days of Changed on All Dates From.", Status(p))
                           ' Today is one day before a From of D, which is tomorrow, so this
                           ' triggers the order check instead of the span check.
                           p.DateEditTo.Text = Date.Today.ToShortDateString()
                           p.btnOK.PerformClick()
                           Assert.Equal("Change on All Dates To must not be before Changed on All Dates From.", Status(p))
                           ' Going back to today-only clears the status and disables the range
                           ' dates.
                           p.rdoToday.PerformClick()
                           Assert.Equal("", Status(p))
                           Assert.False(p.DateEditFrom.Enabled)
                           p.btnCancel.PerformClick()
                       End Sub)
                   ' Cancel was chosen, so the add click leaves the columns unchanged.
                   screen.btnAddColumn.PerformClick()
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
               End Sub)
    End Sub

    <Fact>
    Public Sub AddColumnOnAllFutureDatesSkipsClosedDays()
        ' Open days on D, on D+3 and on the day a year and a day after D, each with column 1; D+1
        ' and D+2 have no record.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1), Seed.OpenDay(D.AddDays(3), 8, 17, 1), Seed.OpenDay(D.AddYears(1).AddDays(1), 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   screen.cboResource.SelectedIndex = 1
                   Ui.Answer(Of ColumnChangePopup)(
                       Sub(p)
                           p.rdoChangeOnAllFutureDates.PerformClick()
                           p.btnOK.PerformClick()
                       End Sub)
                   screen.btnAddColumn.PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2"}, Columns(screen))
                   ' The all-future answer reaches D+3. D+1 gains no record, and the day a year
                   ' and a day ahead keeps only column 1, so both kinds of day are passed over.
                   Assert.Equal({1, 2}, Day(screen, D.AddDays(3)).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
                   Assert.Null(Day(screen, D.AddDays(1)))
                   Assert.Equal({1}, Day(screen, D.AddYears(1).AddDays(1)).cMasterScheduleColumnList.Select(Function(c) c.SR_ID))
               End Sub)
    End Sub

    <Fact>
    Public Sub AClickInTheGridPicksTheColumnsResource()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' The screen opens with resource 1 selected. Clicking the 9:00 cell of column 2
                   ' moves both the column combo and the resource selector to resource 2. Delete
                   ' becomes enabled because that column exists on D.
                   Assert.Equal(1, screen.cboResource.SelectedValue)
                   Scheduler(screen).ClickCell(D.AddHours(9), 2)
                   Assert.Equal(2, screen.cboResource.SelectedValue)
                   Assert.Equal("Room 2", screen.cboResourceSelector.Text)
                   Assert.True(screen.btnDeleteColumn.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub MaintainResourcesOpensAndClosesOnlyWithValidNames()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' With a duplicate name, trying to close the resource popup keeps it open and
                   ' shows the uniqueness message. The date navigator stays disabled while the
                   ' name is invalid.
                   screen.PopupContainerEdit1.ShowPopup()
                   Assert.True(screen.PopupContainerControlResource.Visible)
                   screen.txtResourceName.Text = "Room 2"
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Assert.True(screen.PopupContainerControlResource.Visible)
                   Assert.Equal({"Resource Name must be unique."}, Messages())
                   Assert.False(screen.DateNavigator1.Enabled)
                   ' A blank name is refused the same way, with the required message.
                   screen.txtResourceName.Text = ""
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Assert.Equal({"Resource Name is required."}, Messages())
                   ' A unique name closes the popup, re-enables the navigator and renames the
                   ' first column's header.
                   screen.txtResourceName.Text = "Nurse Ann"
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Assert.False(screen.PopupContainerControlResource.Visible)
                   Assert.Empty(Messages())
                   Assert.True(screen.DateNavigator1.Enabled)
                   Assert.Equal({"Nurse Ann", "Room 2"}, Columns(screen))
               End Sub)
    End Sub

    <Fact>
    Public Sub AddResourceSavesAndOffersTheNewOneToName()
        SaveMasterSchedule({Seed.Resource("Nurse Amy")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   ' An unsaved change to the open time, used below to show that adding a resource
                   ' saves pending edits with it.
                   screen.TimeEditOpen.Text = "09:00 AM"
                   screen.PopupContainerEdit1.ShowPopup()
                   ' Answering No to the confirmation leaves the resource list with its single
                   ' entry.
                   Ui.AnswerMessageBox(DialogResult.No)
                   screen.btnAddResource.PerformClick()
                   Assert.Single(screen._presenter.Data.cScheduleResourceList)
                   ' Answering Yes saves: the stored schedule now has the placeholder resource and
                   ' the 9:00 open time, and the popup stays open on the new entry.
                   Dim shown = Ui.AnswerMessageBox(DialogResult.Yes)
                   screen.btnAddResource.PerformClick()
                   Assert.Equal({"Confirmation", "Add a new resource? The changes made so far will be saved with it."}, {shown.Caption, shown.Text})
                   Assert.True(screen.PopupContainerControlResource.Visible)
                   Assert.Equal("<Available Resource>", screen.txtResourceName.Text)
                   Dim stored = Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic)
                   Assert.Equal({"Nurse Amy", "<Available Resource>"}, stored.ScheduleResourceList.Select(Function(r) r.DisplayText))
                   Assert.Equal(9, stored.MasterScheduleList.Single().OpenTime.Value.Hour)
                   ' Renaming the placeholder and closing the popup also updates the column
                   ' combo's items.
                   screen.txtResourceName.Text = "Room 2"
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2"}, screen.cboResource.Items.Cast(Of cScheduleResource)().Select(Function(r) r.DisplayText))
               End Sub)
    End Sub

    <Fact>
    Public Sub EditingAResourceSetsItsNameTypeLanguageAndStaffPerson()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   screen.PopupContainerEdit1.ShowPopup()
                   ' Index 1 is the second resource. Each combo is focused before its value is
                   ' set. Choosing staff entry 2 replaces the resource name with that person's
                   ' name.
                   screen.cboResourceSelector.SelectedIndex = 1
                   screen.cboIntelligentType.Focus()
                   screen.cboIntelligentType.SelectedValue = "RCRT"
                   screen.cboLanguage.Focus()
                   screen.cboLanguage.SelectedValue = "SPA"
                   screen.cboStaffPerson.Focus()
                   screen.cboStaffPerson.SelectedIndex = 2
                   Assert.Equal("Ben Okafor", screen.txtResourceName.Text)
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Dim r = screen._presenter.Data.cScheduleResourceList(1)
                   Assert.Equal({"Ben Okafor", "RCRT", "SPA"}, {r.DisplayText, r.AppointmentTypeCd, r.SpokenLanguageCd})
                   ' The resource stores the id of the chosen staff entry, not only its name.
                   Assert.Equal(Guid.Parse("e99f8c00-50fe-4bda-a9a1-4210ed203502"), r.StfP_ID)
                   screen.PopupContainerEdit1.ShowPopup()
                   ' Index 0 in each combo clears the value: type, language and staff id all
                   ' become Nothing, while the name typed afterwards is kept.
                   screen.cboIntelligentType.SelectedIndex = 0
                   screen.cboLanguage.SelectedIndex = 0
                   screen.cboStaffPerson.SelectedIndex = 0
                   screen.txtResourceName.Text = "Room 2"
                   screen.btnMaintainResourcesPopupClose.PerformClick()
                   Assert.Equal({"Room 2", Nothing, Nothing}, {r.DisplayText, r.AppointmentTypeCd, r.SpokenLanguageCd})
                   Assert.Null(r.StfP_ID)
                   ' Saving and reading back shows that the rename reached the store.
                   ClickMenu("&File", "&Save")
                   Assert.Equal({"Nurse Amy", "Room 2"}, Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic).ScheduleResourceList.Select(Function(x) x.DisplayText))
                   ' A staff name longer than 50 characters is cut to its first 50 when it becomes
                   ' the resource name, ending mid-word.
                   screen._presenter.StaffPerson(3).FirstLastName = "Carla Nguyen-Fitzgerald-Oyelaran, Clinical Nutritionist"
                   screen.PopupContainerEdit1.ShowPopup()
                   screen.cboStaffPerson.Focus()
                   screen.cboStaffPerson.SelectedIndex = 3
                   Assert.Equal("Carla Nguyen-Fitzgerald-Oyelaran, Clinical Nutriti", screen.txtResourceName.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub OnADayWithNoRecordANewResourceStaysCurrent()
        ' No schedule is seeded, so the screen opens on a day with no record.
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   screen.PopupContainerEdit1.ShowPopup()
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   ' The first add creates a resource, and the typed name "Room A" stays with it
                   ' after focus moves to the selector.
                   screen.btnAddResource.PerformClick()
                   screen.txtResourceName.Text = "Room A"
                   screen.cboResourceSelector.Focus()
                   Ui.AnswerMessageBox(DialogResult.Yes)
                   ' The second add opens a new placeholder and makes it current. The later name
                   ' and staff choice go to that placeholder, so the first resource keeps "Room A"
                   ' and the second takes the staff name in place of "Second".
                   screen.btnAddResource.PerformClick()
                   Assert.Equal("<Available Resource>", screen.txtResourceName.Text)
                   screen.txtResourceName.Text = "Second"
                   screen.cboStaffPerson.Focus()
                   screen.cboStaffPerson.SelectedIndex = 2
                   Assert.Equal({"Room A", "Ben Okafor"}, screen._presenter.Data.cScheduleResourceList.Select(Function(r) r.DisplayText))
               End Sub)
    End Sub

    <Fact>
    Public Sub MovingToAResourceWithNoStaffPersonKeepsBothNames()
        ' The first resource is tied to a staff person; the second is not.
        Dim ben = Seed.Resource("Ben Okafor")
        ben.StfP_ID = Guid.Parse("e99f8c00-50fe-4bda-a9a1-4210ed203502")
        SaveMasterSchedule({ben, Seed.Resource("Room A")}, {Seed.OpenDay(D, 8, 17, 1)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   screen.PopupContainerEdit1.ShowPopup()
                   screen.cboResourceSelector.Focus()
                   ' Moving to the second resource shows its own name. Moving back changes neither
                   ' name and raises no message.
                   screen.cboResourceSelector.SelectedIndex = 1
                   Assert.Equal("Room A", screen.txtResourceName.Text)
                   screen.cboResourceSelector.SelectedIndex = 0
                   Assert.Equal({"Ben Okafor", "Room A"}, screen._presenter.Data.cScheduleResourceList.Select(Function(r) r.DisplayText))
                   Assert.Empty(Messages())
               End Sub)
    End Sub

    <Fact>
    Public Sub AResourceInUseCannotBeDeleted()
        ' Four resources; D starts with column 1 only.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2"), Seed.Resource("Room 3"), Seed.Resource("Spare")}, {Seed.OpenDay(D, 8, 17, 1)})
        SaveTemplates(Seed.Template("Morning", 8, 12))
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   screen.cboResource.SelectedIndex = 1
                   ' Resource 2 gets a column on D. Then, in template mode, resource 3 gets a
                   ' column in the template. Indexes 0, 1 and 2 are thus each in use in a
                   ' different way, and only index 3 is free.
                   AnswerJustForToday()
                   screen.btnAddColumn.PerformClick()
                   screen.cboMode.SelectedValue = "TMPL"
                   screen.cboResource.SelectedIndex = 2
                   screen.btnAddColumn.PerformClick()
                   screen.PopupContainerEdit1.ShowPopup()
                   ' Select is lazy, and ToArray runs the lambdas in order. Each message box
                   ' answer is therefore queued just before the delete click that shows it, and
                   ' each caption and text is captured.
                   Dim refusals = {0, 1, 2}.Select(Function(i)
                                                       Dim shown = Ui.AnswerMessageBox(DialogResult.OK)
                                                       screen.cboResourceSelector.SelectedIndex = i
                                                       screen.btnDeleteResource.PerformClick()
                                                       Return shown.Caption & ": " & shown.Text
                                                   End Function).ToArray()
                   Assert.Equal({"Resource In Use: This resource is used by resource columns and cannot be deleted.",
                                 "Resource In Use: This resource is used on " & D.ToShortDateString() & " and cannot be deleted. Remove its column from " & D.ToShortDateString() & " first.",
                                 "Resource In Use: This resource is used in template Morning and cannot be deleted. Remove its column from template Morning first."}, refusals)
                   ' The unused resource goes to the deleted list rather than vanishing, and the
                   ' selector falls back to the first resource.
                   screen.cboResourceSelector.SelectedIndex = 3
                   screen.btnDeleteResource.PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2", "Room 3"}, screen._presenter.Data.cScheduleResourceList.Select(Function(r) r.DisplayText))
                   Assert.Equal({"Spare"}, screen._presenter.Data.cScheduleResourceDeletedList.Select(Function(r) r.DisplayText))
                   Assert.Equal("Nurse Amy", screen.txtResourceName.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ColumnsCanBeHiddenAndShownAgain()
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {Seed.OpenDay(D, 8, 17, 1, 2)})
        Ui.Run(Sub()
                   Dim screen = OpenOn(D)
                   Dim chooser = screen.ResourcesPopupCheckedListBoxControl1
                   ' The chooser lists both resources checked, and unchecking one hides its column
                   ' at once.
                   chooser.ShowPopup()
                   Dim list = chooser.ResourcesCheckedListBoxControl
                   Assert.Equal({"Nurse Amy", "Room 2"}, {list.Items(0).ToString(), list.Items(1).ToString()})
                   list.SetItemChecked(0, False)
                   Assert.Equal({"Room 2"}, Columns(screen))
                   Dim buttons = list.Parent.Controls.OfType(Of DevExpress.XtraEditors.SimpleButton)().ToArray()
                   Assert.Equal({"Select All", "Unselect All"}, buttons.Select(Function(b) b.Text))
                   ' The second button unselects all, leaving at most the "(Any)" column; the
                   ' first button then selects all again.
                   buttons(1).PerformClick()
                   Assert.Empty(Columns(screen).Where(Function(c) c <> "(Any)"))
                   buttons(0).PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2"}, Columns(screen))
                   ' After closing and reopening, the list's parent still holds three controls,
                   ' the list and its two buttons, so reopening adds no second pair of buttons.
                   chooser.ClosePopup()
                   chooser.ShowPopup()
                   Assert.Equal(3, list.Parent.Controls.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub TemplateColumnsAreAddedAndRemovedWithoutAskingForDates()
        ' No master days. The template has column 1 with a 9:00 slot, which blocks removing that
        ' column.
        SaveMasterSchedule({Seed.Resource("Nurse Amy"), Seed.Resource("Room 2")}, {})
        Dim morning = Seed.Template("Morning", 8, 12, 1)
        Seed.TemplateSlot(morning, 9, 30, 1)
        SaveTemplates(morning)
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   screen.cboMode.SelectedValue = "TMPL"
                   screen.cboResource.SelectedIndex = 1
                   ' No popup answer is queued here, because adding and removing template columns
                   ' asks for no dates.
                   screen.btnAddColumn.PerformClick()
                   Assert.Equal({"Nurse Amy", "Room 2"}, Columns(screen))
                   screen.cboResource.SelectedIndex = 0
                   ' Column 1 is refused because of its template slot; column 2, just added, is
                   ' then removed.
                   screen.btnDeleteColumn.PerformClick()
                   Assert.Equal({"The column has appointment slots for the template ""Morning"" and cannot be removed. Delete its slots first."}, Messages())
                   screen.cboResource.SelectedIndex = 1
                   screen.btnDeleteColumn.PerformClick()
                   Assert.Equal({"Nurse Amy"}, Columns(screen))
                   ClickMenu("&File", "&Save")
                   ' Saving stores the template with column 1 only.
                   Assert.Equal({1}, Proxy.GetSchedulerTemplatesByClinicID(Seed.HomeClinic).TemplateScheduleList.Single().TemplateScheduleColumnList.Select(Function(c) c.SR_ID))
               End Sub)
    End Sub

End Class
