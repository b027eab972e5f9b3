Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.LoginController.Interface.Services

Namespace EntityTranslators
    ''' <summary>
    ''' This class provides translation between <see cref="MasterScheduleColumn">service</see>
    '''   and <see cref="cMasterScheduleColumn">business</see> entities.
    ''' </summary>
    Public Class MasterScheduleColumnTranslator
        Inherits EntityMapperTranslator(Of cMasterScheduleColumn, MasterScheduleColumn)


#Region " Public Properties "

        ''' <summary>
        ''' The staff person ID.
        ''' </summary>
        Public Overridable Property StfpID As Guid

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Gets the staff person ID.  Uses a property if set or from the 
        '''   login service.
        ''' </summary>
        ''' <returns>The staff person ID.</returns>
        Private Function GetStfpID() As Guid
            ' Staff ID comes from the StfpID property or the constructor when it is non-empty;
            ' otherwise a new LoginService is asked on every call. For a new record this happens
            ' twice.
            Dim result As Guid = Guid.Empty

            ' Check for property
            If (Me._stfpId.Equals(Nothing) OrElse _
                Me._stfpId.Equals(Guid.Empty)) Then
                ' Use login service
                result = DirectCast(New LoginService(), ILoginService).GetStfpID()
            Else
                ' Use property
                result = Me._stfpId
            End If

            Return result

        End Function
        ''' <summary>
        ''' Gets the user name given a user/staff person ID.
        ''' </summary>
        ''' <param name="id">The user/staff person ID.</param>
        ''' <returns>The user name.</returns>
        Private Function GetUserName(ByVal id As System.Guid) As String
            Dim result As String = String.Empty
            ' The user map is loaded once on first use and reused afterwards. If the service
            ' returns Nothing, the load is retried on the next call.
            If _users Is Nothing Then
                Dim service As ILoginService = New LoginService
                _users = service.GetUserNames()
            End If
            ' An unknown ID yields an empty string.
            If (Not _users Is Nothing AndAlso _
                _users.ContainsKey(id)) Then
                result = _users(id)
            End If

            Return result

        End Function

#End Region


        ''' <summary>
        ''' Converts a <see cref="cMasterScheduleColumn">business</see> entity
        '''   into a <see cref="MasterScheduleColumn">service</see> entity.
        ''' </summary>
        ''' <param name="service">The entity translator service.</param>
        ''' <param name="value">The business entity to convert.</param>
        ''' <returns>The service entity.</returns>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cMasterScheduleColumn) As MasterScheduleColumn

            ' Create the instance of the record
            Dim result As New MasterScheduleColumn()

            ' The flags pass through so the service side can pick insert, update or no action, and
            ' they drive the audit stamps below.
            result.isNew = value.isNew
            result.isChanged = value.isChanged

            ' Map the entity
            result.ID = value.ID

            result.MS_Id = value.MS_Id

            ' The creator and creation time are stamped only for new records. Existing records
            ' keep their stored values.
            If (value.isNew) Then
                result.InsertStfpID = Me.GetStfpID()
            Else
                result.InsertStfpID = value.InsertStfpID
            End If

            If (value.isNew) Then
                result.InsertDt = Date.UtcNow
            Else
                result.InsertDt = value.InsertDt
            End If

            result.SR_ID = value.SR_ID

            ' The modifier and modify time are refreshed for new or changed records. Date.UtcNow
            ' keeps stored times in UTC, matching the ToLocalTime conversions in
            ' ServiceToBusiness.
            If (value.isChanged Or value.isNew) Then
                result.ModifyStfpID = Me.GetStfpID()
            Else
                result.ModifyStfpID = value.ModifyStfpID
            End If

            If (value.isChanged Or value.isNew) Then
                result.ModifyDt = Date.UtcNow
            Else
                result.ModifyDt = value.ModifyDt
            End If

            result.DisplayText = value.DisplayText

            Return result

        End Function
        ''' <summary>
        ''' Converts a <see cref="MasterScheduleColumn">service</see> entity
        '''   into a <see cref="cMasterScheduleColumn">business</see> entity.
        ''' </summary>
        ''' <param name="service">The entity translator service.</param>
        ''' <param name="value">The service entity to convert.</param>
        ''' <returns>The business entity.</returns>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As MasterScheduleColumn) As cMasterScheduleColumn

            ' Create the instance of the record
            Dim result As New cMasterScheduleColumn()

            ' Clear the original values
            result.OriginalValues.Clear()

            ' Map the entity
            result.ID = value.ID
            ' Original values are recorded under the property names for change tracking.
            result.OriginalValues.Add("ID", value.ID)

            result.MS_Id = value.MS_Id
            result.OriginalValues.Add("MS_Id", value.MS_Id)

            result.InsertStfpID = value.InsertStfpID
            result.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

            result.InsertDt = value.InsertDt
            result.OriginalValues.Add("InsertDt", value.InsertDt)
            ' ToLocalTime treats a value of unspecified kind as UTC.
            result.LocalInsertDt = value.InsertDt.ToLocalTime

            result.SR_ID = value.SR_ID
            result.OriginalValues.Add("SR_ID", value.SR_ID)

            result.ModifyStfpID = value.ModifyStfpID
            result.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' This may call the login service on first use.
            result.ModifiedUserName = GetUserName(value.ModifyStfpID)

            result.ModifyDt = value.ModifyDt
            result.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' ModifiedDate is the UTC day and LocalModifiedDate the local day, which can differ
            ' near midnight. The "/" follows the current culture's date separator.
            result.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            result.LocalModifiedDt = value.ModifyDt.ToLocalTime
            result.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

            result.DisplayText = value.DisplayText
            result.OriginalValues.Add("DisplayText", value.DisplayText)

            Return result

        End Function

        ''' <summary>
        ''' Keep a reference to the list of users.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' This lets the caller supply the staff ID and a preloaded user map. Guid.Empty or Nothing
        ''' falls back to the login service.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            MyBase.New()
            _stfpId = stfpId
            _users = users
        End Sub

    End Class
End Namespace
