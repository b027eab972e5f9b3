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
        ''' The kept rows go into new lists; RestoreUnchanged puts the old ones back.
        ''' </summary>
        Public Sub RemoveUnchanged()
            _beforeRemove = CType(MemberwiseClone(), cMasterScheduleDataSetEntity)
            cAppointmentList = New ClientList(Of cAppointment)(cAppointmentList.Where(AddressOf cTrackedEntity.Edited))
            cScheduleResourceList = New ClientList(Of cScheduleResource)(cScheduleResourceList.Where(AddressOf cTrackedEntity.Edited))
            cMasterScheduleUpdateHistoryList = New ClientList(Of cMasterScheduleUpdateHistory)(cMasterScheduleUpdateHistoryList.Where(AddressOf cTrackedEntity.Edited))
            cMasterScheduleList = New ClientList(Of cMasterSchedule)(cMasterScheduleList.Where(AddressOf IsDayToSave))
        End Sub

        Private _beforeRemove As cMasterScheduleDataSetEntity

        ''' <summary>
        ''' Gives back every row after a RemoveUnchanged whose save failed; otherwise does nothing.
        ''' </summary>
        Public Sub RestoreUnchanged()
            If _beforeRemove Is Nothing Then Return
            cAppointmentList = _beforeRemove.cAppointmentList
            cScheduleResourceList = _beforeRemove.cScheduleResourceList
            cMasterScheduleUpdateHistoryList = _beforeRemove.cMasterScheduleUpdateHistoryList
            cMasterScheduleList = _beforeRemove.cMasterScheduleList
            _beforeRemove = Nothing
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
