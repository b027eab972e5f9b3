Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A named day template with its resource columns and slots.
    ''' </summary>
    Public Class cTemplateSchedule
        Inherits cScheduleDay

        ''' <summary>
        ''' Shown as each template's entry in the template selector.
        ''' </summary>
        Public Property Name As String
        ''' <summary>
        ''' The lists start empty, not Nothing; any new, changed or deleted entry in them makes
        ''' CheckIfSaveNeeded true even when the template row itself is unchanged.
        ''' </summary>
        Public Property cTemplateScheduleColumnList As New ClientList(Of cTemplateScheduleColumn)
        Public Property cTemplateScheduleColumnDeletedList As New ClientList(Of cTemplateScheduleColumn)
        Public Property cTemplateAppointmentList As New ClientList(Of cTemplateAppointment)
        Public Property cTemplateAppointmentDeletedList As New ClientList(Of cTemplateAppointment)

    End Class

End Namespace
