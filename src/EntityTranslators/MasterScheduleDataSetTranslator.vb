' Converts the scheduler's aggregate data-set entity between its business form and its service
' form, in both directions. BusinessToService stamps a session id, which GetSessionID takes from
' the constructor or property or else from the login service. It then hands each of the eight
' lists (four kinds, each with a current list and a deleted list) to the translator service as an
' array. ServiceToBusiness does the reverse, wrapping each translated array in a new ClientList
' and also copying the service messages, which the outgoing direction does not carry.
Imports TALMEBEX.Infrastructure.Interface.Services
Imports Infra = TALMEBEX.Infrastructure.Library.EntityTranslators
Imports SchedInt = TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports WIC = TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.LoginController

Namespace EntityTranslators
    Public Class MasterScheduleDataSetTranslator
        Inherits Infra.EntityMapperTranslator(Of SchedInt.BusinessEntities.cMasterScheduleDataSetEntity, MasterScheduleDataSetEntity)

        ''' <summary>
        ''' Session id stamped on outgoing entities; while it is Guid.Empty, the default,
        ''' GetSessionID asks the login service at translation time instead.
        ''' </summary>
        Private _sessionId As Guid

        ''' <summary>
        ''' Leaves the session id empty, so every BusinessToService call asks the login service for
        ''' it.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fixes the session id for this instance, so the login service is not consulted during
        ''' translation.
        ''' </summary>
        Public Sub New(sessionId As Guid)
            _sessionId = sessionId
        End Sub

        ''' <summary>
        ''' Setting this back to Guid.Empty restores the login-service lookup in GetSessionID.
        ''' </summary>
        Public Overridable Property SessionID() As Guid
            Get
                Return _sessionId
            End Get
            Set(ByVal value As Guid)
                _sessionId = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored session id when one is set. Otherwise it creates a new LoginService
        ''' and asks it on every call, without keeping the answer. Both comparisons test against the
        ''' empty Guid, because a Guid's default value is Guid.Empty.
        ''' </summary>
        Private Function GetSessionID() As Guid
            Dim id As Guid = Guid.Empty
            If _sessionId.Equals(CType(Nothing, Guid)) OrElse _sessionId.Equals(Guid.Empty) Then
                Dim LoginService As LoginController.Interface.Services.ILoginService = New LoginController.Services.LoginService()
                id = LoginService.GetSessionID()
            Else
                id = _sessionId
            End If
            Return id
        End Function

        Protected Overrides Function BusinessToService(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As SchedInt.BusinessEntities.cMasterScheduleDataSetEntity) As MasterScheduleDataSetEntity

            Dim dtoEnt As New MasterScheduleDataSetEntity
            ' The session id is resolved once per translation, before any list is translated.
            dtoEnt.SessionID = GetSessionID()
            ' Each list is flattened with ToArray and passed to the translator service as an array
            ' of the requested DTO type. ToArray is called directly, so a Nothing list fails here
            ' and all eight lists must be non-null.
            dtoEnt.MasterScheduleList = service.Translate(Of MasterSchedule())(value.cMasterScheduleList.ToArray)
            ' Deleted rows stay in their own list through the translation, one deleted list per
            ' kind, separate from the current rows.
            dtoEnt.MasterScheduleDeletedList = service.Translate(Of MasterSchedule())(value.cMasterScheduleDeletedList.ToArray)
            dtoEnt.ScheduleResourceList = service.Translate(Of ScheduleResource())(value.cScheduleResourceList.ToArray)
            dtoEnt.ScheduleResourceDeletedList = service.Translate(Of ScheduleResource())(value.cScheduleResourceDeletedList.ToArray)
            dtoEnt.AppointmentList = service.Translate(Of Appointment())(value.cAppointmentList.ToArray)
            dtoEnt.AppointmentDeletedList = service.Translate(Of Appointment())(value.cAppointmentDeletedList.ToArray)
            dtoEnt.MasterScheduleUpdateHistoryList = service.Translate(Of MasterScheduleUpdateHistory())(value.cMasterScheduleUpdateHistoryList.ToArray)
            dtoEnt.MasterScheduleUpdateHistoryDeletedList = service.Translate(Of MasterScheduleUpdateHistory())(value.cMasterScheduleUpdateHistoryDeletedList.ToArray)
            Return dtoEnt

        End Function

        ''' <summary>
        ''' Builds a fresh business entity; the DTO's SessionID is not copied back into it.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As MasterScheduleDataSetEntity) As SchedInt.BusinessEntities.cMasterScheduleDataSetEntity

            Dim busEnt As New SchedInt.BusinessEntities.cMasterScheduleDataSetEntity
            ' Service messages are copied only in this direction; BusinessToService does not set
            ' them on the DTO.
            busEnt.cServiceMessages = New Infrastructure.Interface.BusinessEntities.ClientList(Of String)(value.ServiceMessages)
            ' Each DTO array is translated to the business element type and wrapped in a new
            ' ClientList, and the same pattern repeats for the remaining seven lists.
            Dim masterScheduleList() As SchedInt.BusinessEntities.cMasterSchedule = service.Translate(Of SchedInt.BusinessEntities.cMasterSchedule())(value.MasterScheduleList)
            busEnt.cMasterScheduleList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterSchedule)(masterScheduleList)

            Dim masterScheduleDeletedList() As SchedInt.BusinessEntities.cMasterSchedule = service.Translate(Of SchedInt.BusinessEntities.cMasterSchedule())(value.MasterScheduleDeletedList)
            busEnt.cMasterScheduleDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterSchedule)(masterScheduleDeletedList)

            Dim scheduleResourceList() As SchedInt.BusinessEntities.cScheduleResource = service.Translate(Of SchedInt.BusinessEntities.cScheduleResource())(value.ScheduleResourceList)
            busEnt.cScheduleResourceList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cScheduleResource)(scheduleResourceList)

            Dim scheduleResourceDeletedList() As SchedInt.BusinessEntities.cScheduleResource = service.Translate(Of SchedInt.BusinessEntities.cScheduleResource())(value.ScheduleResourceDeletedList)
            busEnt.cScheduleResourceDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cScheduleResource)(scheduleResourceDeletedList)

            Dim appointmentList() As SchedInt.BusinessEntities.cAppointment = service.Translate(Of SchedInt.BusinessEntities.cAppointment())(value.AppointmentList)
            busEnt.cAppointmentList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cAppointment)(appointmentList)

            Dim appointmentDeletedList() As SchedInt.BusinessEntities.cAppointment = service.Translate(Of SchedInt.BusinessEntities.cAppointment())(value.AppointmentDeletedList)
            busEnt.cAppointmentDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cAppointment)(appointmentDeletedList)

            Dim masterScheduleUpdateHistoryList() As SchedInt.BusinessEntities.cMasterScheduleUpdateHistory = service.Translate(Of SchedInt.BusinessEntities.cMasterScheduleUpdateHistory())(value.MasterScheduleUpdateHistoryList)
            busEnt.cMasterScheduleUpdateHistoryList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterScheduleUpdateHistory)(masterScheduleUpdateHistoryList)

            Dim masterScheduleUpdateHistoryDeletedList() As SchedInt.BusinessEntities.cMasterScheduleUpdateHistory = service.Translate(Of SchedInt.BusinessEntities.cMasterScheduleUpdateHistory())(value.MasterScheduleUpdateHistoryDeletedList)
            busEnt.cMasterScheduleUpdateHistoryDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of SchedInt.BusinessEntities.cMasterScheduleUpdateHistory)(masterScheduleUpdateHistoryDeletedList)
            Return busEnt

        End Function
    End Class
End Namespace
