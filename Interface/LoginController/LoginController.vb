Imports TALMEBEX.LoginController.Interface.BusinessEntities

Namespace LoginController.Interface.Services

    ''' <summary>
    ''' The signed-in user's session.
    ''' </summary>
    Public Interface ILoginService

        Function GetSessionID() As Guid

        ''' <summary>
        ''' The signed-in user's staff person id.
        ''' </summary>
        Function GetStfpID() As Guid

        ''' <summary>
        ''' Staff person ids and their names.
        ''' </summary>
        Function GetUserNames() As Dictionary(Of Guid, String)

        Function GetUserApplicationSetting() As cUserApplicationSetting

    End Interface

End Namespace

Namespace LoginController.Interface.BusinessEntities

    ''' <summary>
    ''' Where the signed-in user works: the clinic, its local agency (LAID) and the clinic whose
    ''' staff the user sees (FFClinicID).
    ''' </summary>
    Public Class cUserApplicationSetting
        Public Property ClinicID As Guid
        Public Property LAID As Guid
        Public Property FFClinicID As Guid
    End Class

End Namespace
