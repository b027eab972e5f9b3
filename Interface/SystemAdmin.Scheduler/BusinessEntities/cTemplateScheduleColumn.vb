Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' A resource column of a template; SR_ID is the resource's Resource_Id.
    ''' </summary>
    Public Class cTemplateScheduleColumn
        Inherits cAuditedEntity

        Public Property ID As Guid
        Public Property TS_Id As Guid
        Public Property SR_ID As Integer

    End Class

End Namespace
