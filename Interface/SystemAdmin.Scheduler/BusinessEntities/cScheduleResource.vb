Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A clinic resource that days use as a column. Resource_Id is the scheduler's resource id;
    ''' AppointmentTypeCd is the WIC appointment type the resource takes.
    ''' </summary>
    Public Class cScheduleResource
        Inherits cAuditedEntity

        Public Property ID As Guid
        Public Property Resource_Id As Integer
        Public Property DisplayText As String
        Public Property StfP_ID As Guid?
        Public Property AppointmentTypeCd As String
        Public Property SpokenLanguageCd As String
        Public Property Cln_ID As Guid
        Public Property UsageCnt As Integer?

    End Class

End Namespace
