#Region " Imports "
Imports System.Diagnostics.CodeAnalysis
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.Services
Imports SA_BO = TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports SA_BE = TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports LoginControllerInterface = TALMEBEX.LoginController.Interface.Services
#End Region


Namespace EntityTranslators

    ''' <summary>
    ''' Wraps the active and deleted template schedule lists. Each list is passed through
    ''' service.Translate, so per-schedule rules live in whatever translator the service holds for
    ''' TemplateSchedule.
    ''' </summary>
    Public Class TemplateDataSetTranslator
        Inherits EntityMapperTranslator(Of SA_BE.cTemplateDataSetEntity, SA_BO.TemplateDataSetEntity)

#Region "Public Methods/Constructors"

        ''' Public Parameterless Constructor makes popup constructor happy
        ''' then we can spin through all of the translators to initialize
        ''' or create a new with user id parameter to be used in your test
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor setting the session id of the logged on user.
        ''' </summary>
        ''' <param name="sessionId">Id of the logged on user for stamping purposes.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sessionId As Guid)
            MyBase.New()
            _sessionId = sessionId
        End Sub

#End Region

#Region " Private Instance Var "
        Private _sessionId As Guid

        Public Overridable Property SessionID() As Guid
            Get
                Return _sessionId
            End Get
            Set(ByVal value As Guid)
                _sessionId = value
            End Set
        End Property

#End Region

#Region "Helper Methods"

        ''' <summary>
        ''' Gets the logged in user to assign the session id if return value is guid.empty.
        ''' </summary>
        ''' <returns>Logged in or the new session id.</returns>
        ''' <remarks></remarks>
        <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        <SuppressMessage("Microsoft.Performance", "CA1304:SpecifyCultureInfo", MessageId:="System.Guid.ToString")> _
        <SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId:="System.String.Format(System.String,System.Object[])")> _
        Private Function GetSessionID() As Guid
            Dim newSessionId As Guid = Guid.Empty
            ' An unset session id, which is the default Guid, makes the login service supply one
            ' on each call. A set one is used as it is.
            If _sessionId.Equals(Nothing) OrElse _sessionId.Equals(Guid.Empty) Then
                Dim loginService As LoginControllerInterface.ILoginService = New TALMEBEX.LoginController.Services.LoginService
                newSessionId = loginService.GetSessionID
            Else
                newSessionId = _sessionId
            End If
            Return newSessionId
        End Function

#End Region

#Region " Base Overrides "

        ''' <summary>
        ''' Transform the Scheduler business object to the service contracted object.
        ''' </summary>
        ''' <param name="service">Service calling translator</param>
        ''' <param name="value">Client Library Scheduler object to be transformed.</param>
        ''' <returns>Service Contract object to persist.</returns>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As SA_BE.cTemplateDataSetEntity) As SA_BO.TemplateDataSetEntity

            ' Both client lists must be non-null, since ToArray is called on them directly. Active
            ' and deleted schedules stay in separate lists in both directions.
            Return New SA_BO.TemplateDataSetEntity With _
                {
                    .SessionID = GetSessionID,
                    .TemplateScheduleList = service.Translate(Of SA_BO.TemplateSchedule())(value.cTemplateScheduleList.ToArray),
                    .TemplateScheduleDeletedList = service.Translate(Of SA_BO.TemplateSchedule())(value.cTemplateScheduleDeletedList.ToArray)
                }

        End Function

        ''' <summary>
        ''' Tranforms the Service Contract object to the Scheduler business object.
        ''' </summary>
        ''' <param name="service">Service calling translator</param>
        ''' <param name="value">Service object to transform.</param>
        ''' <returns>Business object from UI service call.</returns>
        <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As SA_BO.TemplateDataSetEntity) As SA_BE.cTemplateDataSetEntity

            ' Service messages are carried into a ClientList for the client. They are only read
            ' here and never sent back out.
            Dim retVal = New SA_BE.cTemplateDataSetEntity With _
                  {.cServiceMessages = New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of String)(value.ServiceMessages)}

            ' Each schedule is translated by the service, then wrapped so the entity holds a
            ' ClientList rather than an array.
            Dim cSchedules = service.Translate(Of SA_BE.cTemplateSchedule())(value.TemplateScheduleList)
            retVal.cTemplateScheduleList = New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of SA_BE.cTemplateSchedule)(cSchedules)

            Dim cSchedulesDeleted = service.Translate(Of SA_BE.cTemplateSchedule())(value.TemplateScheduleDeletedList)
            retVal.cTemplateScheduleDeletedList = New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of SA_BE.cTemplateSchedule)(cSchedulesDeleted)

            Return retVal

        End Function
#End Region

    End Class

End Namespace
