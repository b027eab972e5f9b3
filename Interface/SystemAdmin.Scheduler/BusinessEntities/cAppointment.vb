Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' An appointment slot of the master schedule.
    ''' </summary>
    Public Class cAppointment
        Inherits cScheduleSlot

        ''' <summary>
        ''' IsARealAppointment checks only whether this has a value. Setting it back to Nothing
        ''' makes the slot count as not booked again.
        ''' </summary>
        Public Property BFam_ID As Guid?
        Public Property WalkInIn As Boolean
        Public Property ExceedProcStandardIn As Boolean
        Public Property ProcStandardReasonCd As String
        Public Property Note As String
        Public Property MaxStudentNr As Integer?
        Public Property UpdatedMaxStudentNr As Integer?
        Public Property OverBookReason As String
        Public Property RescheduledReason As String
        Public Property Stfp_ID As Guid?
        Public Property Org_ID As Guid?
        Public Property NEClass_ID As Guid?
        Public Property AutoDialResult As String
        Public Property AutoDialPhoneNr As String
        Public Property AutoDialResponse As String
        Public Property AutoDialFileDt As Date?
        ''' <summary>
        ''' Appointment has none of AutoDialFileDtAsSaved, AutoDialFileDtDate, ModifiedUserName,
        ''' ModifiedDate, LocalModifiedDt or LocalModifiedDate. These properties exist only on this
        ''' class, so no Appointment carries their values.
        ''' </summary>
        Public Property AutoDialFileDtAsSaved As Date?
        Public Property AutoDialFileDtDate As Date?
        Public Property ModifyStfpID As Guid
        Public Property ModifiedUserName As String
        Public Property ModifyDt As Date
        ''' <summary>
        ''' ModifiedDate and LocalModifiedDate are Strings that sit beside the Dates ModifyDt and
        ''' LocalModifiedDt. Nothing here keeps each pair in step.
        ''' </summary>
        Public Property ModifiedDate As String
        Public Property LocalModifiedDt As Date
        Public Property LocalModifiedDate As String

        ''' <summary>
        ''' True when a family is booked into the slot.
        ''' </summary>
        Public Function IsARealAppointment() As Boolean
            Return BFam_ID.HasValue
        End Function

    End Class

End Namespace
