' Converts template schedules between the client-side cTemplateSchedule and the service-side
' TemplateSchedule, in both directions. Going to the service, it stamps the audit staff and UTC
' times, and for each time field it decides whether to send the originally loaded value. Coming
' back, it converts times to local, keeps the loaded values as AsSaved copies and records each
' field in OriginalValues. Child column and appointment lists pass through the same translator
' service, which hands them to the translators registered alongside this one. The staff id and
' user names come from the constructor, or from LoginService when they are absent.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.Services.IntakeIntake.BusinessObjects
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.Services
Imports TALMEBEX.SystemAdmin.Scheduler.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.LoginController.Services

Namespace EntityTranslators
    Public Class TemplateScheduleTranslator
        Inherits EntityMapperTranslator(Of cTemplateSchedule, TemplateSchedule)

        Dim _stfpId As Guid
        ''' <summary>
        ''' Maps staff ids to display names. When the constructor supplied none, it is filled on the
        ''' first lookup and then reused by every later ServiceToBusiness call on this instance.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)
        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property
        Sub New()
        End Sub
        Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub
        ''' <summary>
        ''' Returns the configured staff id, or the logged-in staff id from a new LoginService when
        ''' none was set; for a Guid, both checks match Guid.Empty. The service is not kept, so each
        ''' call made with no id set queries it again.
        ''' </summary>
        Private Function GetStfpID() As Guid

            Dim staffId As Guid
            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim loginService As ILoginService = New LoginService()
                staffId = loginService.GetStfpID()
            Else
                staffId = _stfpId
            End If
            Return staffId

        End Function
        ''' <summary>
        ''' Looks up a display name for a staff id and returns an empty string when the id is
        ''' unknown or no names could be loaded.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim userName As String = String.Empty
            If _users Is Nothing Then
                Dim loginService As ILoginService = New LoginService()
                _users = loginService.GetUserNames
            End If
            If _users IsNot Nothing Then
                If _users.ContainsKey(id) Then
                    userName = _users.Item(id)
                End If

            End If
            Return userName
        End Function
        ''' <summary>
        ''' Builds the service entity from the client entity, refreshing the audit fields and
        ''' translating the four child lists.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cTemplateSchedule) As TemplateSchedule

            Dim result As New TemplateSchedule()
            result.isNew = value.isNew
            result.isChanged = value.isChanged
            result.Id = value.Id
            result.Cln_ID = value.Cln_ID
            result.Name = value.Name
            result.ClosedReason = value.ClosedReason
            result.HolidayName = value.HolidayName

            ' Only new records take the current staff and time as their insert stamp; existing
            ' records carry their stored values through unchanged.
            If value.isNew Then
                result.InsertStfpID = GetStfpID()
            Else
                result.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                result.InsertDt = Date.UtcNow
            Else
                result.InsertDt = value.InsertDt
            End If
            ' Modify stamps are refreshed for new or changed records, so a new record gets the
            ' same insert and modify staff, though each Date.UtcNow call is read separately.
            If value.isChanged Or value.isNew Then
                result.ModifyStfpID = GetStfpID()
            Else
                result.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                result.ModifyDt = Date.UtcNow
            Else
                result.ModifyDt = value.ModifyDt
            End If

            ' AndAlso binds tighter than OrElse, so the saved value is sent either when both times
            ' exist and the saved time, converted to local, still equals the edited time, or when
            ' both are empty. For example, if the saved value shows locally as 09:00 and the form
            ' still holds 09:00, the stored value goes back untouched; if the user moved it to
            ' 10:00, the edited 10:00 is sent as it stands.
            If (value.OpenTime.HasValue AndAlso value.OpenTimeAsSaved.HasValue AndAlso value.OpenTimeAsSaved.Value.ToLocalTime.Equals(value.OpenTime.Value)) OrElse Not value.OpenTime.HasValue AndAlso Not value.OpenTimeAsSaved.HasValue Then
                result.OpenTime = value.OpenTimeAsSaved
            Else
                result.OpenTime = value.OpenTime
            End If

            ' Applies the same rule to the close time and its saved copy.
            If (value.CloseTime.HasValue AndAlso value.CloseTimeAsSaved.HasValue AndAlso value.CloseTimeAsSaved.Value.ToLocalTime.Equals(value.CloseTime.Value)) OrElse Not value.CloseTime.HasValue AndAlso Not value.CloseTimeAsSaved.HasValue Then
                result.CloseTime = value.CloseTimeAsSaved
            Else
                result.CloseTime = value.CloseTime
            End If

            ' Each list is copied to an array and translated by the registered column or
            ' appointment translator; the deleted lists are translated separately from the current
            ' ones.
            result.TemplateScheduleColumnList = service.Translate(Of TemplateScheduleColumn())(value.cTemplateScheduleColumnList.ToArray)
            result.TemplateScheduleColumnDeletedList = service.Translate(Of TemplateScheduleColumn())(value.cTemplateScheduleColumnDeletedList.ToArray)
            result.TemplateAppointmentList = service.Translate(Of TemplateAppointment())(value.cTemplateAppointmentList.ToArray)
            result.TemplateAppointmentDeletedList = service.Translate(Of TemplateAppointment())(value.cTemplateAppointmentDeletedList.ToArray)

            Return result
        End Function
        ''' <summary>
        ''' Builds the client entity from the service entity, converting stored times to local for
        ''' display and recording each loaded field in OriginalValues under its property name.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As TemplateSchedule) As cTemplateSchedule

            Dim item As New cTemplateSchedule
            item.OriginalValues.Clear()
            item.Id = value.Id
            item.OriginalValues.Add("Id", value.Id)
            item.Cln_ID = value.Cln_ID
            item.OriginalValues.Add("Cln_ID", value.Cln_ID)
            item.Name = value.Name
            item.OriginalValues.Add("Name", value.Name)
            item.ClosedReason = value.ClosedReason
            item.OriginalValues.Add("ClosedReason", value.ClosedReason)
            item.HolidayName = value.HolidayName
            item.OriginalValues.Add("HolidayName", value.HolidayName)

            item.InsertStfpID = value.InsertStfpID
            item.OriginalValues.Add("InsertStfpID", value.InsertStfpID)
            item.InsertDt = value.InsertDt
            item.OriginalValues.Add("InsertDt", value.InsertDt)
            item.LocalInsertDt = value.InsertDt.ToLocalTime()
            item.ModifyStfpID = value.ModifyStfpID
            item.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' Resolves the modifier's name through the cached user dictionary; an unknown id
            ' yields an empty string.
            item.ModifiedUserName = GetUserName(value.ModifyStfpID)
            item.ModifyDt = value.ModifyDt
            item.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' ModifiedDate is formatted from the stored value, while LocalModifiedDate below is
            ' formatted after converting to local time, so the two strings can differ around
            ' midnight.
            item.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")

            item.LocalModifiedDt = value.ModifyDt.ToLocalTime()
            item.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            ' A present open time is shown in local time while OpenTimeAsSaved keeps the stored
            ' value; BusinessToService compares the two to decide which one to send back.
            ' OpenTimeDate takes the date part of the stored value, not of the local one.
            If value.OpenTime.HasValue Then
                item.OpenTime = value.OpenTime.Value.ToLocalTime()
                item.OpenTimeAsSaved = value.OpenTime
                item.OpenTimeDate = value.OpenTime.Value.Date
            Else
                item.OpenTime = value.OpenTime
                item.OpenTimeAsSaved = value.OpenTime
                item.OpenTimeDate = Nothing
            End If
            ' The recorded original is the local open time, which matches what the form edits, not
            ' the stored value.
            item.OriginalValues.Add("OpenTime", item.OpenTime)

            If value.CloseTime.HasValue Then
                item.CloseTime = value.CloseTime.Value.ToLocalTime()
                item.CloseTimeAsSaved = value.CloseTime
                item.CloseTimeDate = value.CloseTime.Value.Date
            Else
                item.CloseTime = value.CloseTime
                item.CloseTimeAsSaved = value.CloseTime
                item.CloseTimeDate = Nothing
            End If
            item.OriginalValues.Add("CloseTime", item.CloseTime)

            ' Each service list is translated by its registered translator and wrapped in a
            ' ClientList.
            Dim templateScheduleColumns = service.Translate(Of cTemplateScheduleColumn())(value.TemplateScheduleColumnList)
            item.cTemplateScheduleColumnList = New ClientList(Of cTemplateScheduleColumn)(templateScheduleColumns)
            Dim templateScheduleColumnDeletedList = service.Translate(Of cTemplateScheduleColumn())(value.TemplateScheduleColumnDeletedList)
            item.cTemplateScheduleColumnDeletedList = New ClientList(Of cTemplateScheduleColumn)(templateScheduleColumnDeletedList)
            Dim cTemplateAppointmentList = service.Translate(Of cTemplateAppointment())(value.TemplateAppointmentList)
            item.cTemplateAppointmentList = New ClientList(Of cTemplateAppointment)(cTemplateAppointmentList)
            Dim cTemplateAppointmentDeletedList = service.Translate(Of cTemplateAppointment())(value.TemplateAppointmentDeletedList)
            item.cTemplateAppointmentDeletedList = New ClientList(Of cTemplateAppointment)(cTemplateAppointmentDeletedList)

            Return item

        End Function
    End Class
End Namespace
