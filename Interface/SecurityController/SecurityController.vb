Imports TALMEBEX.Infrastructure.Interface

Namespace SecurityController.Interface.Services

    ''' <summary>
    ''' The signed-in user's permissions on the program's units and views.
    ''' </summary>
    Public Interface ISecurityService

        ''' <summary>
        ''' The user's access to a view of a unit, within a local agency or a clinic when given.
        ''' </summary>
        Function GetUnitPermission(ByVal unitCd As String, ByVal viewName As String, Optional ByVal laid As Guid = Nothing, Optional ByVal clinicId As Guid = Nothing) As IUnitAccess

        Function GetExecutePermissionLevel(ByVal unitCd As String, ByVal viewName As String) As Level

    End Interface

End Namespace
