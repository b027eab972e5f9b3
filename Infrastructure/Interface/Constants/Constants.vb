Namespace [Interface].Constants

    ''' <summary>
    ''' The event topic names shared by every module; modules inherit and extend them.
    ''' </summary>
    Public Class EventTopicNames
    End Class

    ''' <summary>
    ''' The UI extension site names shared by every module; modules inherit and extend them.
    ''' </summary>
    Public Class UIExtensionSiteNames
    End Class

    ''' <summary>
    ''' The workspace names shared by every module; modules inherit and extend them.
    ''' </summary>
    Public Class WorkspaceNames
    End Class

End Namespace
