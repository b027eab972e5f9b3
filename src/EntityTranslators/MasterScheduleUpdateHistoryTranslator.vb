' Converts a master schedule update-history row between its business form and its service form.
' Outgoing rows carry only the id, Cln_ID, the new and changed flags and the modify stamps. New or
' changed rows are stamped with the current staff id from GetStfpID and with UtcNow. Incoming rows
' get OriginalValues filled for the persisted fields, plus display values: the user name from
' GetUserName and the modify date in received and local forms.
Imports TALMEBEX.Infrastructure.Interface.Services
Imports Infra = TALMEBEX.Infrastructure.Library.EntityTranslators
Imports WICDB = TALMEBEX.Services.Base.BusinessObjects
Imports SchedInt = TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.LoginController

Namespace EntityTranslators
    Public Class MasterScheduleUpdateHistoryTranslator
        Inherits Infra.EntityMapperTranslator(Of SchedInt.BusinessEntities.cMasterScheduleUpdateHistory, MasterScheduleUpdateHistory)

        ''' <summary>
        ''' Staff id for modify stamps; while it is Guid.Empty, GetStfpID fetches it from the login
        ''' service on each use.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Staff-id-to-name map, loaded from the login service on first use when it is not
        ''' supplied.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Public Sub New()

        End Sub
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored staff id, or asks a new LoginService instance each time while the
        ''' stored id is empty.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim id As Guid = Guid.Empty
            If _stfpId.Equals(CType(Nothing, Guid)) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim LoginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService()
                id = LoginService.GetStfpID()
            Else
                id = _stfpId
            End If
            Return id
        End Function

        ''' <summary>
        ''' Returns an empty string when the id is not in the map, or when the map is still Nothing
        ''' after the load attempt.
        ''' </summary>
        Private Function GetUserName(id As Guid) As String
            Dim name As String = String.Empty
            If _users Is Nothing Then
                Dim LoginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService()
                _users = LoginService.GetUserNames()
            End If
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                name = _users(id)
            End If
            Return name
        End Function

        Protected Overrides Function BusinessToService(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As SchedInt.BusinessEntities.cMasterScheduleUpdateHistory) As MasterScheduleUpdateHistory
            Dim dtoEnt As New MasterScheduleUpdateHistory

            dtoEnt.isNew = value.isNew
            dtoEnt.isChanged = value.isChanged

            dtoEnt.Id = value.Id
            dtoEnt.Cln_ID = value.Cln_ID
            ' Only modify stamps exist here: unchanged rows keep their loaded stamps, and new or
            ' changed rows get the current staff id and time.
            If value.isChanged Or value.isNew Then
                dtoEnt.ModifyStfpID = GetStfpID()
            Else
                dtoEnt.ModifyStfpID = value.ModifyStfpID
            End If
            If value.isChanged Or value.isNew Then
                dtoEnt.ModifyDt = DateTime.UtcNow
            Else
                dtoEnt.ModifyDt = value.ModifyDt
            End If

            Return dtoEnt

        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As MasterScheduleUpdateHistory) As SchedInt.BusinessEntities.cMasterScheduleUpdateHistory

            Dim cMasterScheduleUpdateHistory As New SchedInt.BusinessEntities.cMasterScheduleUpdateHistory
            ' Cleared first so OriginalValues holds only the fields recorded below.
            cMasterScheduleUpdateHistory.OriginalValues.Clear()

            cMasterScheduleUpdateHistory.Id = value.Id
            cMasterScheduleUpdateHistory.OriginalValues.Add("Id", value.Id)
            cMasterScheduleUpdateHistory.Cln_ID = value.Cln_ID
            cMasterScheduleUpdateHistory.OriginalValues.Add("Cln_ID", value.Cln_ID)
            cMasterScheduleUpdateHistory.ModifyStfpID = value.ModifyStfpID
            cMasterScheduleUpdateHistory.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)

            ' The name lookup may trigger the one-time load of the user map.
            cMasterScheduleUpdateHistory.ModifiedUserName = Me.GetUserName(value.ModifyStfpID)

            cMasterScheduleUpdateHistory.ModifyDt = value.ModifyDt
            cMasterScheduleUpdateHistory.OriginalValues.Add("ModifyDt", value.ModifyDt)

            ' ModifiedDate uses the received value unconverted and LocalModifiedDate uses its
            ' local conversion, so the two dates can differ near midnight.
            cMasterScheduleUpdateHistory.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            cMasterScheduleUpdateHistory.LocalModifiedDt = value.ModifyDt.ToLocalTime
            cMasterScheduleUpdateHistory.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            Return cMasterScheduleUpdateHistory
        End Function
    End Class
End Namespace
