Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.Services.WICAppointmentDetails.BusinessObjects

Namespace SystemAdminSchedulerProxyService

    ''' <summary>
    ''' The scheduler web service: loads and saves a clinic's master schedule and templates.
    ''' </summary>
    Public Interface ISystemAdminSchedulerProxyService

        Function GetWICAppointmentDetails() As WICAppointmentDetailsDataSetEntity

        Function GetSchedulerMasterScheduleByClinicID(ByVal clinicId As Guid) As MasterScheduleDataSetEntity

        Function GetSchedulerTemplatesByClinicID(ByVal clinicId As Guid) As TemplateDataSetEntity

        ''' <summary>
        ''' Applies the new, changed and deleted rows and returns the clinic's master schedule as
        ''' stored.
        ''' </summary>
        Function SaveMasterScheduleByClinicID(ByVal clinicId As Guid, ByVal masterSchedule As MasterScheduleDataSetEntity) As MasterScheduleDataSetEntity

        ''' <summary>
        ''' Applies the new, changed and deleted rows and returns the clinic's templates as stored.
        ''' </summary>
        Function SaveTemplateByClinicID(ByVal clinicId As Guid, ByVal templates As TemplateDataSetEntity) As TemplateDataSetEntity

    End Interface

End Namespace
