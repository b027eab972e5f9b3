Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A resource column on one day; SR_ID is the resource's Resource_Id.
    ''' </summary>
    Public Class cMasterScheduleColumn
        Inherits cAuditedEntity

        Public Property ID As Guid
        Public Property MS_Id As Guid
        Public Property SR_ID As Integer
        Public Property DisplayText As String

    End Class

End Namespace
