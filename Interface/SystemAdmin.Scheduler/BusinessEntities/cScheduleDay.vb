Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' What a clinic day and a day template share: open, closed or a holiday, and the open and
    ''' close times. Times are local; the ...AsSaved values keep what the service sent.
    ''' </summary>
    Public MustInherit Class cScheduleDay
        Inherits cAuditedEntity

        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property ClosedReason As String
        Public Property HolidayName As String
        Public Property OpenTime As Date?
        Public Property OpenTimeAsSaved As Date?
        Public Property OpenTimeDate As Date?
        Public Property CloseTime As Date?
        Public Property CloseTimeAsSaved As Date?
        Public Property CloseTimeDate As Date?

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

    End Class

End Namespace
