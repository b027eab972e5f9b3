' Stand-in for the security service: answers the signed-in user's execute level of the stand-in data file.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.StandIn

Namespace SecurityController.Services

    ''' <summary>
    ''' The signed-in user holds one execute level on every unit and view.
    ''' </summary>
    Public Class SecurityService
        Implements ISecurityService

        Public Function GetUnitPermission(ByVal unitCd As String, ByVal viewName As String, Optional ByVal laid As Guid = Nothing, Optional ByVal clinicId As Guid = Nothing) As IUnitAccess Implements ISecurityService.GetUnitPermission
            Return New UnitAccess With {.ExecuteLevel = GetExecutePermissionLevel(unitCd, viewName)}
        End Function

        Public Function GetExecutePermissionLevel(ByVal unitCd As String, ByVal viewName As String) As Level Implements ISecurityService.GetExecutePermissionLevel
            Return CType([Enum].Parse(GetType(Level), StandInData.Root.<SignedInUser>.Single().@ExecuteLevel), Level)
        End Function

    End Class

    Public Class UnitAccess
        Implements IUnitAccess

        Public Property ExecuteLevel As Level
    End Class

End Namespace
