' Converts appointment records in both directions between the service-layer Appointment shape and
' the client-side cAppointment business shape, as overrides of the two hooks of the generic mapper
' translator. ServiceToBusiness copies each field and records its loaded value in OriginalValues
' under the property's name. It also converts stored times to local time and keeps the received
' values in the AsSaved properties. BusinessToService copies the fields back and stamps the audit
' fields with the staff person ID, and it uses the AsSaved values to send unchanged times back
' exactly as they were loaded. Two private helpers supply the current staff person ID and the user
' names, falling back to a LoginService when the constructor did not provide them. The user-name
' dictionary is cached in a field and reused for the life of the instance.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.LoginController.Interface.Services

Namespace EntityTranslators
	''' <summary>
	''' This class provides translation between <see cref="Appointment">service</see>
	'''   and <see cref="cAppointment">business</see> entities.
	''' </summary>
	Public Class AppointmentTranslator
        Inherits EntityMapperTranslator(Of cAppointment, Appointment)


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
            ' An empty StfpID means none was supplied, so every such call creates a new
            ' LoginService and asks it for the ID; BusinessToService calls this up to twice for a
            ' new record.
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
            ' Loads the user-name dictionary on first use and keeps it for later calls; if the
            ' login service returns Nothing, the load is tried again on the next call.
            If _users Is Nothing Then
                Dim service As ILoginService = New LoginService
                _users = service.GetUserNames()
            End If
            ' An ID with no entry, including Guid.Empty, yields an empty string rather than an
            ' error.
            If (Not _users Is Nothing AndAlso _
                _users.ContainsKey(id)) Then
                result = _users(id)
            End If

            Return result

        End Function

#End Region

#Region " Public Methods "

#End Region

        ''' <summary>
		''' Converts a <see cref="cAppointment">business</see> entity
		'''   into a <see cref="Appointment">service</see> entity.
		''' </summary>
		''' <param name="service">The entity translator service.</param>
		''' <param name="value">The business entity to convert.</param>
		''' <returns>The service entity.</returns>
		Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cAppointment) As Appointment

			' Create the instance of the record
			Dim result As New Appointment()

			' The new and changed flags are carried over to the service entity and also drive the
			' audit stamping below.
			result.isNew = value.isNew
			result.isChanged = value.isChanged

			' Map the entity
			result.ID = value.ID

			' Plain fields are copied one to one, with no conversion or validation.
			result.BFam_ID = value.BFam_ID

			result.Resource_ID = value.Resource_ID

			result.AppointmentTypeCd = value.AppointmentTypeCd

			result.WICAppointmentTypeCd = value.WICAppointmentTypeCd

			result.Subject = value.Subject

			result.OverBookAllowIn = value.OverBookAllowIn

			result.WalkInIn = value.WalkInIn

			result.ExceedProcStandardIn = value.ExceedProcStandardIn

			result.ProcStandardReasonCd = value.ProcStandardReasonCd

			result.Note = value.Note

			result.MaxStudentNr = value.MaxStudentNr

            result.UpdatedMaxStudentNr = value.UpdatedMaxStudentNr

            result.OverBookReason = value.OverBookReason

            result.AppointmentStatusCd = value.AppointmentStatusCd

            result.RescheduledReason = value.RescheduledReason

            result.Stfp_ID = value.Stfp_ID

            result.Org_ID = value.Org_ID

            result.NEClass_ID = value.NEClass_ID

            result.AutoDialResult = value.AutoDialResult

            result.AutoDialPhoneNr = value.AutoDialPhoneNr

            result.AutoDialResponse = value.AutoDialResponse

            ' Insert audit fields are set only for a new record, using the current staff person ID
            ' and the current UTC time; an existing record keeps the values it was loaded with.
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

            ' Modify audit fields are restamped for both new and changed records, so a new record
            ' gets insert and modify stamps from the same staff person, with the times a few ticks
            ' apart.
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

            result.Cln_ID = value.Cln_ID

            ' Sends the loaded value back untouched when the displayed local time still matches
            ' it. For example, a value loaded as 14:00 UTC with a local offset of minus five hours
            ' gives StartTime 09:00 and StartTimeAsSaved 14:00. If StartTime is still 09:00, the
            ' 14:00 value is sent; if it was edited to 10:00, the local 10:00 is sent as is.
            ' DateTime.Equals compares ticks only, not Kind.
            If (value.StartTimeAsSaved.ToLocalTime.Equals(value.StartTime)) Then
                ' Service and business are equal, convert from AsSaved for UTC
                result.StartTime = value.StartTimeAsSaved
            Else
                ' Service and business are not equal, convert local
                result.StartTime = value.StartTime
            End If
            ' End time follows the same rule as start time.
            If (value.EndTimeAsSaved.ToLocalTime.Equals(value.EndTime)) Then
                ' Service and business are equal, convert from AsSaved for UTC
                result.EndTime = value.EndTimeAsSaved
            Else
                ' Service and business are not equal, convert local
                result.EndTime = value.EndTime
            End If

            ' The saved value is reused only when both the current and the saved value are present
            ' and match. A date cleared by the user is sent as Nothing, and a newly set date is
            ' sent as its local value.
            If Not value.AutoDialFileDt Is Nothing AndAlso _
               Not value.AutoDialFileDtAsSaved Is Nothing AndAlso _
               value.AutoDialFileDtAsSaved.Value.ToLocalTime.Equals(value.AutoDialFileDt.Value) Then
                ' Service and business are equal, convert from AsSaved for UTC
                result.AutoDialFileDt = value.AutoDialFileDtAsSaved
            Else
                ' Service and business are not equal, convert local
                result.AutoDialFileDt = value.AutoDialFileDt
            End If

            Return result

        End Function
        ''' <summary>
		''' Converts a <see cref="Appointment">service</see> entity
		'''   into a <see cref="cAppointment">business</see> entity.
		''' </summary>
		''' <param name="service">The entity translator service.</param>
		''' <param name="value">The service entity to convert.</param>
		''' <returns>The business entity.</returns>
		Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As Appointment) As cAppointment

			' Create the instance of the record
			Dim result As New cAppointment()

			' Clear the original values
			result.OriginalValues.Clear()

			' Map the entity
			result.ID = value.ID
			' Each original value is keyed by the property's own name, with one entry for each
			' mapped field.
			result.OriginalValues.Add("ID", value.ID)

			result.BFam_ID = value.BFam_ID
			result.OriginalValues.Add("BFam_ID", value.BFam_ID)

			result.Resource_ID = value.Resource_ID
			result.OriginalValues.Add("Resource_ID", value.Resource_ID)

			result.AppointmentTypeCd = value.AppointmentTypeCd
            result.OriginalValues.Add("AppointmentTypeCd", value.AppointmentTypeCd)

            result.WICAppointmentTypeCd = value.WICAppointmentTypeCd
			result.OriginalValues.Add("WICAppointmentTypeCd", value.WICAppointmentTypeCd)

			result.Subject = value.Subject
			result.OriginalValues.Add("Subject", value.Subject)

			result.OverBookAllowIn = value.OverBookAllowIn
			result.OriginalValues.Add("OverBookAllowIn", value.OverBookAllowIn)

			result.WalkInIn = value.WalkInIn
			result.OriginalValues.Add("WalkInIn", value.WalkInIn)

			result.ExceedProcStandardIn = value.ExceedProcStandardIn
			result.OriginalValues.Add("ExceedProcStandardIn", value.ExceedProcStandardIn)

			result.ProcStandardReasonCd = value.ProcStandardReasonCd
			result.OriginalValues.Add("ProcStandardReasonCd", value.ProcStandardReasonCd)

			result.Note = value.Note
			result.OriginalValues.Add("Note", value.Note)

			result.MaxStudentNr = value.MaxStudentNr
			result.OriginalValues.Add("MaxStudentNr", value.MaxStudentNr)

            result.UpdatedMaxStudentNr = value.UpdatedMaxStudentNr
            result.OriginalValues.Add("UpdatedMaxStudentNr", value.UpdatedMaxStudentNr)

            result.OverBookReason = value.OverBookReason
            result.OriginalValues.Add("OverBookReason", value.OverBookReason)

            result.AppointmentStatusCd = value.AppointmentStatusCd
            result.OriginalValues.Add("AppointmentStatusCd", value.AppointmentStatusCd)

            result.RescheduledReason = value.RescheduledReason
            result.OriginalValues.Add("RescheduledReason", value.RescheduledReason)

            result.Stfp_ID = value.Stfp_ID
            result.OriginalValues.Add("Stfp_ID", value.Stfp_ID)

            result.Org_ID = value.Org_ID
            result.OriginalValues.Add("Org_ID", value.Org_ID)

            result.NEClass_ID = value.NEClass_ID
            result.OriginalValues.Add("NEClass_ID", value.NEClass_ID)

            result.AutoDialResult = value.AutoDialResult
            result.OriginalValues.Add("AutoDialResult", value.AutoDialResult)

            result.AutoDialPhoneNr = value.AutoDialPhoneNr
            result.OriginalValues.Add("AutoDialPhoneNr", value.AutoDialPhoneNr)

            result.AutoDialResponse = value.AutoDialResponse
            result.OriginalValues.Add("AutoDialResponse", value.AutoDialResponse)

            result.InsertStfpID = value.InsertStfpID
			result.OriginalValues.Add("InsertStfpID", value.InsertStfpID)

			result.InsertDt = value.InsertDt
			result.OriginalValues.Add("InsertDt", value.InsertDt)
            ' InsertDt and its original value stay as received; only the LocalInsertDt companion
            ' is converted to local time.
            result.LocalInsertDt = value.InsertDt.ToLocalTime

            result.ModifyStfpID = value.ModifyStfpID
			result.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' Resolves the last modifier's name through the cached user dictionary, giving an
            ' empty string when the ID is unknown.
            result.ModifiedUserName = GetUserName(value.ModifyStfpID)

            result.ModifyDt = value.ModifyDt
			result.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' ModifiedDate formats the received value while LocalModifiedDate formats the local
            ' one, so near midnight the two can show different days; the slash in the format
            ' becomes the current culture's date separator.
            result.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            result.LocalModifiedDt = value.ModifyDt.ToLocalTime
            result.LocalModifiedDate = value.ModifyDt.ToLocalTime.ToString("MM/dd/yyyy")

			result.Cln_ID = value.Cln_ID
			result.OriginalValues.Add("Cln_ID", value.Cln_ID)

			' StartTime is shown in local time, while StartTimeAsSaved keeps the received value
			' for the equality test in BusinessToService; ToLocalTime treats a value of
			' unspecified Kind as UTC.
			result.StartTime = value.StartTime.ToLocalTime
            result.StartTimeAsSaved = value.StartTime
			' StartTimeDate takes the date of the received value, not of the local time. For
			' example, 02:00 UTC with a minus five hour offset shows as 21:00 on the previous
			' local day.
			result.StartTimeDate = value.StartTime.Date
			' Unlike the audit dates, the original value recorded for StartTime is the local one.
			result.OriginalValues.Add("StartTime", result.StartTime)

			result.EndTime = value.EndTime.ToLocalTime
            result.EndTimeAsSaved = value.EndTime
			result.EndTimeDate = value.EndTime.Date
			result.OriginalValues.Add("EndTime", result.EndTime)

			' A missing auto-dial file date leaves all three related properties Nothing; otherwise
			' the date gets the same local and as-saved treatment as StartTime.
			If value.AutoDialFileDt Is Nothing Then
                result.AutoDialFileDt = value.AutoDialFileDt
                result.AutoDialFileDtAsSaved = value.AutoDialFileDt
				result.AutoDialFileDtDate = Nothing
			Else
				result.AutoDialFileDt = value.AutoDialFileDt.Value.ToLocalTime
                result.AutoDialFileDtAsSaved = value.AutoDialFileDt
				result.AutoDialFileDtDate = value.AutoDialFileDt.Value.Date
            End If
            ' The original value recorded here is the local date, or Nothing when no date was
            ' received.
            result.OriginalValues.Add("AutoDialFileDt", result.AutoDialFileDt)

            Return result

        End Function

        ''' <summary>
        ''' Keep a reference to the list of users.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        ''' <summary>
        ''' Leaves StfpID empty and the user cache unset, so both come from LoginService when first
        ''' needed.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Lets a caller supply the staff person ID and a shared user-name dictionary, so no
        ''' login-service lookups are needed; passing Guid.Empty or Nothing still falls back to the
        ''' service.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            MyBase.New()
            ' _stfpId is the backing field of the StfpID auto-property, since Visual Basic names
            ' are case-insensitive.
            _stfpId = stfpId
            _users = users
        End Sub

    End Class
End Namespace
