Namespace [Interface]

    ''' <summary>
    ''' How far a user's execute permission reaches: none, the user's own clinic (Self), the
    ''' clinics of the user's local agency (Site) or every clinic (State).
    ''' </summary>
    Public Enum Level
        None
        Self
        Site
        State
    End Enum

End Namespace
