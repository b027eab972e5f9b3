' Backs the master schedule and template editing view for one clinic. It loads both datasets from
' the scheduler proxy service, translates them into client entities and exposes them, together
' with code lists, staff and appointment durations, for the view to bind. The view calls back in
' to create and delete rows, check appointment types and find day records, and to save. Saving
' translates the edited entities back, sends both to the service and replaces the local copies
' with what comes back. Setting SelectedClinicId reloads both datasets, so OnViewReady has to set
' it before the view binds. ManualChangeCheck and CheckAndSave decide whether a close may go
' ahead.
#Region "Namespaces"

Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports System.Windows.Forms

Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

Imports TALMEBEX.Infrastructure.Interface.CustomException
Imports TALMEBEX.UserController.Interface.Services
Imports TALMEBEX.UserController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdminSchedulerProxyService
Imports TALMEBEX.WICAppointmentDetails.Interface.BusinessEntities

#End Region

Public Class MasterSchedulePresenter
    Inherits Presenter(Of IMasterSchedule)

#Region "Variables"
    ''' <summary>
    ''' The view name that GetAccess and GetExecuteLevel pass to the security service as the
    ''' permission key.
    ''' </summary>
    Private _viewName As String = "Master Schedule/Template"
    Private _access As Infrastructure.Interface.IUnitAccess
    Private _selectedClinicId As Guid
    Private _userID As Guid
#End Region

#Region "Properties"

    ''' <summary>
    ''' Published to every subscriber of the global "ShowMessages" topic. DisplayErrors is the only
    ''' place shown that raises it.
    ''' </summary>
    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of cErrorMessage)))

    ''' <summary>
    ''' The clinic whose schedule and templates are being edited. It also becomes Cln_ID on the new
    ''' rows made by the Create functions.
    ''' </summary>
    Public Property SelectedClinicId() As Guid
        Get
            Return _selectedClinicId
        End Get
        Set(ByVal value As Guid)
            _selectedClinicId = value
            ' Any assignment, even of the same value, reloads both entities from the service and
            ' drops unsaved edits. Callers must save first if they want to keep them.
            RetrieveMainData()
        End Set
    End Property

    Public Property UserID() As Guid
        Get
            Return _userID
        End Get
        Set(ByVal value As Guid)
            _userID = value
        End Set
    End Property


#End Region

#Region "Service Properties"


    <ServiceDependency()> _
    Public WriteOnly Property SystemAdminSchedulerProxyService() As ISystemAdminSchedulerProxyService
        Set(ByVal value As ISystemAdminSchedulerProxyService)
            _systemAdminSchedulerProxyService = value
        End Set
    End Property
    Private _systemAdminSchedulerProxyService As ISystemAdminSchedulerProxyService


    <ServiceDependency()> _
    Public WriteOnly Property Translator() As Infrastructure.Interface.Services.IEntityTranslatorService
        Set(ByVal value As Infrastructure.Interface.Services.IEntityTranslatorService)
            _translator = value
        End Set
    End Property
    Private _translator As Infrastructure.Interface.Services.IEntityTranslatorService

    ''' <summary>
    ''' The master schedule dataset: days, their columns, appointments, resources, their deleted
    ''' lists and update history. Save and RetrieveMainData replace the instance, so callers should
    ''' not hold on to an old reference.
    ''' </summary>
    Public Property Data() As cMasterScheduleDataSetEntity
        Get
            Return _masterScheduleEntity
        End Get
        Set(ByVal value As cMasterScheduleDataSetEntity)
            _masterScheduleEntity = value
        End Set
    End Property
    Private _masterScheduleEntity As cMasterScheduleDataSetEntity

    ''' <summary>
    ''' The template dataset, which Save and RetrieveMainData replace in the same way as Data.
    ''' </summary>
    Public Property TemplateData() As cTemplateDataSetEntity
        Get
            Return _templateEntity
        End Get
        Set(ByVal value As cTemplateDataSetEntity)
            _templateEntity = value
        End Set
    End Property
    Private _templateEntity As cTemplateDataSetEntity

    <ServiceDependency()> _
    Public WriteOnly Property CodeService() As ICodeService
        Set(ByVal value As ICodeService)
            _codeService = value
        End Set
    End Property
    Private _codeService As ICodeService

    ''' <summary>
    ''' These three properties come from code list 4, fetched three times with different flag pairs
    ''' in OnViewReady.
    ''' </summary>
    Public ReadOnly Property DataWICApptTypeCd() As cCodeType
        Get
            Return _WICApptTypeCodes
        End Get
    End Property
    Private _WICApptTypeCodes As cCodeType

    Public ReadOnly Property DataWICApptTypeCdActiveOnly() As cCodeType
        Get
            Return _WICApptTypeCodesActiveOnly
        End Get
    End Property
    Private _WICApptTypeCodesActiveOnly As cCodeType

    Public ReadOnly Property DataWICApptTypeCodesWithSpace() As cCodeType
        Get
            Return _WICApptTypeCodesWithSpace
        End Get
    End Property
    Private _WICApptTypeCodesWithSpace As cCodeType


    Public ReadOnly Property DataApptTypeCd() As cCodeType
        Get
            Return _apptTypecodes
        End Get
    End Property
    Private _apptTypecodes As cCodeType

    Public ReadOnly Property SpokenLanguageCd() As cCodeType
        Get
            Return _spokenLanguageCodes
        End Get
    End Property
    Private _spokenLanguageCodes As cCodeType
    Public ReadOnly Property ScheduleModeCd() As cCodeType
        Get
            Return _scheduleModeCodes
        End Get
    End Property
    Private _scheduleModeCodes As cCodeType

    <ServiceDependency()> _
    Public WriteOnly Property UserService() As IUserService
        Set(ByVal value As IUserService)
            _userService = value
        End Set
    End Property
    Private _userService As IUserService

    ''' <summary>
    ''' Staff for the clinic in the user's FFClinicID setting, loaded once in OnViewReady.
    ''' </summary>
    Public ReadOnly Property StaffPerson() As ClientList(Of cStaffPerson)
        Get
            Return _staffPerson
        End Get
    End Property
    Private _staffPerson As ClientList(Of cStaffPerson)

    Public ReadOnly Property Access() As IUnitAccess
        Get
            Return _access
        End Get
    End Property

    ''' <summary>
    ''' Asks for unit permission under the "SA" area for this view; the overload that takes a clinic
    ''' uses "SCHD" and that clinic.
    ''' </summary>
    Public Overridable Function GetAccess() As IUnitAccess
        Return WorkItem.Services.Get(Of SecurityController.Interface.Services.ISecurityService)(True).GetUnitPermission("SA", _viewName)
    End Function

    ''' <summary>
    ''' Rebuilt on every read, and each read calls the security and agency services again.
    ''' </summary>
    Public ReadOnly Property clinicList() As ClientList(Of cClinicList)
        Get
            Dim execLevel As Infrastructure.Interface.Level = GetExecuteLevel(_viewName)
            Dim clnList As New ClientList(Of cClinicList)
            ' The execute level picks the list. Self gives just the user's own clinic, Site gives
            ' the clinics of the user's LAID, and State gives every clinic. Any other level leaves
            ' the list empty.
            Select Case execLevel
                Case Infrastructure.Interface.Level.Self
                    clnList.Add(_localAgencyService.GetClinic(_userLoginService.GetUserApplicationSetting().ClinicID))
                Case Infrastructure.Interface.Level.Site
                    clnList = _localAgencyService.GetMyClinics(False, True, _userLoginService.GetUserApplicationSetting().LAID)
                Case Infrastructure.Interface.Level.State
                    clnList = _localAgencyService.GetMyClinics(False, True)
            End Select
            Return clnList
        End Get
    End Property

    Public Function GetExecuteLevel(ByVal viewName As String) As Infrastructure.Interface.Level
        Return WorkItem.Services.Get(Of SecurityController.Interface.Services.ISecurityService)(True).GetExecutePermissionLevel("SA", viewName)
    End Function

    Public Overridable Function GetAccess(ByVal clinicId As System.Guid) As Infrastructure.Interface.IUnitAccess
        Return WorkItem.Services.Get(Of SecurityController.Interface.Services.ISecurityService)(True).GetUnitPermission("SCHD", _viewName, , clinicId)
    End Function


    <ServiceDependency()> _
    Public WriteOnly Property LocalAgencyService() As ILocalAgencyService
        Set(ByVal value As ILocalAgencyService)
            _localAgencyService = value
        End Set
    End Property
    Private _localAgencyService As ILocalAgencyService

    Public Property ClinicCodes() As List(Of cClinicList)
        Get
            Return _clinicCodes
        End Get
        Set(ByVal value As List(Of cClinicList))
            _clinicCodes = value
        End Set
    End Property
    Private _clinicCodes As List(Of cClinicList)


    <ServiceDependency()> _
    Public Property ErrService() As IErrorMessageService
        Get
            Return _errService
        End Get
        Set(ByVal value As IErrorMessageService)
            _errService = value
        End Set
    End Property
    Private _errService As IErrorMessageService

    <ServiceDependency()> _
    Public WriteOnly Property UserLoginService() As LoginController.Interface.Services.ILoginService
        Set(ByVal value As LoginController.Interface.Services.ILoginService)
            _userLoginService = value
        End Set
    End Property
    Private _userLoginService As LoginController.Interface.Services.ILoginService

#End Region

    ''' <summary>
    ''' Appointment detail data fetched once in OnViewReady.
    ''' </summary>
    Public ReadOnly Property AppointmentDurations() As CWICAppointmentDetailsDataSetEntity
        Get
            Return _appointmentDurations
        End Get
    End Property
    Private _appointmentDurations As CWICAppointmentDetailsDataSetEntity
#Region "Main Functions"

    ''' <summary>
    ''' Loads everything the view binds to, then binds. BindData and UpdateTimeRulerInterval run
    ''' last because they read the properties filled above.
    ''' </summary>
    Public Overrides Sub OnViewReady()

        GC.Collect()

        MyBase.OnViewReady()

        ' Show status message.
        ShowSystemMessage()

        ' Add save task to be processed in background.
        AddSaveTask("Save", "&Save")

        ' Set variables
        _clinicCodes = Me.clinicList
        ' The three code-type-4 lists differ only in the two flags passed to GetCodeList.
        _WICApptTypeCodes = _codeService.GetCodeList(4, False, False)
        _WICApptTypeCodesActiveOnly = _codeService.GetCodeList(4, False, True)
        _WICApptTypeCodesWithSpace = _codeService.GetCodeList(4, True, False)

        ' Starts on the user's own clinic. The property setter fetches the schedule and template
        ' data here.
        Me.SelectedClinicId = _userLoginService.GetUserApplicationSetting().ClinicID
        _apptTypecodes = _codeService.GetCodeList(5)
        _spokenLanguageCodes = _codeService.GetCodeList(9, True)
        _staffPerson = _userService.GetAllStaffPersonByClinic(_userLoginService.GetUserApplicationSetting().FFClinicID, True, True)
        _appointmentDurations = _translator.Translate(Of CWICAppointmentDetailsDataSetEntity)(_systemAdminSchedulerProxyService.GetWICAppointmentDetails())
        _scheduleModeCodes = _codeService.GetCodeList(129)
        ' UserID is set only at this point. Create functions called before it would stamp the
        ' audit fields with an empty Guid.
        _userID = _userLoginService.GetStfpID()

        Me.View.BindData()
        Me.View.UpdateTimeRulerInterval()

    End Sub

    ''' <summary>
    ''' Reads the schedule and templates of _selectedClinicId and replaces both entities. Edits not
    ''' yet saved are dropped.
    ''' </summary>
    Private Sub RetrieveMainData()
        DisplayStatus("Retrieving data...")
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        ' The service returns its own data types, and the translator turns them into the client
        ' entities the view binds.
        _masterScheduleEntity = _translator.Translate(Of cMasterScheduleDataSetEntity)(_systemAdminSchedulerProxyService.GetSchedulerMasterScheduleByClinicID(_selectedClinicId))
        _templateEntity = _translator.Translate(Of cTemplateDataSetEntity)(_systemAdminSchedulerProxyService.GetSchedulerTemplatesByClinicID(_selectedClinicId))



        DisplayStatus("Ready")
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends the errors out through the global "ShowMessages" event. Nothing is displayed here
    ''' directly.
    ''' </summary>
    Public Sub DisplayErrors(ByVal errors As ClientList(Of cErrorMessage))
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errors))
    End Sub

    ''' <summary>
    ''' Fires the global "StatusUpdate" topic. DoEvents then lets the message paint, since the loads
    ''' and saves that follow run on the UI thread.
    ''' </summary>
    Public Sub DisplayStatus(ByVal statusMessage As String)
        Me.WorkItem.EventTopics("StatusUpdate").Fire(Me, New EventArgs(Of String)(statusMessage), Nothing, PublicationScope.Global)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Lets the view start a save directly; the result is the same as Save's.
    ''' </summary>
    Public Function SaveFromView() As Boolean
        Return Save()
    End Function

    ''' <summary>
    ''' Resets view focus before the base save, so the value being edited is committed first.
    ''' </summary>
    Protected Overrides Sub StartSave()

        Me.View.FocusReset()

        MyBase.StartSave()

    End Sub

    ''' <summary>
    ''' Returns True when the view validates, whether or not anything needed saving. Returns False
    ''' when validation fails. Exceptions are rethrown after the catch block runs.
    ''' </summary>
    Protected Overrides Function Save() As Boolean

        Dim success As Boolean = False

        Try
            ' Mouse is locked and layout suspended for the whole save. The Finally block undoes
            ' both on every path, including a rethrown exception.
            LockMouse()
            Me.View.SuspendLayout()
            Me.View.FocusReset()

            If Me.View.Validated Then

                ' Or rather than OrElse, so CheckIfSaveNeeded runs on both entities even when the
                ' first one reports a change.
                If _masterScheduleEntity.CheckIfSaveNeeded() Or _templateEntity.CheckIfSaveNeeded Then

                    DisplayStatus("Saving Data...")
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Dim originalDateTime As Date = Date.Now
                    ' The first history row gets a new ModifyStfpID. Its ModifyDt, as loaded, is
                    ' remembered and later written onto the translated entity sent to the service.
                    ' With no history rows, originalDateTime stays at the current local time.
                    If _masterScheduleEntity.cMasterScheduleUpdateHistoryList.Count <> 0 Then
                        _masterScheduleEntity.cMasterScheduleUpdateHistoryList.Item(0).ModifyStfpID = Guid.NewGuid()
                        originalDateTime = _masterScheduleEntity.cMasterScheduleUpdateHistoryList.Item(0).ModifyDt
                    End If

                    ' Unchanged rows are taken out so that only edits are translated and sent. The
                    ' catch block calls RestoreUnchanged to put them back if the save fails.
                    _masterScheduleEntity.RemoveUnchanged()


                    ' New or changed days get MasterScheduleDt copied from MasterScheduleDtDate
                    ' before translation, so the service receives that value.
                    For Each ms As TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities.cMasterSchedule In _masterScheduleEntity.cMasterScheduleList
                        If ms.isChanged OrElse ms.isNew Then
                            ms.MasterScheduleDt = ms.MasterScheduleDtDate
                        End If
                    Next

                    ' Translated after RemoveUnchanged and the date copy, so the service entity
                    ' holds only the edited rows with their final dates.
                    Dim MScheduleEntity As Services.SystemAdministration.BusinessObjects.MasterScheduleDataSetEntity = _translator.Translate(Of Services.SystemAdministration.BusinessObjects.MasterScheduleDataSetEntity)(_masterScheduleEntity)

                    If (MScheduleEntity.MasterScheduleUpdateHistoryList.GetLength(0) > 0) Then
                        MScheduleEntity.MasterScheduleUpdateHistoryList(0).ModifyDt = originalDateTime
                    End If

                    ' Save The MasterSchedule
                    Dim savedMasterScheduleEntity As Services.SystemAdministration.BusinessObjects.MasterScheduleDataSetEntity = _systemAdminSchedulerProxyService.SaveMasterScheduleByClinicID(_selectedClinicId, MScheduleEntity)
                    ' Released only once the service has the changes, so a failed call keeps them.
                    _masterScheduleEntity.Dispose()
                    _masterScheduleEntity = Nothing
                    ' The local master entity is swapped for the service's returned copy, so new
                    ' IDs and states come from the server.
                    _masterScheduleEntity = _translator.Translate(Of cMasterScheduleDataSetEntity)(savedMasterScheduleEntity)


                    ' Templates are saved after the master schedule and always sent, even when
                    ' only the master schedule changed.
                    Dim TemplateEntity As Services.SystemAdministration.BusinessObjects.TemplateDataSetEntity = _translator.Translate(Of Services.SystemAdministration.BusinessObjects.TemplateDataSetEntity)(_templateEntity)
                    ' Save The Template
                    Dim savedTemplateEntity As Services.SystemAdministration.BusinessObjects.TemplateDataSetEntity = _systemAdminSchedulerProxyService.SaveTemplateByClinicID(_selectedClinicId, TemplateEntity)
                    _templateEntity = _translator.Translate(Of cTemplateDataSetEntity)(savedTemplateEntity)

                    'CheckForErrors
                    If (savedMasterScheduleEntity.Status <> 0) Then
                        ' A nonzero Status means the service did not accept the master schedule.
                        ' Fresh data is reloaded from the server, replacing both entities just set
                        ' from the save replies.
                        RetrieveMainData()
                        Dim errors As New ClientList(Of cErrorMessage)
                        Dim msg = ErrService.GetErrorMessage(5022)
                        ' Message 5022 is a format string whose placeholder is filled with the
                        ' ModifiedUserName from the first history row of the reloaded data. This
                        ' assumes that list is not empty.
                        msg.PublicErrorDc = String.Format(msg.PublicErrorDc, _masterScheduleEntity.cMasterScheduleUpdateHistoryList.Item(0).ModifiedUserName)
                        MessageBox.Show(msg.PublicErrorDc, "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    ' The returned service entity has already been translated, so it is released
                    ' here.
                    savedMasterScheduleEntity.Dispose()
                    savedMasterScheduleEntity = Nothing

                    ' Rebinding is needed because both entity instances were replaced above.
                    Me.View.BindData()
                    Cursor.Current = Cursors.WaitCursor
                    Me.View.RefreshAfterSave()
                    Cursor.Current = Cursors.WaitCursor


                End If
                success = True

            Else
                success = False
            End If

        Catch ex As Exception
            ' Only this path leaves success False after a valid view; the exception still goes on
            ' to the caller.
            success = False
            ' A save that failed keeps every row, as the view still shows them.
            If _masterScheduleEntity IsNot Nothing Then _masterScheduleEntity.RestoreUnchanged()
            Throw ' Send to global exception handling.

        Finally

            ' Runs on every exit: resumes layout, resets the cursor that the save set to wait, and
            ' restores the "Ready" status.
            DisplayStatus("Refreshing...")
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.View.ResumeLayout()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            DisplayStatus("Ready")

            UnLockMouse()

        End Try

        Return success

    End Function

    ''' <summary>
    ''' Template names are compared case-sensitively with trailing spaces ignored. "Morning  "
    ''' matches "Morning", but "morning" and " Morning" do not.
    ''' </summary>
    Public Function DoesTemplateNameExist(ByVal name As String) As Boolean
        ' Returns true if name already exists, false if it is unique
        For Each ts As cTemplateSchedule In TemplateData.cTemplateScheduleList()
            If ts.Name.TrimEnd = name.TrimEnd Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True, and raises error 5010 through DisplayErrors, only when the appointment has a
    ''' WIC type, its LabelId is 0, and the column's resource requires a different type. A resource
    ''' with no AppointmentTypeCd accepts any type. For example, a "B" appointment dropped on a
    ''' resource set to "A" returns True, while on an empty-type resource it returns False.
    ''' </summary>
    Public Function CheckApptTypeAgainstColApptType(ByVal apt As DevExpress.XtraScheduler.Appointment, ByVal columnResourceID As Integer) As Boolean
        Dim status As Boolean = False

        ' Appointments with no WIC type or a nonzero label are never checked and return False.
        If Not String.IsNullOrEmpty(CStr(apt.CustomFields("WICAppointmentTypeCd"))) AndAlso apt.LabelId = 0 Then
            For Each sr As cScheduleResource In Me.Data.cScheduleResourceList()
                If sr.Resource_Id = columnResourceID Then
                    If String.IsNullOrEmpty(sr.AppointmentTypeCd) OrElse sr.AppointmentTypeCd = apt.CustomFields("WICAppointmentTypeCd").ToString Then
                        Exit For
                    Else
                        Dim errs As New ClientList(Of cErrorMessage)
                        Dim msg = ErrService.GetErrorMessage(5010)
                        errs.Add(msg)
                        DisplayErrors(errs)
                        status = True
                        Exit For
                    End If
                End If
            Next

        End If

        Return status


    End Function

    ''' <summary>
    ''' Looks up the day record through FindFirstInTheList, keyed on MasterScheduleDt equal to d.
    ''' Returns Nothing when no day matches.
    ''' </summary>
    Public Function GetMasterScheduleRecordForADay(ByVal d As DateTime) As cMasterSchedule
        Dim ms As cMasterSchedule = Nothing
        Dim ht As Hashtable = New Hashtable()
        ht.Add("MasterScheduleDt", d)
        Me.Data.cMasterScheduleList.FindFirstInTheList(ht, ms)
        Return ms
    End Function


    ''' <summary>
    ''' A more convenient way to find out which dates on the calendar need to be grey-ed out
    ''' </summary>
    Public Function IsResourceOpenOnDay(ByVal r As DevExpress.XtraScheduler.Resource, ByVal d As DateTime) As Boolean
        'Linear search through the columns of the day.
        Dim isOpen As Boolean = False
        ' A day with no master schedule record counts as closed for every resource.
        Dim ms As Object = GetMasterScheduleRecordForADay(d)
        If ms IsNot Nothing Then
            ' A resource is open on a day only if one of that day's columns has SR_ID equal to the
            ' resource Id.
            For Each msc As cMasterScheduleColumn In ms.cMasterScheduleColumnList
                If msc.SR_ID = r.Id Then
                    isOpen = True
                    Exit For
                End If
            Next
        End If
        Return isOpen
    End Function


#End Region

#Region "Creating Entities Functions"

    ''' <summary>
    ''' Public wrappers so the view can call the base class's mouse lock and unlock.
    ''' </summary>
    Public Sub LockTheMouse()
        LockMouse()
    End Sub
    Public Sub UnLockTheMouse()
        UnLockMouse()
    End Sub


    ''' <summary>
    ''' Every Create function gives the row a new Guid and UTC audit stamps from UserID. Most also
    ''' stamp SelectedClinicId as Cln_ID. The row is returned, not added to any list, so the caller
    ''' must attach it.
    ''' </summary>
    Public Function CreateNewMasterScheduleColumn() As cMasterScheduleColumn
        Dim msc As New cMasterScheduleColumn() With { _
            .ID = Guid.NewGuid, _
            .InsertDt = Date.UtcNow, _
            .InsertStfpID = UserID, _
            .ModifyDt = Date.UtcNow, _
            .ModifyStfpID = UserID _
         }

        Return msc
    End Function

    Public Function CreateNewTemplateSchedule() As cTemplateSchedule
        Dim ts As New cTemplateSchedule() With { _
            .Id = Guid.NewGuid, _
            .Cln_ID = SelectedClinicId, _
            .ClosedReason = "", _
            .InsertDt = Date.UtcNow, _
            .InsertStfpID = UserID, _
            .ModifyDt = Date.UtcNow, _
            .ModifyStfpID = UserID _
         }
        Return ts
    End Function

    Public Function CreateNewTemplateScheduleColumn() As cTemplateScheduleColumn
        Dim tsc As New cTemplateScheduleColumn() With { _
            .ID = Guid.NewGuid, _
            .InsertDt = Date.UtcNow, _
            .InsertStfpID = UserID, _
            .ModifyDt = Date.UtcNow, _
            .ModifyStfpID = UserID _
         }
        Return tsc
    End Function

    ''' <summary>
    ''' Besides the usual stamps, the creating user also becomes Stfp_ID. New appointments allow
    ''' overbooking, are not walk-ins, and start with status "0".
    ''' </summary>
    Public Function CreateNewAppointment() As cAppointment
        Dim a As New cAppointment() With { _
            .ID = Guid.NewGuid, _
            .InsertDt = Date.UtcNow, _
            .InsertStfpID = UserID, _
            .Stfp_ID = UserID, _
            .ModifyDt = Date.UtcNow, _
            .ModifyStfpID = UserID, _
            .Cln_ID = SelectedClinicId, _
            .OverBookAllowIn = True, _
            .WalkInIn = False, _
            .ExceedProcStandardIn = False, _
            .AppointmentStatusCd = "0" _
         }
        Return a
    End Function

    ''' <summary>
    ''' Only the insert audit fields are set here; the modify fields are left at their defaults.
    ''' </summary>
    Public Function CreateNewTemplateAppointment() As cTemplateAppointment
        Dim ta As New cTemplateAppointment() With { _
                .ID = Guid.NewGuid, _
                .InsertDt = Date.UtcNow, _
                .InsertStfpID = UserID, _
                .Cln_ID = SelectedClinicId _
         }
        Return ta
    End Function

    ''' <summary>
    ''' Starts with the placeholder text "&lt;Available Resource&gt;" until the user names the
    ''' resource.
    ''' </summary>
    Public Function CreateNewResource() As cScheduleResource
        Dim sr As New cScheduleResource() With { _
            .ID = Guid.NewGuid, _
            .DisplayText = "<Available Resource>", _
            .InsertDt = Date.UtcNow, _
            .InsertStfpID = UserID, _
            .ModifyDt = Date.UtcNow, _
            .ModifyStfpID = UserID, _
            .Cln_ID = SelectedClinicId _
         }
        Return sr
    End Function

    Public Function CreateNewMasterSchedule() As cMasterSchedule
        Dim ms As New cMasterSchedule() With { _
           .Id = Guid.NewGuid, _
           .Cln_ID = SelectedClinicId, _
           .ClosedReason = "", _
           .InsertDt = Date.UtcNow, _
           .InsertStfpID = UserID, _
           .ModifyDt = Date.UtcNow, _
           .ModifyStfpID = UserID _
       }

        Return ms
    End Function


    ''' <summary>
    ''' Clones the appointment onto newDate, keeping the time of day, and adds the copy straight to
    ''' Data.cAppointmentList. The copy gets a new ID and fresh audit stamps.
    ''' </summary>
    Public Sub CopyAppointmentRecord(ByVal model As cAppointment, ByVal newDate As DateTime)
        Dim appt As New cAppointment
        appt.ID = Guid.NewGuid()

        appt.AppointmentStatusCd = model.AppointmentStatusCd
        appt.AppointmentTypeCd = model.AppointmentTypeCd
        appt.AutoDialFileDt = model.AutoDialFileDt
        appt.AutoDialPhoneNr = model.AutoDialPhoneNr
        appt.AutoDialResponse = model.AutoDialResponse
        appt.AutoDialResult = model.AutoDialResult
        appt.BFam_ID = model.BFam_ID
        appt.Cln_ID = model.Cln_ID
        appt.ExceedProcStandardIn = model.ExceedProcStandardIn
        appt.MaxStudentNr = model.MaxStudentNr
        appt.NEClass_ID = model.NEClass_ID
        appt.Note = model.Note
        appt.Org_ID = model.Org_ID
        appt.OverBookAllowIn = model.OverBookAllowIn
        appt.OverBookReason = model.OverBookReason
        appt.ProcStandardReasonCd = model.ProcStandardReasonCd
        appt.RescheduledReason = model.RescheduledReason
        appt.Resource_ID = model.Resource_ID
        With appt
            ' The date comes from newDate and the time from the model, to whole seconds. A
            ' 09:30:00–10:15:00 model copied to any day keeps 09:30:00–10:15:00, and milliseconds
            ' are dropped.
            .StartTimeDateTime = New Date(newDate.Year, newDate.Month, newDate.Day, model.StartTimeDateTime.Hour, model.StartTimeDateTime.Minute, model.StartTimeDateTime.Second)
            .EndTimeDateTime = New Date(newDate.Year, newDate.Month, newDate.Day, model.EndTimeDateTime.Hour, model.EndTimeDateTime.Minute, model.EndTimeDateTime.Second)


            .Subject = model.Subject
            .UpdatedMaxStudentNr = model.UpdatedMaxStudentNr
            .WalkInIn = model.WalkInIn
            .WICAppointmentTypeCd = model.WICAppointmentTypeCd
            ' Auditing variables
            .InsertDt = Date.UtcNow
            .InsertStfpID = UserID
            .ModifyDt = Date.UtcNow
            .ModifyStfpID = UserID
        End With
        Data.cAppointmentList.Add(appt)
    End Sub

#End Region

#Region "Deleting Entities Functions"
    ''' <summary>
    ''' Rows that already exist on the server are queued in the deleted list so Save can remove
    ''' them. A row created and deleted before any save simply disappears.
    ''' </summary>
    Public Sub DeleteMasterScheduleColumn(ByVal MS As cMasterSchedule, ByVal MSC As cMasterScheduleColumn)
        If MSC.isNew = False Then
            MS.cMasterScheduleColumnDeletedList.Add(MSC)
        End If
        MS.cMasterScheduleColumnList.Remove(MSC)
    End Sub

    Public Sub DeleteTemplateScheduleColumn(ByVal TS As cTemplateSchedule, ByVal TSC As cTemplateScheduleColumn)
        If TSC.isNew = False Then
            TS.cTemplateScheduleColumnDeletedList.Add(TSC)
        End If
        TS.cTemplateScheduleColumnList.Remove(TSC)
    End Sub

    ''' <summary>
    ''' Every appointment and column of the template, new or not, moves to the template's deleted
    ''' lists. The template itself is queued for deletion only if it is not new.
    ''' </summary>
    Public Sub DeleteTemplateSchedule(ByVal TS As cTemplateSchedule)
        TS.cTemplateAppointmentDeletedList.AddRange(TS.cTemplateAppointmentList)
        TS.cTemplateAppointmentList.Clear()

        TS.cTemplateScheduleColumnDeletedList.AddRange(TS.cTemplateScheduleColumnList)
        TS.cTemplateScheduleColumnList.Clear()

        If Not TS.isNew Then
            _templateEntity.cTemplateScheduleDeletedList.Add(TS)
        End If

        _templateEntity.cTemplateScheduleList.Remove(TS)
    End Sub

    ''' <summary>
    ''' Queues an existing resource for deletion. Removing it from cScheduleResourceList is left to
    ''' the caller.
    ''' </summary>
    Public Sub DeleteResource(ByVal r As cScheduleResource)
        If Not r.isNew Then
            'Add deleted object to delete list
            _masterScheduleEntity.cScheduleResourceDeletedList.Add(r)
        End If
    End Sub

#End Region


#Region "Change Handlers"

    ''' <summary>
    ''' Returns True when closing may go on. With no changes it returns True without asking. Yes
    ''' saves, and returns False if the view is invalid or the save fails. No discards and returns
    ''' True, and Cancel returns False.
    ''' </summary>
    Protected Function CheckAndSave() As Boolean
        'If there are any changes since the last save, ask the user if he would like to save them!
        Dim success As Boolean = True
        If Me.ManualChangeCheck() Then
            Dim errMsg = ErrService.GetErrorMessage(9041)
            Dim result = MessageBox.Show(errMsg.PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, errMsg.MessageboxIcon)
            If result = Windows.Forms.DialogResult.Yes Then
                If Me.View.Validated Then
                    success = Save()
                Else
                    success = False 'Don't continue the close process if their entries are not valid
                End If
            ElseIf result = Windows.Forms.DialogResult.No Then
                success = True
            ElseIf result = Windows.Forms.DialogResult.Cancel Then
                success = False
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' Both close topics use the same logic. e.Data tells the publisher whether the view closed,
    ''' and an invalid view blocks the close without showing the save prompt.
    ''' </summary>
    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
     Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As Infrastructure.Interface.EventArgs(Of Boolean))
        If Me.View.Validated Then
            e.Data = CheckAndSave()
            If e.Data = True Then
                Me.CloseMyView(e)
            End If
        Else
            e.Data = False
        End If
    End Sub

    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
      Public Sub OnClose(ByVal sender As Object, ByVal e As Infrastructure.Interface.EventArgs(Of Boolean))
        If Me.View.Validated Then
            e.Data = CheckAndSave()
            If e.Data = True Then
                Me.CloseMyView(e)
            End If
        Else
            e.Data = False
        End If
    End Sub

    ''' <summary>
    ''' Tears down in order. The base view is closed and service and data references are cleared,
    ''' then the save task and status message are removed. The view is cleaned up and disposed, and
    ''' finally the presenter itself is disposed. Nothing should touch the presenter after this.
    ''' </summary>
    Public Sub OnCloseView()

        CloseView()

        _systemAdminSchedulerProxyService = Nothing
        _userLoginService = Nothing
        _userService = Nothing
        _codeService = Nothing
        _errService = Nothing
        _localAgencyService = Nothing
        _translator = Nothing
        _masterScheduleEntity = Nothing
        _WICApptTypeCodes = Nothing
        _WICApptTypeCodesActiveOnly = Nothing
        _WICApptTypeCodesWithSpace = Nothing
        _apptTypecodes = Nothing
        _spokenLanguageCodes = Nothing
        _staffPerson = Nothing
        _clinicCodes = Nothing

        'Remove From Background Execution.
        RemoveSaveTask()
        'Remove Status on MainView.
        RemoveSystemMessage()

        Me.View.CleanUp()

        If TypeOf (Me.View) Is System.IDisposable Then
            CType(Me.View, System.IDisposable).Dispose()
        End If

        Dispose()

        GC.Collect()

    End Sub

    ''' <summary>
    ''' The event argument is not used; the view is closed in every case.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As Infrastructure.Interface.EventArgs(Of Boolean))

        OnCloseView()

    End Sub
#End Region

    ''' <summary>
    ''' Reports whether either entity has unsaved work. It checks the cheap deleted-list counts
    ''' first, then scans template, master schedule, appointment and resource rows, stopping at the
    ''' first new or changed row found.
    ''' </summary>
    Public Function ManualChangeCheck() As Boolean
        Dim status As Boolean = False
        DisplayStatus("Checking for changes...")
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Or evaluates all four counts; any nonzero one means a delete is pending.
        status = _masterScheduleEntity.cAppointmentDeletedList.Count <> 0 Or _
                _masterScheduleEntity.cMasterScheduleDeletedList.Count <> 0 Or _
                 _masterScheduleEntity.cScheduleResourceDeletedList.Count <> 0 Or _
                _templateEntity.cTemplateScheduleDeletedList.Count <> 0

        If Not status Then
            'Loop through and check if any schedule objects are deleted are changed
            For Each ts As cTemplateSchedule In _templateEntity.cTemplateScheduleList
                ' Template-level changes, new templates, and deleted appointments or columns
                ' inside a template are all caught here before its columns are scanned.
                If ts.isChanged Or ts.isNew Or ts.cTemplateAppointmentDeletedList.Count <> 0 Or ts.cTemplateScheduleColumnDeletedList.Count <> 0 Then
                    status = True
                    Exit For
                End If
                ' Exit For here leaves only the column loop. The status checks below then skip the
                ' appointment scan and stop the outer loop.
                For Each tsc As cTemplateScheduleColumn In ts.cTemplateScheduleColumnList
                    If tsc.isChanged Or tsc.isNew Then
                        status = True
                        Exit For
                    End If
                Next
                If Not status Then
                    'Check for deleted appointments, changes etc...
                    For Each tapt As cTemplateAppointment In ts.cTemplateAppointmentList
                        If tapt.isChanged Or tapt.isNew Then
                            status = True
                            Exit For
                        End If
                    Next
                End If
                If status Then Exit For
            Next
            If Not status Then
                For Each ms As cMasterSchedule In _masterScheduleEntity.cMasterScheduleList()
                    ' A day counts as changed if it is new or edited, or if any of its columns
                    ' were deleted.
                    If ms.isChanged Or ms.isNew Or ms.cMasterScheduleColumnDeletedList.Count <> 0 Then
                        status = True
                        Exit For
                    End If
                    'Since the columns belong to the schedule we know actual changes happen there, and not in appointments
                    For Each msc As cMasterScheduleColumn In ms.cMasterScheduleColumnList
                        If msc.isChanged Or msc.isNew Then
                            status = True
                            Exit For
                        End If
                    Next
                    If status Then Exit For
                Next
            End If
            ' Appointments are scanned only when nothing else has already been found.
            If Not status Then
                For Each appt As cAppointment In _masterScheduleEntity.cAppointmentList
                    If appt.isChanged Or appt.isNew Then
                        status = True
                        Exit For
                    End If
                Next
            End If
            If Not status Then
                For Each sr As cScheduleResource In _masterScheduleEntity.cScheduleResourceList
                    If sr.isChanged Or sr.isNew Then
                        status = True
                        Exit For
                    End If
                Next
            End If
        End If

        ' Status and cursor go back to normal before returning, whatever the result.
        DisplayStatus("Ready")
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return status


    End Function


End Class
