Namespace SystemAdmin.Scheduler.Interface.Constants

    ''' <summary>
    ''' The scheduler's command names, which the module's own CommandNames extends.
    ''' </summary>
    Public Class CommandNames
    End Class

End Namespace
