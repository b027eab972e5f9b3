Imports TALMEBEX.Infrastructure.Interface.Constants

Namespace Constants

	''' <summary>
	''' The command names used in this control.
	''' </summary>
	Public Class CommandNames
        Inherits TALMEBEX.SystemAdmin.Scheduler.Interface.Constants.CommandNames
    End Class
	''' <summary>
	''' The event topic names used in this control.
	''' </summary>
	''' <remarks>
	''' Since they are inherited from the common (infrastructure) event topic names, 
	'''   there is no need for use of the Shadows key word.
	''' </remarks>
	Public Class EventTopicNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.EventTopicNames
    End Class
	''' <summary>
	''' The UI extension site names used in this control.
	''' </summary>
	''' <remarks>
	''' Since they are inherited from the common (infrastructure) UI extension site names, 
	'''   there is no need for use of the Shadows key word.
	''' </remarks>
	Public Class UIExtensionSiteNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.UIExtensionSiteNames
    End Class
	''' <summary>
	''' The workspace names used in this control.
	''' </summary>
	''' <remarks>
	''' Since they are inherited from the common (infrastructure) workspace names, 
	'''   there is no need for use of the Shadows key word.
	''' </remarks>
	Public Class WorkspaceNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.WorkspaceNames
    End Class
End Namespace
