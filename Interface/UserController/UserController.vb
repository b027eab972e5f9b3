Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.UserController.Interface.BusinessEntities

Namespace UserController.Interface.Services

    ''' <summary>
    ''' Reads the staff.
    ''' </summary>
    Public Interface IUserService

        ''' <summary>
        ''' The clinic's staff persons; withSelectionItem puts a "Selection" entry first, activeOnly
        ''' leaves out staff no longer active.
        ''' </summary>
        Function GetAllStaffPersonByClinic(ByVal clinicId As Guid, ByVal withSelectionItem As Boolean, ByVal activeOnly As Boolean) As ClientList(Of cStaffPerson)

    End Interface

End Namespace

Namespace UserController.Interface.BusinessEntities

    Public Class cStaffPerson
        Public Property ID As Guid
        Public Property FirstLastName As String
    End Class

End Namespace
