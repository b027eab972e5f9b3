' Converts a single master schedule row between its business form and its service form, keeping
' audit stamps and time-zone handling consistent across the round trip. ServiceToBusiness records
' each loaded field in OriginalValues, turns the received date-times into local time for display,
' and keeps the received values in the AsSaved properties. BusinessToService later compares the
' edited local values with those AsSaved values. It sends the saved value back untouched when
' nothing changed and the edited value otherwise. On the way out, new or changed rows get the
' current staff id from GetStfpID and UtcNow as audit stamps. Column lists are delegated to the
' translator service in both directions.
Imports TALMEBEX.Infrastructure.Interface.Services
Imports Infra = TALMEBEX.Infrastructure.Library.EntityTranslators
Imports WICDB = TALMEBEX.Services.Base.BusinessObjects
Imports SchedInt = TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.LoginController

Namespace EntityTranslators
    Public Class MasterScheduleTranslator
        Inherits Infra.EntityMapperTranslator(Of SchedInt.BusinessEntities.cMasterSchedule, MasterSchedule)

        ''' <summary>
        ''' Staff id used for audit stamps; while it is Guid.Empty, GetStfpID fetches it from the
        ''' login service.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Map of staff id to user name; when Nothing, GetUserName loads it from the login service
        ''' on first use and keeps it for later calls.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Stores the given dictionary reference itself, so the lazy load in GetUserName happens
        ''' only if users is Nothing.
        ''' </summary>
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
        ''' Returns the stored staff id, or, while it is empty, asks a new LoginService instance on
        ''' every call; for a new row BusinessToService calls this twice.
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
        ''' Returns the name for id, or an empty string if the map has no such key. If the login
        ''' service returns Nothing, the map stays Nothing and the load is tried again on the next
        ''' call.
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

        Protected Overrides Function BusinessToService(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As SchedInt.BusinessEntities.cMasterSchedule) As MasterSchedule
            Dim dtoEnt As New MasterSchedule

            ' The new and changed flags are passed through so the service side receives them with
            ' the data.
            dtoEnt.isNew = value.isNew
            dtoEnt.isChanged = value.isChanged

            dtoEnt.Id = value.Id
            dtoEnt.Cln_ID = value.Cln_ID
            dtoEnt.ClosedReason = value.ClosedReason
            dtoEnt.HolidayName = value.HolidayName
            ' Insert stamps are set only for new rows; existing rows keep the stamps they were
            ' loaded with.
            If value.isNew Then
                dtoEnt.InsertStfpID = GetStfpID()
            Else
                dtoEnt.InsertStfpID = value.InsertStfpID
            End If
            If value.isNew Then
                dtoEnt.InsertDt = DateTime.UtcNow
            Else
                dtoEnt.InsertDt = value.InsertDt
            End If
            ' Modify stamps are refreshed for both new and changed rows, so a new row gets the
            ' same staff id for insert and modify. The two UtcNow reads can differ slightly.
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

            ' AndAlso binds tighter than OrElse, so this reads (both present and the saved value
            ' in local time equals the edited value) or (both Nothing). In that case the untouched
            ' saved value is sent instead of the local copy. For example, a saved 14:00 UTC shown
            ' as 09:00 at UTC-5 sends 14:00 while the edit still reads 09:00. If the user picks
            ' 10:00, or only one side is Nothing, the edited value is sent as it stands.
            If value.MasterScheduleDt.HasValue AndAlso value.MasterScheduleDtAsSaved.HasValue AndAlso value.MasterScheduleDtAsSaved.Value.ToLocalTime.Equals(value.MasterScheduleDt.Value) OrElse value.MasterScheduleDt Is Nothing AndAlso value.MasterScheduleDtAsSaved Is Nothing Then
                dtoEnt.MasterScheduleDt = value.MasterScheduleDtAsSaved
            Else
                dtoEnt.MasterScheduleDt = value.MasterScheduleDt
            End If
            ' Same rule applied to the opening time, and below to the closing time.
            If value.OpenTime.HasValue AndAlso value.OpenTimeAsSaved.HasValue AndAlso value.OpenTimeAsSaved.Value.ToLocalTime.Equals(value.OpenTime.Value) OrElse value.OpenTime Is Nothing AndAlso value.OpenTimeAsSaved Is Nothing Then
                dtoEnt.OpenTime = value.OpenTimeAsSaved
            Else
                dtoEnt.OpenTime = value.OpenTime
            End If
            If value.CloseTime.HasValue AndAlso value.CloseTimeAsSaved.HasValue AndAlso value.CloseTimeAsSaved.Value.ToLocalTime.Equals(value.CloseTime.Value) OrElse value.CloseTime Is Nothing AndAlso value.CloseTimeAsSaved Is Nothing Then
                dtoEnt.CloseTime = value.CloseTimeAsSaved
            Else
                dtoEnt.CloseTime = value.CloseTime
            End If
            ' Both column lists must be non-null, because ToArray is called on them directly.
            dtoEnt.MasterScheduleColumnList = service.Translate(Of MasterScheduleColumn())(value.cMasterScheduleColumnList.ToArray)
            dtoEnt.MasterScheduleColumnDeletedList = service.Translate(Of MasterScheduleColumn())(value.cMasterScheduleColumnDeletedList.ToArray)
            Return dtoEnt

        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As MasterSchedule) As SchedInt.BusinessEntities.cMasterSchedule

            Dim cMasterSchedule As New SchedInt.BusinessEntities.cMasterSchedule
            ' Emptied first so OriginalValues holds only the values recorded in this call.
            cMasterSchedule.OriginalValues.Clear()

            cMasterSchedule.Id = value.Id
            cMasterSchedule.OriginalValues.Add("Id", value.Id)
            cMasterSchedule.Cln_ID = value.Cln_ID
            cMasterSchedule.OriginalValues.Add("Cln_ID", value.Cln_ID)
            cMasterSchedule.ClosedReason = value.ClosedReason
            cMasterSchedule.OriginalValues.Add("ClosedReason", value.ClosedReason)
            cMasterSchedule.HolidayName = value.HolidayName
            cMasterSchedule.OriginalValues.Add("HolidayName", value.HolidayName)

            cMasterSchedule.InsertStfpID = value.InsertStfpID
            cMasterSchedule.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            cMasterSchedule.InsertDt = value.InsertDt
            cMasterSchedule.OriginalValues.Add("InsertDt", value.InsertDt)

            ' LocalInsertDt is for display only and is not recorded in OriginalValues.
            cMasterSchedule.LocalInsertDt = value.InsertDt.ToLocalTime

            cMasterSchedule.ModifyStfpID = value.ModifyStfpID
            cMasterSchedule.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)

            ' The name lookup may trigger the one-time load of the user map.
            cMasterSchedule.ModifiedUserName = Me.GetUserName(value.ModifyStfpID)

            cMasterSchedule.ModifyDt = value.ModifyDt
            cMasterSchedule.OriginalValues.Add("ModifyDt", value.ModifyDt)

            ' ModifiedDate formats the received value without conversion, while LocalModifiedDate
            ' formats the local-time value, so near midnight the two can show different days.
            cMasterSchedule.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            cMasterSchedule.LocalModifiedDt = value.ModifyDt.ToLocalTime
            cMasterSchedule.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            If value.MasterScheduleDt IsNot Nothing Then
                ' The display value becomes local time, and AsSaved keeps the received value so
                ' BusinessToService can detect an unchanged field. The Date part comes from the
                ' received value, not the local one. For a UTC value at UTC-5, 02:00 on the 2nd
                ' displays as 21:00 on the 1st, but MasterScheduleDtDate is the 2nd.
                cMasterSchedule.MasterScheduleDt = value.MasterScheduleDt.Value.ToLocalTime
                cMasterSchedule.MasterScheduleDtAsSaved = value.MasterScheduleDt
                cMasterSchedule.MasterScheduleDtDate = value.MasterScheduleDt.Value.Date
            Else
                ' With no value, all three properties end up empty.
                cMasterSchedule.MasterScheduleDt = value.MasterScheduleDt
                cMasterSchedule.MasterScheduleDtAsSaved = value.MasterScheduleDt
                cMasterSchedule.MasterScheduleDtDate = Nothing
            End If
            ' The recorded original is the local-time value, not the received one.
            cMasterSchedule.OriginalValues.Add("MasterScheduleDt", cMasterSchedule.MasterScheduleDt)
            ' Open and close times follow the same local, AsSaved and Date pattern.
            If value.OpenTime IsNot Nothing Then
                cMasterSchedule.OpenTime = value.OpenTime.Value.ToLocalTime
                cMasterSchedule.OpenTimeAsSaved = value.OpenTime
                cMasterSchedule.OpenTimeDate = value.OpenTime.Value.Date
            Else
                cMasterSchedule.OpenTime = value.OpenTime
                cMasterSchedule.OpenTimeAsSaved = value.OpenTime
                cMasterSchedule.OpenTimeDate = Nothing
            End If
            cMasterSchedule.OriginalValues.Add("OpenTime", cMasterSchedule.OpenTime)
            If value.CloseTime IsNot Nothing Then
                cMasterSchedule.CloseTime = value.CloseTime.Value.ToLocalTime
                cMasterSchedule.CloseTimeAsSaved = value.CloseTime
                cMasterSchedule.CloseTimeDate = value.CloseTime.Value.Date
            Else
                cMasterSchedule.CloseTime = value.CloseTime
                cMasterSchedule.CloseTimeAsSaved = value.CloseTime
                cMasterSchedule.CloseTimeDate = Nothing
            End If
            cMasterSchedule.OriginalValues.Add("CloseTime", cMasterSchedule.CloseTime)

            ' Obtain MasterScheduleColumn data
            Dim masterScheduleColumnList() As SchedInt.BusinessEntities.cMasterScheduleColumn = service.Translate(Of SchedInt.BusinessEntities.cMasterScheduleColumn())(value.MasterScheduleColumnList)
            cMasterSchedule.cMasterScheduleColumnList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterScheduleColumn)(masterScheduleColumnList)

            Dim masterScheduleColumnDeletedList() As SchedInt.BusinessEntities.cMasterScheduleColumn = service.Translate(Of SchedInt.BusinessEntities.cMasterScheduleColumn())(value.MasterScheduleColumnDeletedList)
            cMasterSchedule.cMasterScheduleColumnDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterScheduleColumn)(masterScheduleColumnDeletedList)

            Return cMasterSchedule
        End Function
    End Class
End Namespace
