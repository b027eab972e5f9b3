Namespace Services.SystemAdministration.BusinessObjects

    ''' <summary>
    ''' A clinic's master schedule as the scheduler service sends and receives it. Status is not
    ''' 0 when the service refused a save.
    ''' </summary>
    Public Class MasterScheduleDataSetEntity
        Implements IDisposable

        Public Property SessionID As Guid
        Public Property Status As Integer
        ''' <summary>
        ''' This array can be Nothing as well as empty, so check for both before reading it.
        ''' </summary>
        Public Property ServiceMessages As String()
        ''' <summary>
        ''' Every list here is a plain array that starts as Nothing. Through
        ''' EntityTranslatorService, a Nothing array comes back as Nothing, and an empty array comes
        ''' back as an empty array of the target element type.
        ''' </summary>
        Public Property MasterScheduleList As MasterSchedule()
        ''' <summary>
        ''' This array is separate from MasterScheduleList. Nothing in these classes stops the same
        ''' item from appearing in both.
        ''' </summary>
        Public Property MasterScheduleDeletedList As MasterSchedule()
        Public Property ScheduleResourceList As ScheduleResource()
        ''' <summary>
        ''' This deleted array is paired with ScheduleResourceList in the same way, with no check
        ''' between the two.
        ''' </summary>
        Public Property ScheduleResourceDeletedList As ScheduleResource()
        Public Property AppointmentList As Appointment()
        ''' <summary>
        ''' This array is paired with AppointmentList, and nothing here keeps an item out of both.
        ''' </summary>
        Public Property AppointmentDeletedList As Appointment()
        Public Property MasterScheduleUpdateHistoryList As MasterScheduleUpdateHistory()
        Public Property MasterScheduleUpdateHistoryDeletedList As MasterScheduleUpdateHistory()

        ''' <summary>
        ''' The data set holds nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class MasterSchedule
        ''' <summary>
        ''' isNew and isChanged are plain settable flags with no logic in these classes. Whatever
        ''' builds or edits an item must set them itself.
        ''' </summary>
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property ClosedReason As String
        Public Property HolidayName As String
        Public Property InsertStfpID As Guid
        ''' <summary>
        ''' InsertDt and ModifyDt are Date, not Date?, so an unset one reads as Date's default value
        ''' rather than Nothing. In this class only MasterScheduleDt, OpenTime and CloseTime can
        ''' hold Nothing.
        ''' </summary>
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
        Public Property MasterScheduleDt As Date?
        Public Property OpenTime As Date?
        Public Property CloseTime As Date?
        ''' <summary>
        ''' Each MasterSchedule carries its own pair of column arrays. Both are Nothing until they
        ''' are set.
        ''' </summary>
        Public Property MasterScheduleColumnList As MasterScheduleColumn()
        Public Property MasterScheduleColumnDeletedList As MasterScheduleColumn()
    End Class

    Public Class MasterScheduleColumn
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property ID As Guid
        Public Property MS_Id As Guid
        ''' <summary>
        ''' SR_ID is an Integer, the same type as ScheduleResource.Resource_Id.
        ''' Appointment.Resource_ID and TemplateAppointment.Resource_ID are Strings, so comparing
        ''' either kind with these needs a conversion.
        ''' </summary>
        Public Property SR_ID As Integer
        Public Property DisplayText As String
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
    End Class

    Public Class Appointment
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property ID As Guid
        ''' <summary>
        ''' cAppointment.IsARealAppointment tests only HasValue on its own BFam_ID. A translator
        ''' that copies this value across keeps that test's result.
        ''' </summary>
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
        ''' <summary>
        ''' Nothing and 0 are different values for these nullable counts.
        ''' </summary>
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
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
        Public Property Cln_ID As Guid
        ''' <summary>
        ''' StartTime and EndTime are non-nullable Dates, unlike OpenTime and CloseTime on
        ''' MasterSchedule, so an unset one reads as Date's default value.
        ''' </summary>
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property AutoDialFileDt As Date?
    End Class

    Public Class ScheduleResource
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property ID As Guid
        Public Property Resource_Id As Integer
        Public Property DisplayText As String
        Public Property StfP_ID As Guid?
        Public Property AppointmentTypeCd As String
        Public Property SpokenLanguageCd As String
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
        Public Property Cln_ID As Guid
        ''' <summary>
        ''' UsageCnt can be Nothing, which is a different value from a count of 0.
        ''' </summary>
        Public Property UsageCnt As Integer?
    End Class

    Public Class MasterScheduleUpdateHistory
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
    End Class

    ''' <summary>
    ''' A clinic's day templates as the scheduler service sends and receives them.
    ''' </summary>
    Public Class TemplateDataSetEntity
        ''' <summary>
        ''' Unlike MasterScheduleDataSetEntity, this class has no Status property and does not
        ''' implement IDisposable, so it cannot be declared in a Using block.
        ''' </summary>
        Public Property SessionID As Guid
        Public Property ServiceMessages As String()
        Public Property TemplateScheduleList As TemplateSchedule()
        Public Property TemplateScheduleDeletedList As TemplateSchedule()
    End Class

    Public Class TemplateSchedule
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property Name As String
        Public Property ClosedReason As String
        Public Property HolidayName As String
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
        Public Property OpenTime As Date?
        Public Property CloseTime As Date?
        Public Property TemplateScheduleColumnList As TemplateScheduleColumn()
        Public Property TemplateScheduleColumnDeletedList As TemplateScheduleColumn()
        ''' <summary>
        ''' TemplateAppointment has no BFam_ID, so it has nothing for a test like IsARealAppointment
        ''' to read.
        ''' </summary>
        Public Property TemplateAppointmentList As TemplateAppointment()
        Public Property TemplateAppointmentDeletedList As TemplateAppointment()
    End Class

    Public Class TemplateScheduleColumn
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property ID As Guid
        ''' <summary>
        ''' TS_Id here and TS_ID on TemplateAppointment differ only in case, as do Id and ID across
        ''' these classes. ClientList looks properties up with GetProperty, which matches case, so
        ''' passing "TS_ID" for this class finds no property.
        ''' </summary>
        Public Property TS_Id As Guid
        Public Property SR_ID As Integer
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifyDt As Date
    End Class

    Public Class TemplateAppointment
        Public Property isNew As Boolean
        Public Property isChanged As Boolean
        Public Property ID As Guid
        Public Property Resource_ID As String
        Public Property Cln_ID As Guid
        Public Property AppointmentTypeCd As String
        Public Property WICAppointmentTypeCd As String
        Public Property Subject As String
        Public Property OverBookAllowIn As Boolean
        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property TS_ID As Guid
        Public Property StartTime As Date
        Public Property EndTime As Date
    End Class

End Namespace
