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
    ''' Maps a client cTemplateScheduleColumn to the service TemplateScheduleColumn and back. Going
    ''' out, it stamps the insert and modify fields. Coming in, it records OriginalValues and fills
    ''' the local dates and the modifier's name.
    ''' </summary>
    Public Class TemplateScheduleColumnTranslator
        Inherits EntityMapperTranslator(Of SA_BE.cTemplateScheduleColumn, SA_BO.TemplateScheduleColumn)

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
            ' Guid.Equals(Nothing) matches the default Guid, so both tests catch an unset id. In
            ' that case the login service is asked each time, because its answer is not stored in
            ' _stfpId.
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
            ' The login service is called only while the lookup is Nothing. A missing id, or a
            ' Nothing result, gives an empty string.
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
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As SA_BE.cTemplateScheduleColumn) As SA_BO.TemplateScheduleColumn

            Dim retVal As New SA_BO.TemplateScheduleColumn

            With value
                retVal.isNew = .isNew
                retVal.isChanged = .isChanged

                retVal.ID = .ID
                retVal.TS_Id = .TS_Id
                retVal.SR_ID = .SR_ID

                ' Existing columns keep their insert stamps. Only new ones get the current user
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

                ' New columns get modify stamps as well, from a separate UtcNow read. Unchanged
                ' columns pass their stamps through as received.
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
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As SA_BO.TemplateScheduleColumn) As SA_BE.cTemplateScheduleColumn

            Dim retVal As New SA_BE.cTemplateScheduleColumn

            With retVal

                ' Each key below is the property's name, and the snapshot holds only these values.
                .OriginalValues.Clear()

                retVal.ID = value.ID
                .OriginalValues.Add("ID", value.ID)

                retVal.TS_Id = value.TS_Id
                .OriginalValues.Add("TS_Id", value.TS_Id)

                retVal.SR_ID = value.SR_ID
                .OriginalValues.Add("SR_ID", value.SR_ID)

                retVal.InsertStfpID = value.InsertStfpID
                .OriginalValues.Add("InsertStfpID", value.InsertStfpID)

                retVal.InsertDt = value.InsertDt
                .OriginalValues.Add("InsertDt", value.InsertDt)
                ' Display copy only; InsertDt stays as received. ToLocalTime treats an Unspecified
                ' kind as UTC.
                .LocalInsertDt = value.InsertDt.ToLocalTime()

                retVal.ModifyStfpID = value.ModifyStfpID
                .OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
                ' Empty when ModifyStfpID is not in the name lookup.
                .ModifiedUserName = GetUserName(value.ModifyStfpID)

                retVal.ModifyDt = value.ModifyDt
                .OriginalValues.Add("ModifyDt", value.ModifyDt)
                ' ModifiedDate is the stored date unconverted and LocalModifiedDate is converted
                ' first. Near midnight they can show different days: 03:00 UTC at UTC-5 is 22:00
                ' the day before.
                .ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
                .LocalModifiedDt = value.ModifyDt.ToLocalTime()
                .LocalModifiedDate = value.ModifyDt.ToLocalTime().ToString("MM/dd/yyyy")

            End With

            Return retVal

        End Function
#End Region


    End Class

End Namespace
