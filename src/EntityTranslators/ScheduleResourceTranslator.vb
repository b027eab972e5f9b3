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
    ''' Maps a client cScheduleResource to the service ScheduleResource and back. Going out, it
    ''' stamps the insert and modify fields. Coming in, it records OriginalValues and fills the
    ''' display-only local dates and the modifier's name.
    ''' </summary>
    Public Class ScheduleResourceTranslator
        Inherits EntityMapperTranslator(Of SA_BE.cScheduleResource, SA_BO.ScheduleResource)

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
            ' Guid is a value type, so Equals(Nothing) compares against the default Guid, the same
            ' as Guid.Empty. An id set through the constructor or StfpID is used as it is.
            ' Otherwise the login service is asked again on every call, because the result is not
            ' kept.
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
            ' The name lookup is fetched at most once and then reused. An id that is not in it, or
            ' a lookup the service returns as Nothing, gives an empty string.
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
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As SA_BE.cScheduleResource) As SA_BO.ScheduleResource

            Dim retVal As New SA_BO.ScheduleResource

            With value
                retVal.isNew = .isNew
                retVal.isChanged = .isChanged

                retVal.ID = .ID
                retVal.Resource_Id = .Resource_Id
                retVal.DisplayText = .DisplayText
                retVal.StfP_ID = .StfP_ID
                retVal.AppointmentTypeCd = .AppointmentTypeCd
                retVal.SpokenLanguageCd = .SpokenLanguageCd

                ' Insert stamps are set only for new records, so an existing record keeps the
                ' creator and time it was loaded with.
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

                ' A new record also gets modify stamps. Its InsertDt and ModifyDt come from
                ' separate reads of UtcNow and can differ by a few ticks. Unchanged records pass
                ' their stamps through as received.
                If .isChanged Or .isNew Then
                    retVal.ModifyStfpID = GetStfpID()
                Else
                    retVal.ModifyStfpID = .ModifyStfpID
                End If

                If .isChanged Or .isNew Then
                    retVal.ModifyDt = Date.UtcNow
                Else
                    retVal.ModifyDt = .ModifyDt
                End If

                retVal.Cln_ID = .Cln_ID
                retVal.UsageCnt = .UsageCnt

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
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As SA_BO.ScheduleResource) As SA_BE.cScheduleResource

            Dim retVal As New SA_BE.cScheduleResource

            With retVal

                ' The snapshot holds only the values loaded below. Each key is the property's
                ' name.
                .OriginalValues.Clear()

                retVal.ID = value.ID
                .OriginalValues.Add("ID", value.ID)

                retVal.Resource_Id = value.Resource_Id
                .OriginalValues.Add("Resource_Id", value.Resource_Id)

                retVal.DisplayText = value.DisplayText
                .OriginalValues.Add("DisplayText", value.DisplayText)

                retVal.StfP_ID = value.StfP_ID
                .OriginalValues.Add("StfP_ID", value.StfP_ID)

                retVal.AppointmentTypeCd = value.AppointmentTypeCd
                .OriginalValues.Add("AppointmentTypeCd", value.AppointmentTypeCd)

                retVal.SpokenLanguageCd = value.SpokenLanguageCd
                .OriginalValues.Add("SpokenLanguageCd", value.SpokenLanguageCd)

                retVal.InsertStfpID = value.InsertStfpID
                .OriginalValues.Add("InsertStfpID", value.InsertStfpID)

                retVal.InsertDt = value.InsertDt
                .OriginalValues.Add("InsertDt", value.InsertDt)
                ' Display copy only; InsertDt stays as received and is the value sent back.
                ' ToLocalTime treats a value of Unspecified kind as UTC.
                .LocalInsertDt = value.InsertDt.ToLocalTime()

                retVal.ModifyStfpID = value.ModifyStfpID
                .OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)

                ' Empty when ModifyStfpID is not in the name lookup.
                .ModifiedUserName = GetUserName(value.ModifyStfpID)

                retVal.ModifyDt = value.ModifyDt
                .OriginalValues.Add("ModifyDt", value.ModifyDt)
                ' ModifiedDate formats the stored value without converting it, while
                ' LocalModifiedDate converts first. The two can show different days: 03:00 UTC
                ' seen at UTC-5 is 22:00 the day before. In a custom format, "/" becomes the
                ' current culture's date separator.
                .ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
                .LocalModifiedDt = value.ModifyDt.ToLocalTime()
                .LocalModifiedDate = value.ModifyDt.ToLocalTime().ToString("MM/dd/yyyy")

                retVal.Cln_ID = value.Cln_ID
                .OriginalValues.Add("Cln_ID", value.Cln_ID)

                retVal.UsageCnt = value.UsageCnt
                .OriginalValues.Add("UsageCnt", value.UsageCnt)

            End With

            Return retVal

        End Function
#End Region


    End Class

End Namespace
