' Stand-in for the scheduler web service: keeps each clinic's master schedule and templates while the
' program runs; the WIC appointment durations come from the stand-in data file.
Imports System.Reflection
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.Services.WICAppointmentDetails.BusinessObjects
Imports TALMEBEX.StandIn

Namespace SystemAdminSchedulerProxyService.Services

    ''' <summary>
    ''' Rows go in and come out as copies, so callers never share objects with the store. Times are
    ''' kept and returned in UTC.
    ''' </summary>
    Public Class SystemAdminSchedulerProxy
        Implements ISystemAdminSchedulerProxyService

        Private ReadOnly _masterSchedules As New Dictionary(Of Guid, MasterScheduleDataSetEntity)
        Private ReadOnly _templates As New Dictionary(Of Guid, TemplateDataSetEntity)

        Public Function GetWICAppointmentDetails() As WICAppointmentDetailsDataSetEntity Implements ISystemAdminSchedulerProxyService.GetWICAppointmentDetails
            Return New WICAppointmentDetailsDataSetEntity With {.AppointmentDurationList = StandInData.Root.<AppointmentDurations>.<AppointmentDuration>.Select(
                Function(d) New AppointmentDuration With {.Cln_ID = Guid.Parse(d.@ClinicID), .AppointmentTypeCd = d.@AppointmentTypeCd,
                                                          .ExpectedDurationCd = CInt(d.@ExpectedDurationCd), .ShortName = d.@ShortName}).ToArray()}
        End Function

        Public Function GetSchedulerMasterScheduleByClinicID(ByVal clinicId As Guid) As MasterScheduleDataSetEntity Implements ISystemAdminSchedulerProxyService.GetSchedulerMasterScheduleByClinicID
            Return Reply(clinicId, 0)
        End Function

        Public Function GetSchedulerTemplatesByClinicID(ByVal clinicId As Guid) As TemplateDataSetEntity Implements ISystemAdminSchedulerProxyService.GetSchedulerTemplatesByClinicID
            Return CType(Copy(HeldTemplates(clinicId)), TemplateDataSetEntity)
        End Function

        ''' <summary>
        ''' Refuses the save (Status 1) when the sent update-history row does not carry the stored
        ''' ModifyDt, i.e. someone saved since the sender loaded; the stored row names who.
        ''' </summary>
        Public Function SaveMasterScheduleByClinicID(ByVal clinicId As Guid, ByVal masterSchedule As MasterScheduleDataSetEntity) As MasterScheduleDataSetEntity Implements ISystemAdminSchedulerProxyService.SaveMasterScheduleByClinicID
            Dim held = HeldMasterSchedule(clinicId)
            Dim stamp = held.MasterScheduleUpdateHistoryList(0)
            Dim sentStamp = masterSchedule.MasterScheduleUpdateHistoryList.FirstOrDefault()
            If sentStamp IsNot Nothing Then
                If sentStamp.ModifyDt <> stamp.ModifyDt Then Return Reply(clinicId, 1)
                stamp.ModifyStfpID = sentStamp.ModifyStfpID
                stamp.ModifyDt = Date.UtcNow
            End If
            Dim nextResourceId = held.ScheduleResourceList.Select(Function(r) r.Resource_Id).DefaultIfEmpty().Max() + 1
            held.ScheduleResourceList = Apply(held.ScheduleResourceList, masterSchedule.ScheduleResourceList, masterSchedule.ScheduleResourceDeletedList,
                                              Sub(r)
                                                  r.Resource_Id = nextResourceId
                                                  nextResourceId += 1
                                              End Sub)
            held.MasterScheduleList = Apply(held.MasterScheduleList, masterSchedule.MasterScheduleList, masterSchedule.MasterScheduleDeletedList)
            held.AppointmentList = Apply(held.AppointmentList, masterSchedule.AppointmentList, masterSchedule.AppointmentDeletedList)
            Return Reply(clinicId, 0)
        End Function

        Public Function SaveTemplateByClinicID(ByVal clinicId As Guid, ByVal templates As TemplateDataSetEntity) As TemplateDataSetEntity Implements ISystemAdminSchedulerProxyService.SaveTemplateByClinicID
            Dim held = HeldTemplates(clinicId)
            held.TemplateScheduleList = Apply(held.TemplateScheduleList, templates.TemplateScheduleList, templates.TemplateScheduleDeletedList)
            Return CType(Copy(held), TemplateDataSetEntity)
        End Function

        ''' <summary>
        ''' A clinic never saved has no rows and one update-history row.
        ''' </summary>
        Private Function HeldMasterSchedule(ByVal clinicId As Guid) As MasterScheduleDataSetEntity
            If Not _masterSchedules.ContainsKey(clinicId) Then
                _masterSchedules(clinicId) = New MasterScheduleDataSetEntity With {
                    .ServiceMessages = {}, .MasterScheduleList = {}, .ScheduleResourceList = {}, .AppointmentList = {},
                    .MasterScheduleUpdateHistoryList = {New MasterScheduleUpdateHistory With {.Id = Guid.NewGuid(), .Cln_ID = clinicId, .ModifyDt = Date.UtcNow}}}
            End If
            Return _masterSchedules(clinicId)
        End Function

        Private Function HeldTemplates(ByVal clinicId As Guid) As TemplateDataSetEntity
            If Not _templates.ContainsKey(clinicId) Then
                _templates(clinicId) = New TemplateDataSetEntity With {.ServiceMessages = {}, .TemplateScheduleList = {}}
            End If
            Return _templates(clinicId)
        End Function

        ''' <summary>
        ''' The clinic's master schedule with each resource's UsageCnt: the number of stored master
        ''' schedule and template columns that use it.
        ''' </summary>
        Private Function Reply(ByVal clinicId As Guid, ByVal status As Integer) As MasterScheduleDataSetEntity
            Dim result = CType(Copy(HeldMasterSchedule(clinicId)), MasterScheduleDataSetEntity)
            result.Status = status
            Dim usedIds = result.MasterScheduleList.SelectMany(Function(ms) ms.MasterScheduleColumnList.Select(Function(c) c.SR_ID)).Concat(
                HeldTemplates(clinicId).TemplateScheduleList.SelectMany(Function(ts) ts.TemplateScheduleColumnList.Select(Function(c) c.SR_ID)))
            For Each r In result.ScheduleResourceList
                r.UsageCnt = usedIds.Count(Function(id) id = r.Resource_Id)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Removes the deleted rows, replaces the sent rows that are stored (by ID, with everything
        ''' they hold as sent) and adds the new ones, passing each added copy to added.
        ''' </summary>
        Private Shared Function Apply(Of T)(ByVal held As T(), ByVal sent As T(), ByVal deleted As T(), Optional ByVal added As Action(Of T) = Nothing) As T()
            Dim rows = held.ToList()
            For Each row In deleted
                rows.RemoveAll(Function(h) Member(h, "ID").Equals(Member(row, "ID")))
            Next
            For Each row In sent
                Dim index = rows.FindIndex(Function(h) Member(h, "ID").Equals(Member(row, "ID")))
                Dim stored = CType(Copy(row), T)
                If index >= 0 Then
                    rows(index) = stored
                ElseIf CBool(Member(row, "isNew")) Then
                    added?.Invoke(stored)
                    rows.Add(stored)
                End If
            Next
            Return rows.ToArray()
        End Function

        Private Shared Function Member(ByVal row As Object, ByVal name As String) As Object
            Return row.GetType().GetProperty(name, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance).GetValue(row, Nothing)
        End Function

        ''' <summary>
        ''' A deep copy as the store keeps and returns rows: saved (neither new nor changed), with no
        ''' deleted rows, and times in UTC: a local time is converted, the schedule's day is kept as
        ''' a date.
        ''' </summary>
        Private Shared Function Copy(ByVal source As Object, Optional ByVal isDay As Boolean = False) As Object
            If source Is Nothing OrElse TypeOf source Is String Then Return source
            If TypeOf source Is Date Then Return If(isDay, Date.SpecifyKind(CDate(source), DateTimeKind.Utc), CDate(source).ToUniversalTime())
            Dim type = source.GetType()
            If type.IsArray Then
                Dim items = DirectCast(source, Array)
                Dim result = Array.CreateInstance(type.GetElementType(), items.Length)
                For i = 0 To items.Length - 1
                    result.SetValue(Copy(items.GetValue(i)), i)
                Next
                Return result
            End If
            If type.IsValueType Then Return source
            Dim copied = Activator.CreateInstance(type)
            For Each p In type.GetProperties()
                If p.Name.EndsWith("DeletedList") Then
                    p.SetValue(copied, Array.CreateInstance(p.PropertyType.GetElementType(), 0), Nothing)
                ElseIf p.Name <> "isNew" AndAlso p.Name <> "isChanged" Then
                    p.SetValue(copied, Copy(p.GetValue(source, Nothing), p.Name = "MasterScheduleDt"), Nothing)
                End If
            Next
            Return copied
        End Function

    End Class

End Namespace
