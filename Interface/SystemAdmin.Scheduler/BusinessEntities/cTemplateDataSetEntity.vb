Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A clinic's named day templates and the templates deleted since they were loaded.
    ''' </summary>
    Public Class cTemplateDataSetEntity

        Public Property cServiceMessages As New ClientList(Of String)
        Public Property cTemplateScheduleList As New ClientList(Of cTemplateSchedule)
        Public Property cTemplateScheduleDeletedList As New ClientList(Of cTemplateSchedule)

        ''' <summary>
        ''' True when a template was deleted, or a template, one of its columns or slots is new or
        ''' changed, or it has deleted columns or slots.
        ''' </summary>
        Public Function CheckIfSaveNeeded() As Boolean
            Return cTemplateScheduleDeletedList.Count <> 0 OrElse cTemplateScheduleList.Any(
                Function(ts) cTrackedEntity.Edited(ts) OrElse ts.cTemplateAppointmentDeletedList.Count <> 0 OrElse ts.cTemplateScheduleColumnDeletedList.Count <> 0 OrElse
                             ts.cTemplateScheduleColumnList.Any(AddressOf cTrackedEntity.Edited) OrElse ts.cTemplateAppointmentList.Any(AddressOf cTrackedEntity.Edited))
        End Function

    End Class

End Namespace
