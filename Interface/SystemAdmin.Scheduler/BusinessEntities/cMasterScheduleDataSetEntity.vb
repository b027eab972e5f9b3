Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A clinic's master schedule: its days, resources, appointment slots and update history, each
    ''' with the list of rows deleted since it was loaded.
    ''' </summary>
    Public Class cMasterScheduleDataSetEntity
        Implements IDisposable

        Public Property cServiceMessages As New ClientList(Of String)
        Public Property cMasterScheduleList As New ClientList(Of cMasterSchedule)
        Public Property cMasterScheduleDeletedList As New ClientList(Of cMasterSchedule)
        Public Property cScheduleResourceList As New ClientList(Of cScheduleResource)
        Public Property cScheduleResourceDeletedList As New ClientList(Of cScheduleResource)
        Public Property cAppointmentList As New ClientList(Of cAppointment)
        Public Property cAppointmentDeletedList As New ClientList(Of cAppointment)
        Public Property cMasterScheduleUpdateHistoryList As New ClientList(Of cMasterScheduleUpdateHistory)
        Public Property cMasterScheduleUpdateHistoryDeletedList As New ClientList(Of cMasterScheduleUpdateHistory)

        ''' <summary>
        ''' True when a row was deleted, or a day (with its columns), slot or resource is new or
        ''' changed. The update history does not count.
        ''' </summary>
        Public Function CheckIfSaveNeeded() As Boolean
            Return cAppointmentDeletedList.Count <> 0 OrElse cMasterScheduleDeletedList.Count <> 0 OrElse cScheduleResourceDeletedList.Count <> 0 OrElse
                   cMasterScheduleList.Any(AddressOf IsDayToSave) OrElse cAppointmentList.Any(AddressOf cTrackedEntity.Edited) OrElse
                   cScheduleResourceList.Any(AddressOf cTrackedEntity.Edited)
        End Function

        ''' <summary>
        ''' Keeps only what a save sends: new and changed slots, resources and history rows, and the
        ''' days that are new or changed or whose columns are. Deleted lists are kept as they are.
        ''' </summary>
        Public Sub RemoveUnchanged()
            cAppointmentList.RemoveAll(Function(a) Not cTrackedEntity.Edited(a))
            cScheduleResourceList.RemoveAll(Function(r) Not cTrackedEntity.Edited(r))
            cMasterScheduleUpdateHistoryList.RemoveAll(Function(h) Not cTrackedEntity.Edited(h))
            cMasterScheduleList.RemoveAll(Function(ms) Not IsDayToSave(ms))
        End Sub

        Private Shared Function IsDayToSave(ByVal ms As cMasterSchedule) As Boolean
            Return cTrackedEntity.Edited(ms) OrElse ms.cMasterScheduleColumnDeletedList.Count <> 0 OrElse ms.cMasterScheduleColumnList.Any(AddressOf cTrackedEntity.Edited)
        End Function

        ''' <summary>
        ''' Releases the lists; views bound to them keep them until they are bound again.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            cServiceMessages = Nothing
            cMasterScheduleList = Nothing
            cMasterScheduleDeletedList = Nothing
            cScheduleResourceList = Nothing
            cScheduleResourceDeletedList = Nothing
            cAppointmentList = Nothing
            cAppointmentDeletedList = Nothing
            cMasterScheduleUpdateHistoryList = Nothing
            cMasterScheduleUpdateHistoryDeletedList = Nothing
        End Sub

    End Class

End Namespace
