Imports System.ComponentModel
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports Xunit

''' <summary>
''' The Facts pin down the change tracking of the client rows: what counts as new or changed, what
''' RemoveUnchanged keeps, and what CheckIfSaveNeeded sees. The helpers LoadedMasterSchedule,
''' LoadedTemplates, Saved and ModuleTranslators supply the loaded data.
''' </summary>
Public Class ChangeTrackingTests

    <Fact>
    Public Sub LoadedRowsAreNeitherNewNorChanged()
        Dim master = LoadedMasterSchedule()
        Dim templates = LoadedTemplates()
        Dim rows = master.cMasterScheduleList.Cast(Of cTrackedEntity)().
            Concat(master.cMasterScheduleList.SelectMany(Function(ms) ms.cMasterScheduleColumnList)).
            Concat(master.cAppointmentList).Concat(master.cScheduleResourceList).Concat(master.cMasterScheduleUpdateHistoryList).
            Concat(templates.cTemplateScheduleList).
            Concat(templates.cTemplateScheduleList.SelectMany(Function(ts) ts.cTemplateScheduleColumnList)).
            Concat(templates.cTemplateScheduleList.SelectMany(Function(ts) ts.cTemplateAppointmentList)).ToList()

        ' The terms follow the Concat order above: 3 days, their 9 columns, 3 slots, 3 resources,
        ' 3 history rows, 3 templates, their 9 columns and their 9 slots, 42 rows in all. A change
        ' to the loaded data must change this sum.
        Assert.Equal(3 + 9 + 3 + 3 + 3 + 3 + 9 + 9, rows.Count)
        ' The row's type name is the failure message, so a failing row tells which kind of row
        ' kept a flag set.
        Assert.All(rows, Sub(r) Assert.False(r.isNew OrElse r.isChanged, r.GetType().Name))
    End Sub

    <Fact>
    Public Sub AnEditMarksTheRowChangedUntilItIsUndoneAlsoThroughTheDateTimeNames()
        Dim day = LoadedMasterSchedule().cMasterScheduleList(0)
        Dim slot = LoadedMasterSchedule().cAppointmentList(0)
        Dim template = LoadedTemplates().cTemplateScheduleList(0)
        Dim templateSlot = template.cTemplateAppointmentList(0)

        ' The time edits go through the DateTime-named properties, so these asserts show that
        ' those setters feed the same tracking as the plain time properties used for the undo
        ' below.
        day.cMasterScheduleColumnList(0).DisplayText = "Room 2"
        day.OpenTimeDateTime = day.OpenTimeDateTime.AddHours(1)
        slot.StartTimeDateTime = slot.StartTimeDateTime.AddMinutes(30)
        template.CloseTimeDateTime = template.CloseTimeDateTime.AddHours(-1)
        templateSlot.EndTimeDateTime = templateSlot.EndTimeDateTime.AddMinutes(15)
        Assert.True(day.cMasterScheduleColumnList(0).isChanged)
        Assert.True(day.isChanged)
        Assert.True(slot.isChanged)
        Assert.True(template.isChanged)
        Assert.True(templateSlot.isChanged)

        ' Setting OpenTime and StartTime back to their loaded values clears isChanged, so a row
        ' counts as changed only while it differs from what was loaded. day.isChanged also falls
        ' back to False although its first column still holds "Room 2", so a column's own change
        ' does not mark its day.
        day.OpenTime = day.OpenTime.Value.AddHours(-1)
        slot.StartTime = slot.StartTime.AddMinutes(-30)
        Assert.False(day.isChanged)
        Assert.False(slot.isChanged)
    End Sub

    <Fact>
    Public Sub EmptyTextWhereThereWasNoneIsNoChange()
        Dim stored = Saved(Of MasterScheduleDataSetEntity)(False)
        ' The stored holiday name is made Nothing before translation, so the loaded day starts
        ' with no text at all.
        stored.MasterScheduleList(0).HolidayName = Nothing
        Dim day = ModuleTranslators().Translate(Of cMasterScheduleDataSetEntity)(stored).cMasterScheduleList(0)

        day.HolidayName = ""

        ' Nothing and "" count as the same value here, so giving the day empty text leaves it
        ' unchanged.
        Assert.False(day.isChanged)
    End Sub

    <Fact>
    Public Sub RowsMadeInTheClientAreNewAndOnlySlotsWithABookedFamilyAreReal()
        Dim stored = Saved(Of MasterScheduleDataSetEntity)(False)
        ' Clearing BFam_ID on the second stored slot is what makes slots(1) not real below, while
        ' slots(0) keeps its stored booked family and is real.
        stored.AppointmentList(1).BFam_ID = Nothing
        Dim slots = ModuleTranslators().Translate(Of cMasterScheduleDataSetEntity)(stored).cAppointmentList
        ' A row built in the client starts new but not changed, even with an ID set. With no
        ' booked family it is not a real appointment.
        Dim fresh As New cAppointment With {.ID = Guid.NewGuid(), .AppointmentStatusCd = "0"}

        Assert.True(fresh.isNew)
        Assert.False(fresh.isChanged)
        Assert.False(fresh.IsARealAppointment())
        Assert.True(slots(0).IsARealAppointment())
        Assert.False(slots(1).IsARealAppointment())
    End Sub

    <Fact>
    Public Sub RemoveUnchangedKeepsOnlyWhatTheSaveSends()
        Dim data = LoadedMasterSchedule()
        Dim days = data.cMasterScheduleList.ToList()
        ' Each list gets unchanged, changed, deleted and added rows, so that RemoveUnchanged's
        ' rule is checked for every kind.
        days(0).ClosedReason = "Closed"
        days(1).cMasterScheduleColumnList(0).SR_ID += 1
        days(2).cMasterScheduleColumnDeletedList.Add(days(2).cMasterScheduleColumnList(0))
        days(2).cMasterScheduleColumnList.RemoveAt(0)
        ' A day translated from a stored row counts as loaded, not new, so RemoveUnchanged drops
        ' it although it was added after loading.
        data.cMasterScheduleList.Add(ModuleTranslators().Translate(Of cMasterSchedule)(Saved(Of MasterSchedule)(False)))
        Dim newDay As New cMasterSchedule()
        data.cMasterScheduleList.Add(newDay)
        Dim slots = data.cAppointmentList.ToList()
        slots(0).Note = "Moved"
        data.cAppointmentDeletedList.Add(slots(1))
        data.cAppointmentList.Remove(slots(1))
        Dim newSlot As New cAppointment()
        data.cAppointmentList.Add(newSlot)
        Dim resource = data.cScheduleResourceList(1)
        resource.DisplayText = "Room 2"
        Dim history = data.cMasterScheduleUpdateHistoryList(0)
        history.ModifyStfpID = Guid.NewGuid()

        data.RemoveUnchanged()

        ' days(0) stays for its own edit, days(1) for a changed column, days(2) for a deleted
        ' column, and newDay because it is new. The translated day is gone.
        Assert.Equal({days(0), days(1), days(2), newDay}, data.cMasterScheduleList)
        Assert.Equal({slots(0), newSlot}, data.cAppointmentList)
        ' The deleted slot stays in the deleted list so the save still sends the deletion. Of the
        ' slots list only slots(0) and newSlot remain, and the untouched third slot is dropped.
        Assert.Equal({slots(1)}, data.cAppointmentDeletedList)
        ' Only the renamed resource of the three survives, and the history row is kept for its new
        ' ModifyStfpID.
        Assert.Equal({resource}, data.cScheduleResourceList)
        Assert.Equal({history}, data.cMasterScheduleUpdateHistoryList)
    End Sub

    <Fact>
    Public Sub MasterScheduleNeedsSavingAfterAnyChangeTheChangeCheckSeesButNotForTheHistory()
        ' Each edit is applied alone to a fresh load. The deletions add to a deleted list without
        ' taking the row out of its own list, so the check must look at the deleted lists
        ' themselves.
        Dim edits As New List(Of Action(Of cMasterScheduleDataSetEntity)) From {
            Sub(d) d.cAppointmentDeletedList.Add(d.cAppointmentList(0)),
            Sub(d) d.cMasterScheduleDeletedList.Add(d.cMasterScheduleList(0)),
            Sub(d) d.cScheduleResourceDeletedList.Add(d.cScheduleResourceList(0)),
            Sub(d) d.cMasterScheduleList(0).HolidayName = "New Year",
            Sub(d) d.cMasterScheduleList.Add(New cMasterSchedule()),
            Sub(d) d.cMasterScheduleList(0).cMasterScheduleColumnDeletedList.Add(d.cMasterScheduleList(0).cMasterScheduleColumnList(0)),
            Sub(d) d.cMasterScheduleList(0).cMasterScheduleColumnList.Add(New cMasterScheduleColumn()),
            Sub(d) d.cAppointmentList(0).Subject = "Open Slot",
            Sub(d) d.cScheduleResourceList(0).SpokenLanguageCd = "ES"}
        ' A history-only change, a new ModifyStfpID, must not ask for a save by itself, unlike
        ' every entry in edits.
        Dim history = LoadedMasterSchedule()
        history.cMasterScheduleUpdateHistoryList(0).ModifyStfpID = Guid.NewGuid()

        Assert.False(LoadedMasterSchedule().CheckIfSaveNeeded())
        Assert.False(history.CheckIfSaveNeeded())
        For i = 0 To edits.Count - 1
            Dim data = LoadedMasterSchedule()
            edits(i)(data)
            ' The edit's index is the failure message, naming which entry of edits the check
            ' missed.
            Assert.True(data.CheckIfSaveNeeded(), "edit " & i)
        Next
    End Sub

    <Fact>
    Public Sub TemplatesNeedSavingAfterAnyChangeTheChangeCheckSees()
        ' Each entry is applied alone to a fresh load, as for the master schedule. Several reach
        ' only a template's columns or slots, so the check must look below the template rows.
        Dim edits As New List(Of Action(Of cTemplateDataSetEntity)) From {
            Sub(d) d.cTemplateScheduleDeletedList.Add(d.cTemplateScheduleList(0)),
            Sub(d) d.cTemplateScheduleList(0).Name = "Winter",
            Sub(d) d.cTemplateScheduleList.Add(New cTemplateSchedule()),
            Sub(d) d.cTemplateScheduleList(0).cTemplateAppointmentDeletedList.Add(d.cTemplateScheduleList(0).cTemplateAppointmentList(0)),
            Sub(d) d.cTemplateScheduleList(0).cTemplateScheduleColumnDeletedList.Add(d.cTemplateScheduleList(0).cTemplateScheduleColumnList(0)),
            Sub(d) d.cTemplateScheduleList(0).cTemplateScheduleColumnList(0).SR_ID += 1,
            Sub(d) d.cTemplateScheduleList(0).cTemplateAppointmentList.Add(New cTemplateAppointment())}

        Assert.False(LoadedTemplates().CheckIfSaveNeeded())
        For i = 0 To edits.Count - 1
            Dim data = LoadedTemplates()
            edits(i)(data)
            Assert.True(data.CheckIfSaveNeeded(), "edit " & i)
        Next
    End Sub

    <Fact>
    Public Sub DaysSortNewestFirstAndAreFoundByTheirExactDate()
        Dim days = LoadedMasterSchedule().cMasterScheduleList
        Dim stored = days.ToList()
        Dim found As cMasterSchedule = Nothing

        ' Descending SortField gives the loaded order reversed, so the days load in ascending
        ' SortField order.
        days.SortList("SortField", ListSortDirection.Descending)
        Assert.Equal({stored(2), stored(1), stored(0)}, days)

        ' FindFirstInTheList matches the hashtable's MasterScheduleDt exactly. The same date one
        ' minute later finds nothing, and found is then reset to Nothing rather than left as
        ' stored(1).
        days.FindFirstInTheList(New Hashtable From {{"MasterScheduleDt", stored(1).MasterScheduleDt.Value}}, found)
        Assert.Same(stored(1), found)
        days.FindFirstInTheList(New Hashtable From {{"MasterScheduleDt", stored(1).MasterScheduleDt.Value.AddMinutes(1)}}, found)
        Assert.Null(found)
    End Sub

End Class
