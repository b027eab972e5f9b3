Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.SystemAdminSchedulerProxyService

''' <summary>Opens the Master Schedule/Template screen from the shell's menu, as a user does.</summary>
Public MustInherit Class ScreenTest
    Inherits ShellTest

    Protected ReadOnly Property Proxy As ISystemAdminSchedulerProxyService
        Get
            Return Window.RootWorkItem.Services.Get(Of ISystemAdminSchedulerProxyService)(True)
        End Get
    End Property

    Protected Function OpenScreen() As COSTemplateForm
        ClickMenu("&Scheduler", "&Master Schedule/Template")
        Return Window.MainWorkspace.Controls.OfType(Of COSTemplateForm)().Single()
    End Function

    ''' <summary>Opens the screen and picks the day in its date navigator.</summary>
    Protected Function OpenOn(d As Date) As COSTemplateForm
        Dim screen = OpenScreen()
        Pick(screen, d)
        Return screen
    End Function

    ''' <summary>Picks the days from first to last, or the first alone, in the date navigator.</summary>
    Protected Shared Sub Pick(screen As COSTemplateForm, first As Date, Optional last As Date? = Nothing)
        screen.DateNavigator1.SelectDays(first, If(last, first))
    End Sub

    Protected Shared Function Scheduler(screen As COSTemplateForm) As DevExpress.XtraScheduler.SchedulerControl
        Return screen.Controls.Find("SchedulerControl", True).OfType(Of DevExpress.XtraScheduler.SchedulerControl)().Single()
    End Function

    ''' <summary>The captions of the resource columns the scheduler shows.</summary>
    Protected Shared Function Columns(screen As COSTemplateForm) As String()
        Return Scheduler(screen).ViewInfo.Columns.Select(Function(c) c.Resource.Caption).ToArray()
    End Function

    ''' <summary>The messages the shell shows.</summary>
    Protected Function Messages() As String()
        Return Window.Messages.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>The day's record in the screen's master schedule, or Nothing.</summary>
    Protected Shared Function Day(screen As COSTemplateForm, d As Date) As cMasterSchedule
        Return screen._presenter.Data.cMasterScheduleList.SingleOrDefault(Function(m) m.MasterScheduleDtDate = d)
    End Function

    ''' <summary>Stores rows for the home clinic in the scheduler service, as an earlier session saved them.</summary>
    Protected Sub SaveMasterSchedule(resources As ScheduleResource(), days As MasterSchedule(), Optional slots As Appointment() = Nothing)
        Dim held = Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic)
        Proxy.SaveMasterScheduleByClinicID(Seed.HomeClinic, New MasterScheduleDataSetEntity With {
            .ServiceMessages = {}, .ScheduleResourceList = resources, .MasterScheduleList = days, .AppointmentList = If(slots, {}),
            .MasterScheduleUpdateHistoryList = held.MasterScheduleUpdateHistoryList, .ScheduleResourceDeletedList = {},
            .MasterScheduleDeletedList = {}, .AppointmentDeletedList = {}, .MasterScheduleUpdateHistoryDeletedList = {}})
    End Sub

    Protected Sub SaveTemplates(ParamArray templates As TemplateSchedule())
        Proxy.SaveTemplateByClinicID(Seed.HomeClinic, New TemplateDataSetEntity With {.ServiceMessages = {}, .TemplateScheduleList = templates, .TemplateScheduleDeletedList = {}})
    End Sub
End Class

''' <summary>
''' New service rows for the home clinic. Resources saved to a clinic never saved get the ids 1, 2, ...
''' in the order given.
''' </summary>
Public Module Seed
    Public ReadOnly HomeClinic As Guid = Guid.Parse("b3c317ca-71df-4ff9-aa56-7cf0e5edd0a9")
    Public ReadOnly SecondClinic As Guid = Guid.Parse("66a01d00-dfbf-41f7-864c-4e4371771357")

    Public Function Resource(name As String, Optional wicType As String = Nothing) As ScheduleResource
        Return New ScheduleResource With {.isNew = True, .ID = Guid.NewGuid(), .Cln_ID = HomeClinic, .DisplayText = name, .AppointmentTypeCd = wicType}
    End Function

    ''' <summary>An open day from open to close o'clock, with a column for each resource id.</summary>
    Public Function OpenDay(day As Date, open As Integer, close As Integer, ParamArray resourceIds As Integer()) As MasterSchedule
        Dim id = Guid.NewGuid()
        Return New MasterSchedule With {.isNew = True, .Id = id, .Cln_ID = HomeClinic, .MasterScheduleDt = day.Date,
            .OpenTime = day.Date.AddHours(open), .CloseTime = day.Date.AddHours(close), .MasterScheduleColumnDeletedList = {},
            .MasterScheduleColumnList = resourceIds.Select(Function(r) New MasterScheduleColumn With {.isNew = True, .ID = Guid.NewGuid(), .MS_Id = id, .SR_ID = r, .DisplayText = "Resource " & r}).ToArray()}
    End Function

    ''' <summary>An open WIC slot in one resource's column; a booked one has a family.</summary>
    Public Function Slot(start As Date, minutes As Integer, resourceId As Integer, Optional wicType As String = "CERT", Optional booked As Boolean = False) As Appointment
        Return New Appointment With {.isNew = True, .ID = Guid.NewGuid(), .Cln_ID = HomeClinic, .StartTime = start, .EndTime = start.AddMinutes(minutes),
            .Resource_ID = ResourceXml(resourceId), .AppointmentTypeCd = "0", .WICAppointmentTypeCd = wicType, .Subject = "Open Slot",
            .AppointmentStatusCd = "0", .OverBookAllowIn = True, .BFam_ID = If(booked, Guid.NewGuid(), New Guid?())}
    End Function

    ''' <summary>A template open from open to close o'clock on the template day, with columns for the resource ids.</summary>
    Public Function Template(name As String, open As Integer, close As Integer, ParamArray resourceIds As Integer()) As TemplateSchedule
        Dim id = Guid.NewGuid()
        Return New TemplateSchedule With {.isNew = True, .Id = id, .Cln_ID = HomeClinic, .Name = name,
            .OpenTime = TemplateDay.AddHours(open), .CloseTime = TemplateDay.AddHours(close), .TemplateAppointmentList = {},
            .TemplateScheduleColumnDeletedList = {}, .TemplateAppointmentDeletedList = {},
            .TemplateScheduleColumnList = resourceIds.Select(Function(r) New TemplateScheduleColumn With {.isNew = True, .ID = Guid.NewGuid(), .TS_Id = id, .SR_ID = r}).ToArray()}
    End Function

    Public Function TemplateSlot(template As TemplateSchedule, hour As Integer, minutes As Integer, resourceId As Integer, Optional wicType As String = "CERT") As TemplateAppointment
        Dim slot As New TemplateAppointment With {.isNew = True, .ID = Guid.NewGuid(), .Cln_ID = HomeClinic, .TS_ID = template.Id,
            .StartTime = TemplateDay.AddHours(hour), .EndTime = TemplateDay.AddHours(hour).AddMinutes(minutes), .Resource_ID = ResourceXml(resourceId),
            .AppointmentTypeCd = "0", .WICAppointmentTypeCd = wicType, .Subject = "Open Slot", .OverBookAllowIn = True}
        template.TemplateAppointmentList = template.TemplateAppointmentList.Concat({slot}).ToArray()
        Return slot
    End Function

    ''' <summary>The day the screen shows templates on.</summary>
    Public ReadOnly TemplateDay As New Date(1900, 1, 1)

    Public Function ResourceXml(resourceId As Integer) As String
        Return String.Format("<ResourceIds><ResourceId Type=""System.Int32"" Value=""{0}"" /></ResourceIds>", resourceId)
    End Function
End Module
