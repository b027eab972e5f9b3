Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' What a master schedule slot and a template slot share. Resource_ID is the scheduler's
    ''' resource text; AppointmentTypeCd and AppointmentStatusCd are its label and status. Times
    ''' are local; the ...AsSaved values keep what the service sent.
    ''' </summary>
    Public MustInherit Class cScheduleSlot
        Inherits cTrackedEntity

        Public Property ID As Guid
        Public Property Resource_ID As String
        Public Property Cln_ID As Guid
        Public Property AppointmentTypeCd As String
        Public Property WICAppointmentTypeCd As String
        Public Property Subject As String
        Public Property OverBookAllowIn As Boolean
        Public Property AppointmentStatusCd As String
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property LocalInsertDt As Date
        Public Property StartTime As Date
        Public Property StartTimeAsSaved As Date
        Public Property StartTimeDate As Date
        Public Property EndTime As Date
        Public Property EndTimeAsSaved As Date
        Public Property EndTimeDate As Date

        ''' <summary>
        ''' StartTime under the name the scheduler maps.
        ''' </summary>
        Public Property StartTimeDateTime As Date
            Get
                Return StartTime
            End Get
            Set(ByVal value As Date)
                StartTime = value
            End Set
        End Property

        ''' <summary>
        ''' EndTime under the name the scheduler maps.
        ''' </summary>
        Public Property EndTimeDateTime As Date
            Get
                Return EndTime
            End Get
            Set(ByVal value As Date)
                EndTime = value
            End Set
        End Property

    End Class

End Namespace
