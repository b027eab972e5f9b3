Namespace [Interface]

    ''' <summary>
    ''' The permissions a user holds on one unit and view, as the security service grants them.
    ''' </summary>
    Public Interface IUnitAccess
    End Interface

End Namespace
