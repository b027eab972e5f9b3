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
    ''' Maps a client cTemplateAppointment to the service TemplateAppointment and back. Only insert
    ''' stamps are set here, and start and end times travel both as local values and as received
    ''' values.
    ''' </summary>
    Public Class TemplateAppointmentTranslator
        Inherits EntityMapperTranslator(Of SA_BE.cTemplateAppointment, SA_BO.TemplateAppointment)

#Region "Public Methods/Constructors"

        ''' Public Parameterless Constructor makes popup constructor happy
        ''' then we can spin through all of the translators to initialize
        ''' or create a new with user id parameter to be used in your test
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor setting the logged on user id and the user name lookup.
        ''' </summary>
        ''' <param name="stfpId">Id of the logged on user for stamping purposes.</param>
        ''' <param name="users">Id of the TALMEBEX user for public 508 user stamping purposes.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            MyBase.New()
            _stfpId = stfpId
            _users = users
        End Sub

#End Region

#Region " Private Instance Var "
        Private _stfpId As Guid
        Private _users As Dictionary(Of Guid, String)

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

#End Region

#Region "Helper Methods"
        ''' <summary>
        ''' Gets the logged in user to assign the stamp if return value is guid.empty.
        ''' </summary>
        ''' <returns>Logged in or the new user id.</returns>
        ''' <remarks></remarks>
        <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        <SuppressMessage("Microsoft.Performance", "CA1304:SpecifyCultureInfo", MessageId:="System.Guid.ToString")> _
        <SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId:="System.String.Format(System.String,System.Object[])")> _
        Private Function GetStfpID() As Guid
            Dim newId As Guid = Guid.Empty
            ' Same fallback as elsewhere: an unset id, which is the default Guid, makes the login
            ' service supply one on each call.
            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim loginService As LoginControllerInterface.ILoginService = New TALMEBEX.LoginController.Services.LoginService
                newId = loginService.GetStfpID
            Else
                newId = _stfpId
            End If
            Return newId
        End Function

        ''' <summary>
        ''' Gets the public 508 user name for the passed TALMEBEX user id.
        ''' </summary>
        ''' <param name="id">TALMEBEX user id.</param>
        ''' <returns>Name of the public 508 TALMEBEX user.</returns>
        <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Private Function GetUserName(ByVal id As Guid) As String
            Dim retVal = String.Empty
            ' The lookup is fetched once and reused. An unknown id gives an empty string.
            If _users Is Nothing Then
                Dim loginService As LoginControllerInterface.ILoginService = New TALMEBEX.LoginController.Services.LoginService
                _users = loginService.GetUserNames()
            End If
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                retVal = _users(id)
            End If
            Return retVal
        End Function

#End Region

#Region " Base Overrides "

        ''' <summary>
        ''' Transform the Scheduler business object to the service contracted object.
        ''' </summary>
        ''' <param name="service">Service calling translator</param>
        ''' <param name="value">Client Library Scheduler object to be transformed.</param>
        ''' <returns>Service Contract object to persist.</returns>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As SA_BE.cTemplateAppointment) As SA_BO.TemplateAppointment

            Dim retVal As New SA_BO.TemplateAppointment

            With value
                retVal.isNew = .isNew
                retVal.isChanged = .isChanged

                retVal.ID = .ID
                retVal.Resource_ID = .Resource_ID
                retVal.Cln_ID = .Cln_ID
                retVal.AppointmentTypeCd = .AppointmentTypeCd
                retVal.WICAppointmentTypeCd = .WICAppointmentTypeCd
                retVal.Subject = .Subject
                retVal.OverBookAllowIn = .OverBookAllowIn

                ' Existing records keep their insert stamps. Only new ones get the current user
                ' and UtcNow.
                If .isNew Then
                    retVal.InsertStfpID = GetStfpID()
                Else
                    retVal.InsertStfpID = .InsertStfpID
                End If

                If .isNew Then
                    retVal.InsertDt = Date.UtcNow
                Else
                    retVal.InsertDt = .InsertDt
                End If

                retVal.TS_ID = .TS_ID
                ' StartTimeAsSaved is the value as received, and StartTime is that value in local
                ' time. If the local time is untouched, the received value goes back unchanged.
                ' Otherwise the edited StartTime goes out as it stands. Example: 14:00 UTC shown
                ' at UTC-5 is 09:00, and if it is still 09:00, 14:00 is sent.
                If .StartTimeAsSaved.ToLocalTime().Equals(.StartTime) Then 'no change in init date.
                    retVal.StartTime = .StartTimeAsSaved
                Else
                    retVal.StartTime = .StartTime
                End If

                ' Same rule as the start time, applied to the end time.
                If .EndTimeAsSaved.ToLocalTime().Equals(.EndTime) Then 'no change in init date.
                    retVal.EndTime = .EndTimeAsSaved
                Else
                    retVal.EndTime = .EndTime
                End If

            End With

            Return retVal

        End Function

        ''' <summary>
        ''' Tranforms the Service Contract object to the Scheduler business object.
        ''' </summary>
        ''' <param name="service">Service calling translator</param>
        ''' <param name="value">Service object to transform.</param>
        ''' <returns>Business object from UI service call.</returns>
        <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As SA_BO.TemplateAppointment) As SA_BE.cTemplateAppointment

            Dim retVal As New SA_BE.cTemplateAppointment

            With retVal

                ' Starts the snapshot empty so it holds only the values loaded below.
                .OriginalValues.Clear()

                retVal.ID = value.ID
                .OriginalValues.Add("ID", value.ID)

                retVal.Resource_ID = value.Resource_ID
                .OriginalValues.Add("Resource_ID", value.Resource_ID)

                retVal.Cln_ID = value.Cln_ID
                .OriginalValues.Add("Cln_ID", value.Cln_ID)

                retVal.AppointmentTypeCd = value.AppointmentTypeCd
                .OriginalValues.Add("AppointmentTypeCd", value.AppointmentTypeCd)

                retVal.WICAppointmentTypeCd = value.WICAppointmentTypeCd
                .OriginalValues.Add("WICAppointmentTypeCd", value.WICAppointmentTypeCd)

                retVal.Subject = value.Subject
                .OriginalValues.Add("Subject", value.Subject)

                retVal.OverBookAllowIn = value.OverBookAllowIn
                .OriginalValues.Add("OverBookAllowIn", value.OverBookAllowIn)

                retVal.InsertStfpID = value.InsertStfpID
                .OriginalValues.Add("InsertStfpID", value.InsertStfpID)

                retVal.InsertDt = value.InsertDt
                .OriginalValues.Add("InsertDt", value.InsertDt)
                .LocalInsertDt = value.InsertDt.ToLocalTime()

                retVal.TS_ID = value.TS_ID
                .OriginalValues.Add("TS_ID", value.TS_ID)

                ' StartTimeDate is the date of the received value, not of the local time. At
                ' UTC-5, 02:00 UTC gives a StartTime on the previous day but a StartTimeDate on
                ' the UTC day.
                retVal.StartTime = value.StartTime.ToLocalTime()
                retVal.StartTimeAsSaved = value.StartTime
                retVal.StartTimeDate = value.StartTime.Date
                ' Unlike the other fields, the local time is recorded as the original, so
                ' comparisons against StartTime are like for like.
                .OriginalValues.Add("StartTime", retVal.StartTime)

                retVal.EndTime = value.EndTime.ToLocalTime()
                retVal.EndTimeAsSaved = value.EndTime
                retVal.EndTimeDate = value.EndTime.Date
                ' Records the local end time, matching the start time rule.
                .OriginalValues.Add("EndTime", retVal.EndTime)

            End With

            Return retVal

        End Function
#End Region

    End Class

End Namespace
