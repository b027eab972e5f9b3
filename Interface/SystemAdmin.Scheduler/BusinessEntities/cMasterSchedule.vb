Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' One clinic day with its resource columns. MasterScheduleDt is the local time of the stored
    ''' day; MasterScheduleDtDate is the stored day's date.
    ''' </summary>
    Public Class cMasterSchedule
        Inherits cScheduleDay

        Public Property MasterScheduleDt As Date?
        Public Property MasterScheduleDtAsSaved As Date?
        Public Property MasterScheduleDtDate As Date?
        Public Property cMasterScheduleColumnList As New ClientList(Of cMasterScheduleColumn)
        Public Property cMasterScheduleColumnDeletedList As New ClientList(Of cMasterScheduleColumn)

        ''' <summary>
        ''' The day, for ordering the days.
        ''' </summary>
        Public ReadOnly Property SortField As Date
            Get
                Return MasterScheduleDtDate.GetValueOrDefault()
            End Get
        End Property

    End Class

End Namespace
