' Stand-in for the staff service: answers the staff persons of the stand-in data file.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.StandIn
Imports TALMEBEX.UserController.Interface.BusinessEntities
Imports TALMEBEX.UserController.Interface.Services

Namespace UserController.Services

    Public Class UserService
        Implements IUserService

        ''' <summary>
        ''' The "Selection" entry has an empty ID and stands for no staff person.
        ''' </summary>
        Public Function GetAllStaffPersonByClinic(ByVal clinicId As Guid, ByVal withSelectionItem As Boolean, ByVal activeOnly As Boolean) As ClientList(Of cStaffPerson) Implements IUserService.GetAllStaffPersonByClinic
            Dim staff As New ClientList(Of cStaffPerson)
            If withSelectionItem Then staff.Add(New cStaffPerson With {.FirstLastName = "Selection"})
            staff.AddRange(From p In StandInData.Root.<StaffPersons>.<StaffPerson>
                           Where Guid.Parse(p.@ClinicID) = clinicId AndAlso (Not activeOnly OrElse IsActive(p))
                           Select New cStaffPerson With {.ID = Guid.Parse(p.@ID), .FirstLastName = p.@FirstLastName})
            Return staff
        End Function

    End Class

End Namespace
