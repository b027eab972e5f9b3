' Stand-in for the sign-in service: answers for the signed-in user of the stand-in data file.
Imports TALMEBEX.LoginController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.StandIn

Namespace LoginController.Services

    ''' <summary>
    ''' Every instance answers for the same signed-in user and the same session, which begins when
    ''' the program starts.
    ''' </summary>
    Public Class LoginService
        Implements ILoginService

        Private Shared ReadOnly _sessionId As Guid = Guid.NewGuid()

        Private Shared ReadOnly Property SignedInUser As XElement
            Get
                Return StandInData.Root.<SignedInUser>.Single()
            End Get
        End Property

        Public Function GetSessionID() As Guid Implements ILoginService.GetSessionID
            Return _sessionId
        End Function

        Public Function GetStfpID() As Guid Implements ILoginService.GetStfpID
            Return Guid.Parse(SignedInUser.@StfpID)
        End Function

        Public Function GetUserNames() As Dictionary(Of Guid, String) Implements ILoginService.GetUserNames
            Return StandInData.Root.<StaffPersons>.<StaffPerson>.ToDictionary(Function(p) Guid.Parse(p.@ID), Function(p) p.@FirstLastName)
        End Function

        Public Function GetUserApplicationSetting() As cUserApplicationSetting Implements ILoginService.GetUserApplicationSetting
            Dim user = SignedInUser
            Return New cUserApplicationSetting With {.ClinicID = Guid.Parse(user.@ClinicID), .LAID = Guid.Parse(user.@LAID), .FFClinicID = Guid.Parse(user.@FFClinicID)}
        End Function

    End Class

End Namespace
