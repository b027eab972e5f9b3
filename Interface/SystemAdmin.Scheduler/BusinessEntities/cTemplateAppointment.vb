Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' An appointment slot of a template; its AppointmentStatusCd is not saved.
    ''' </summary>
    Public Class cTemplateAppointment
        Inherits cScheduleSlot

        Public Property TS_ID As Guid

    End Class

End Namespace
