Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' One clinic day: open, closed or a holiday, its open and close times and its resource
    ''' columns. Times are local; the ...AsSaved values keep what the service sent.
    ''' </summary>
    Public Class cMasterSchedule
        Inherits cAuditedEntity

        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property ClosedReason As String
        Public Property HolidayName As String
        Public Property MasterScheduleDt As Date?
        Public Property MasterScheduleDtAsSaved As Date?
        Public Property MasterScheduleDtDate As Date?
        Public Property OpenTime As Date?
        Public Property OpenTimeAsSaved As Date?
        Public Property OpenTimeDate As Date?
        Public Property CloseTime As Date?
        Public Property CloseTimeAsSaved As Date?
        Public Property CloseTimeDate As Date?
        Public Property cMasterScheduleColumnList As New ClientList(Of cMasterScheduleColumn)
        Public Property cMasterScheduleColumnDeletedList As New ClientList(Of cMasterScheduleColumn)

        ''' <summary>
        ''' OpenTime under another name; the minimum date when there is none.
        ''' </summary>
        Public Property OpenTimeDateTime As Date
            Get
                Return OpenTime.GetValueOrDefault()
            End Get
            Set(ByVal value As Date)
                OpenTime = value
            End Set
        End Property

        ''' <summary>
        ''' CloseTime under another name; the minimum date when there is none.
        ''' </summary>
        Public Property CloseTimeDateTime As Date
            Get
                Return CloseTime.GetValueOrDefault()
            End Get
            Set(ByVal value As Date)
                CloseTime = value
            End Set
        End Property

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
