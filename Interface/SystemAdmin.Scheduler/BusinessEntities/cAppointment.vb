Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' An appointment slot of the master schedule. Times are local; the ...AsSaved values keep
    ''' what the service sent.
    ''' </summary>
    Public Class cAppointment
        Inherits cAuditedEntity

        Public Property ID As Guid
        Public Property BFam_ID As Guid?
        Public Property Resource_ID As String
        Public Property AppointmentTypeCd As String
        Public Property WICAppointmentTypeCd As String
        Public Property Subject As String
        Public Property OverBookAllowIn As Boolean
        Public Property WalkInIn As Boolean
        Public Property ExceedProcStandardIn As Boolean
        Public Property ProcStandardReasonCd As String
        Public Property Note As String
        Public Property MaxStudentNr As Integer?
        Public Property UpdatedMaxStudentNr As Integer?
        Public Property OverBookReason As String
        Public Property AppointmentStatusCd As String
        Public Property RescheduledReason As String
        Public Property Stfp_ID As Guid?
        Public Property Org_ID As Guid?
        Public Property NEClass_ID As Guid?
        Public Property AutoDialResult As String
        Public Property AutoDialPhoneNr As String
        Public Property AutoDialResponse As String
        Public Property Cln_ID As Guid
        Public Property StartTime As Date
        Public Property StartTimeAsSaved As Date
        Public Property StartTimeDate As Date
        Public Property EndTime As Date
        Public Property EndTimeAsSaved As Date
        Public Property EndTimeDate As Date
        Public Property AutoDialFileDt As Date?
        Public Property AutoDialFileDtAsSaved As Date?
        Public Property AutoDialFileDtDate As Date?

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

        ''' <summary>
        ''' True when a family is booked into the slot.
        ''' </summary>
        Public Function IsARealAppointment() As Boolean
            Return BFam_ID.HasValue
        End Function

    End Class

End Namespace
