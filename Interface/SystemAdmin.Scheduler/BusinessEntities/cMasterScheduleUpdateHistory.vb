Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' Who last saved the clinic's master schedule, and when.
    ''' </summary>
    Public Class cMasterScheduleUpdateHistory
        Inherits cTrackedEntity

        ''' <summary>
        ''' Each loaded property has an original in the base class, so editing any one of them, even
        ''' a display string, keeps this row when RemoveUnchanged filters the history.
        ''' </summary>
        Public Property Id As Guid
        Public Property Cln_ID As Guid
        Public Property ModifyStfpID As Guid
        Public Property ModifiedUserName As String
        Public Property ModifyDt As Date
        Public Property ModifiedDate As String
        Public Property LocalModifiedDt As Date
        Public Property LocalModifiedDate As String

    End Class

End Namespace
