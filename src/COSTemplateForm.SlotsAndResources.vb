Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports DevExpress.XtraScheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports VB = Microsoft.VisualBasic

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

#Region "Fields"

    'True if _presenter created it as the Master Schedule form or false if its the Template form

#End Region

    ''' <summary>
    ''' A non-empty e.Conflicts when this handler returns blocks the change; an empty one lets it
    ''' through. Only active appointments other than the edited one count as conflicts, and
    ''' overbooking narrows them further.
    ''' </summary>
    Private Sub SchedulerControl_AllowAppointmentConflicts(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentConflictEventArgs) Handles SchedulerControl.AllowAppointmentConflicts

        If e.Conflicts.Count > 0 Then
            Dim activeConflicts As New AppointmentBaseCollection()
            Dim allowOverbookConflicts As New AppointmentBaseCollection()

            For Each a As Appointment In e.Conflicts
                ' Status ids 4, 5 and 6 are the same set hidden by FilterAppointment and skipped
                ' by GetAppointmentsForADayAndResource; keep all three lists in step. The Equals
                ' test stops an appointment from conflicting with itself.
                If Not a.StatusId = 5 And Not a.StatusId = 6 And Not a.StatusId = 4 And Not e.Appointment.Equals(a) Then
                    activeConflicts.Add(a)
                End If
            Next

            If activeConflicts.Count > 0 Then

                ' The clone carries the values being applied, so its AllowOverbooks decides
                ' whether overbooking is allowed.
                If e.AppointmentClone.CustomFields("AllowOverbooks") = True Then
                    For Each a As Appointment In activeConflicts
                        If a.CustomFields("AllowOverbooks") = False Then
                            allowOverbookConflicts.Add(a)
                        End If
                    Next

                    ' Example: the edited appointment allows overbooks and overlaps A (allows
                    ' overbooks) and B (does not); only B stays, so the change is blocked and
                    ' message 5016 is shown.
                    e.Conflicts.Clear()
                    e.Conflicts.AddRange(allowOverbookConflicts)

                    If e.Conflicts.Count > 0 Then
                        'Create new ClientList
                        Dim errorlist As New ClientList(Of cErrorMessage)
                        Dim er = _presenter.ErrService.GetErrorMessage(5016)
                        errorlist.Add(er)
                        _presenter.DisplayErrors(errorlist)
                    End If
                Else
                    'Create new ClientList
                    Dim errorlist As New ClientList(Of cErrorMessage)
                    Dim er = _presenter.ErrService.GetErrorMessage(5017)
                    errorlist.Add(er)
                    _presenter.DisplayErrors(errorlist)
                End If
            Else
                ' Every conflict was with the appointment itself or with status 4, 5 or 6, so
                ' clearing lets the change go through.
                e.Conflicts.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the built-in edit form; e.Handled = True keeps it from also opening.
    ''' apptTypeMismatchReported stays False when the dialog is not OK or the selected resource
    ''' is "(Any)", so DisplayErrors(Nothing) runs in those cases too.
    ''' </summary>
    Private Sub OnEditAppointmentFormShowing(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentFormEventArgs) Handles SchedulerControl.EditAppointmentFormShowing
        Dim appointment As Appointment = e.Appointment
        Dim apptTypeMismatchReported As Boolean = False
        Dim form As OpenAppointmentSlot
        form = New OpenAppointmentSlot(sender, appointment, _presenter.DataWICApptTypeCdActiveOnly, Me)
        AddOwnedForm(form)
        e.DialogResult = form.ShowDialog()
        SchedulerControl.Refresh()

        If e.DialogResult = DialogResult.OK AndAlso SchedulerControl.SelectedResource.Caption <> "(Any)" Then
            apptTypeMismatchReported = _presenter.CheckApptTypeAgainstColApptType(appointment, SchedulerControl.SelectedResource.Id)
        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after its result has been read.
        form.Dispose()

        e.Handled = True

        If apptTypeMismatchReported = False Then
            _presenter.DisplayErrors(Nothing)
        End If
    End Sub

    Private Sub SchedulerControl_AppointmentViewInfoCustomizing(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentViewInfoCustomizingEventArgs) Handles SchedulerControl.AppointmentViewInfoCustomizing

        ' Only appointments with LabelId 0 are coloured by type; InitNewAppointment gives every
        ' new appointment that label. The colour is looked up in _colorsHashTable by
        ' WICAppointmentTypeCd.
        If e.ViewInfo.Appointment.LabelId = 0 AndAlso e.ViewInfo.Appointment IsNot Nothing AndAlso e.ViewInfo.Appointment.CustomFields.Item("WICAppointmentTypeCd") IsNot Nothing Then
            Dim appearance As AppearanceObject
            appearance = e.ViewInfo.Appearance
            appearance.BackColor = DirectCast(_colorsHashTable(e.ViewInfo.Appointment.CustomFields.Item("WICAppointmentTypeCd")), System.Drawing.Color)
        End If

    End Sub

    Private Sub SchedulerControl_InitNewAppointment(ByVal sender As Object, ByVal e As DevExpress.XtraScheduler.AppointmentEventArgs) Handles SchedulerControl.InitNewAppointment
        e.Appointment.LabelId = 0
    End Sub

    Private Sub DeleteAppointmentsForADay(ByVal d As Date)
        DeleteAppointmentsForADayAndResource(d, -1)
    End Sub

    ''' <summary>
    ''' A resource_Id of -1 means every resource. Only appointments that are not real are removed;
    ''' each one goes to the deleted list before it leaves cAppointmentList. The loop walks the
    ''' separate collection, so removing from cAppointmentList does not change what it visits.
    ''' </summary>
    Private Sub DeleteAppointmentsForADayAndResource(ByVal d As Date, Optional ByVal resource_Id As Integer = -1)
        Dim Appts As VB.Collection
        Appts = GetAppointmentsForADayAndResource(d, resource_Id)

        For Each appt As cAppointment In Appts
            If appt.IsARealAppointment() = False Then
                _presenter.Data.cAppointmentDeletedList.Add(appt)
                _presenter.Data.cAppointmentList.Remove(appt)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each column of the day goes through the presenter, so a saved one is kept for the save to
    ''' delete. The loop walks a copy, as the presenter removes from the list.
    ''' </summary>
    Private Sub DeleteMasterScheduleColumnsForADay(ByVal ms As cMasterSchedule)
        For Each msc As cMasterScheduleColumn In ms.cMasterScheduleColumnList.ToArray()
            _presenter.DeleteMasterScheduleColumn(ms, msc)
        Next
    End Sub

    ''' <summary>
    ''' Menu handler: the sender must be a DXMenuItem whose Tag holds the appointment. In master
    ''' schedule mode, real appointments are refused with message 5019. In template mode, every
    ''' appointment can be deleted. Delete raises AppointmentDeleting, which records the deletion.
    ''' </summary>
    Private Sub DeleteAppointmentWithCheck(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selectedAppointment As DevExpress.XtraScheduler.Appointment
        'get appointment
        selectedAppointment = CType(CType(sender, DevExpress.Utils.Menu.DXMenuItem).Tag, DevExpress.XtraScheduler.Appointment)

        If _masterScheduleMode Then
            'check the guts of the appointment.
            'If its the default appointment nothing has actually been saved to the db in a cAppointment class,
            'and there need not be a need to delete *and save* as we do for actual appointments
            'in the cAppointmentDeletedList
            If (CType(selectedAppointment.GetSourceObject(SchedulerStorage1), cAppointment)).IsARealAppointment() = False Then
                selectedAppointment.Delete()
            Else
                'Create new ClientList
                Dim errorlist As New ClientList(Of cErrorMessage)
                Dim er = _presenter.ErrService.GetErrorMessage(5019)
                errorlist.Add(er)
                _presenter.DisplayErrors(errorlist)
            End If
        Else
            'Template
            selectedAppointment.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Every storage delete is queued here. In template mode it goes to the template at
    ''' _bsTemplate.Position, so that position must be the template on screen.
    ''' </summary>
    Private Sub SchedulerStorage1_AppointmentDeleting(ByVal sender As System.Object, ByVal e As DevExpress.XtraScheduler.PersistentObjectCancelEventArgs) Handles SchedulerStorage1.AppointmentDeleting
        If _masterScheduleMode Then
            _presenter.Data.cAppointmentDeletedList.Add(DirectCast(e.Object.GetSourceObject(SchedulerStorage1), cAppointment))
        Else
            _presenter.TemplateData.cTemplateScheduleList(_bsTemplate.Position).cTemplateAppointmentDeletedList.Add(DirectCast(e.Object.GetSourceObject(SchedulerStorage1), cTemplateAppointment))
        End If
    End Sub

    Private Function GetAppointmentsForADay(ByVal d As Date) As VB.Collection
        Return GetAppointmentsForADayAndResource(d, -1)
    End Function

    Private Function GetAppointmentsForADayAndResource(ByVal d As Date, Optional ByVal Resource_id As Integer = -1) As VB.Collection
        Dim col As New VB.Collection
        For Each appt As cAppointment In _presenter.Data.cAppointmentList
            If appt.StartTimeDateTime.Date = d Then
                ' Resource_ID is matched as the text Value="id"; the quotes keep resource 1 from
                ' matching Value="12". An appointment with no Resource_ID matches every resource.
                If Resource_id = -1 OrElse String.IsNullOrEmpty(appt.Resource_ID) OrElse appt.Resource_ID.Contains("Value=""" & Resource_id.ToString & """") Then
                    ' The status codes are compared as trimmed strings.
                    If appt.AppointmentStatusCd.Trim <> "4" And _
                    appt.AppointmentStatusCd.Trim <> "6" And _
                    appt.AppointmentStatusCd.Trim <> "5" Then
                        col.Add(appt)
                    End If
                End If
            End If
        Next
        Return col
    End Function

    Private Function GetTemplateAppointmentsForAResource(ByVal template As cTemplateSchedule, ByVal Resource_id As Integer) As VB.Collection
        Dim col As New VB.Collection
        For Each appt As cTemplateAppointment In template.cTemplateAppointmentList
            ' Same Value="id" match as for appointments, but there is no status filter and no
            ' empty-Resource_ID case.
            If appt.Resource_ID.Contains("Value=""" & Resource_id.ToString & """") Then
                col.Add(appt)
            End If
        Next
        Return col
    End Function

    Private Sub DeleteTemplateColumnsAndAppointments(ByVal template As cTemplateSchedule)

        ' The lists are copied to their deleted lists before they are cleared; clearing first
        ' would lose the rows to be deleted. RefreshData then reloads the scheduler from the
        ' emptied lists.
        template.cTemplateAppointmentDeletedList.AddRange(template.cTemplateAppointmentList)
        template.cTemplateAppointmentList.Clear()

        template.cTemplateScheduleColumnDeletedList.AddRange(template.cTemplateScheduleColumnList)
        template.cTemplateScheduleColumnList.Clear()

        SchedulerControl.Storage.RefreshData()

    End Sub

    Private Sub SchedulerStorage1_FilterAppointment(ByVal sender As Object, ByVal e As PersistentObjectCancelEventArgs) Handles SchedulerStorage1.FilterAppointment

        Dim appt As DevExpress.XtraScheduler.Appointment = DirectCast(e.Object, DevExpress.XtraScheduler.Appointment)
        ' Setting Cancel hides the appointment from the scheduler.
        e.Cancel = appt.StatusId = 4 Or appt.StatusId = 6 Or appt.StatusId = 5 'Not canceled or rescheduled or summarized

    End Sub

    ''' <summary>
    ''' The resource controls are enabled only when at least one schedule resource exists. Nothing
    ''' changes while _starting is set.
    ''' </summary>
    Private Sub SetResourceGroupBoxAppearance()
        If Not _starting Then
            Dim enabled As Boolean
            enabled = (Not _presenter.Data.cScheduleResourceList Is Nothing AndAlso _presenter.Data.cScheduleResourceList.Count > 0)
            cboResourceSelector.Enabled = enabled
            cboLanguage.Enabled = enabled
            cboIntelligentType.Enabled = enabled
            cboStaffPerson.Enabled = enabled
            txtResourceName.Enabled = enabled
            btnDeleteResource.Enabled = enabled
        End If
    End Sub

    ''' <summary>
    ''' While _starting is set, or when there is no object, nothing is cancelled and every resource
    ''' shows.
    ''' </summary>
    Private Sub SchedulerStorage1_FilterResource(ByVal sender As Object, ByVal e As PersistentObjectCancelEventArgs) Handles SchedulerStorage1.FilterResource

        Dim showInCalendar As Boolean
        If Not _starting Then
            If Not e.Object Is Nothing Then
                showInCalendar = False

                If _masterScheduleMode Then

                    'nothing is more important than the master schedule
                    Dim masterSchedRec As Object

                    ' With no master schedule record, every resource is shown. Otherwise only
                    ' resources that have a column in that record are shown.
                    masterSchedRec = GetMasterScheduleRecord()

                    If masterSchedRec Is Nothing Then
                        showInCalendar = True
                    Else
                        ' masterSchedRec is declared As Object, so cMasterScheduleColumnList is
                        ' resolved late, at run time.
                        For Each msc As cMasterScheduleColumn In masterSchedRec.cMasterScheduleColumnList
                            If msc.SR_ID = DirectCast(e.Object, DevExpress.XtraScheduler.Resource).Id Then
                                showInCalendar = True
                                Exit For
                            End If
                        Next
                    End If

                Else
                    'Template Mode
                    'this happens when it's the first template in the list of templates and they click add resource.
                    'we are temporarily adding it to the view but it will be deleted immediately. Its not associated yet with
                    'a template in cTemplateScheduleList. It hasnt yet been associated with the bindingsource
                    If _bsTemplate IsNot Nothing AndAlso _bsTemplate.Count <> 0 Then
                        For Each csc As cTemplateScheduleColumn In CType(_bsTemplate.Current, cTemplateSchedule).cTemplateScheduleColumnList
                            If csc.SR_ID = DirectCast(e.Object, DevExpress.XtraScheduler.Resource).Id Then
                                showInCalendar = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                e.Cancel = Not showInCalendar
            End If
        End If

    End Sub

    Private Sub SchedulerStorage1_ResourceCollectionLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchedulerStorage1.ResourceCollectionLoaded
        For Each res In SchedulerStorage1.Resources.Items
            ' Every load resets each resource colour to WhiteSmoke.
            res.Color = Color.WhiteSmoke
        Next
    End Sub

    ''' <summary>
    ''' Order: confirm with message 5025, check Validated(), then create, bind and save the
    ''' resource. skipUniqueResourceNameValidate is True only around SaveFromView.
    ''' </summary>
    Private Sub btnAddResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddResource.Click
        Dim result As DialogResult
        Dim r As cScheduleResource

        result = MessageBox.Show(_presenter.ErrService.GetErrorMessage(5025).PublicErrorDc, "Confirmation", MessageBoxButtons.YesNo)

        If result = Windows.Forms.DialogResult.Yes Then

            If Validated() = True Then

                Try
                    Cursor.Current = Cursors.WaitCursor

                    _presenter.LockTheMouse()
                    r = _presenter.CreateNewResource()
                    _bsResource.Add(r)
                    skipUniqueResourceNameValidate = True
                    _presenter.SaveFromView()
                    skipUniqueResourceNameValidate = False

                    'reposition cursor on newly added col (should be last one on list)
                    Cursor.Current = Cursors.WaitCursor
                    ' The search stops on the last item without testing it, so a resource that is
                    ' not found leaves the last item current. Example: with 3 items and the new
                    ' one at index 2, the loop ends when Position reaches 2.
                    _bsResource.MoveFirst()
                    While _bsResource.Position < _bsResource.List.Count - 1
                        If CType(_bsResource.List.Item(_bsResource.Position), cScheduleResource).ID = r.ID Then
                            Exit While
                        Else
                            _bsResource.MoveNext()
                        End If
                    End While

                    SetColumnGroupBoxAppearance()
                    Cursor.Current = Cursors.WaitCursor
                    PopupContainerEdit1.ShowPopup()
                    btnAddResource.Enabled = False
                    txtResourceName.Focus()

                    IsResourceNameEnteredandUnique()

                Catch ex As Exception
                    ' Throw rethrows the exception with its stack intact; Finally still unlocks
                    ' the mouse and restores the cursor.
                    Throw
                Finally
                    _presenter.UnLockTheMouse()
                    Cursor.Current = Cursors.Default
                End Try

            End If

        End If


    End Sub

    Private Sub btnDeleteResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteResource.Click

        Try
            Cursor.Current = Cursors.WaitCursor
            _presenter.LockTheMouse()
            Cursor.Current = Cursors.WaitCursor

            Dim r As cScheduleResource = CType(_bsResource.Current, cScheduleResource)

            ' Each search finds the first schedule that has a column for this resource;
            ' Select(...).Contains(True) is true when any column matches.
            Dim mastersched = _presenter.Data.cMasterScheduleList.FirstOrDefault(Function(ms As cMasterSchedule) ms.cMasterScheduleColumnList.Select(Function(msc) msc.SR_ID = r.Resource_Id).Contains(True))
            Dim tempsched = _presenter.TemplateData.cTemplateScheduleList.FirstOrDefault(Function(ts As cTemplateSchedule) ts.cTemplateScheduleColumnList.Select(Function(tsc) tsc.SR_ID = r.Resource_Id).Contains(True))
            'Pri1:cScheduleResource.usagecnt is  total number of cMasterScheduleColumn's + total numbers of cTemplateScheduleColumn's
            'that exist for this resource right now.  The idea is to check to make sure that a resource is NOT deleted if it found in any cMasterScheduleColumn
            'or cTemplateScheduleColumn for the selected date or that is a future date. It may have been a COSTemplate that was previously used to create a masterschedule
            'which is in the past. Maintain UC must met the COSTmplate's columns and associated resources to achieve what the table MaintainColumns does.
            '
            'Lastly it doenst make sense to check against the MaintainCols/Res table. That table
            'is *ONLY* for use during creating a new COSTemplate, wherein you define the mapping between schedule column and resource and either clone an 
            'existing COSTemplate or create blank rows for the individual scheduling rules by stepping thru each day of week.
            If Not r.UsageCnt Is Nothing AndAlso r.UsageCnt > 0 Then
                'here we only need the class cErrorMessage which is contained within assembly ErrorMessageController.Interface
                MessageBox.Show(_presenter.ErrService.GetErrorMessage(5023).PublicErrorDc, "Resource In Use", MessageBoxButtons.OK)
            Else

                If Not mastersched Is Nothing Then
                    'because the error message is not static we need the full class cErrorMessage and the object it produces
                    Dim er As cErrorMessage = _presenter.ErrService.GetErrorMessage(5024)
                    er.PublicErrorDc = String.Format(er.PublicErrorDc, "on " + mastersched.MasterScheduleDtDate.Value.ToShortDateString, mastersched.MasterScheduleDtDate.Value.ToShortDateString)
                    MessageBox.Show(er.PublicErrorDc, "Resource In Use", MessageBoxButtons.OK)

                ElseIf Not tempsched Is Nothing Then
                    'because the error message is not static we need the full class cErrorMessage and the object it produces
                    Dim er As cErrorMessage = _presenter.ErrService.GetErrorMessage(5024)
                    ' Example: for template "Mon AM", the message is given "in template Mon AM"
                    ' and "template Mon AM".
                    er.PublicErrorDc = String.Format(er.PublicErrorDc, "in template " + tempsched.Name, "template " + tempsched.Name)
                    MessageBox.Show(er.PublicErrorDc, "Resource In Use", MessageBoxButtons.OK)
                Else

                    ' The resource leaves the binding source before the presenter deletes it, and
                    ' the first resource then becomes current.
                    _bsResource.RemoveCurrent()
                    _presenter.DeleteResource(r)
                    _bsResource.MoveFirst()

                End If

            End If

            ' Runs on every path, including a refused delete, so appearance and name errors are
            ' refreshed each time.
            SetColumnGroupBoxAppearance()
            Cursor.Current = Cursors.WaitCursor
            IsResourceNameEnteredandUnique()

        Catch ex As Exception
            Throw
        Finally
            _presenter.UnLockTheMouse()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub _bsResource_CurrentItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _bsResource.CurrentItemChanged
        If _starting = False AndAlso _changingDates = False Then
            SetResourceGroupBoxAppearance()
            SetColumnGroupBoxAppearance()
        End If
    End Sub

    Private Sub cboStaffPerson_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStaffPerson.SelectedValueChanged

        If _starting = False AndAlso _changingDates = False AndAlso _bsStaffPerson.Count <> 0 AndAlso cboStaffPerson.SelectedIndex <> -1 Then

            ' Names longer than 50 characters, the most the name box holds, are cut to their first 50.
            If cboStaffPerson.Text.Length > 50 Then
                txtResourceName.Text = cboStaffPerson.Text.Substring(0, 50)
            Else
                txtResourceName.Text = cboStaffPerson.Text
            End If

            'maybe the user selected "Selection" for staffperson which means user wants to enter their
            'own resource name which is likely losing a zero in autogenerated name.
            'We want StfP_ID to be set to null if "Selection" was chosen (and this condition met)
            If cboStaffPerson.SelectedIndex = 0 Then
                CType(_bsResource.Current, cScheduleResource).StfP_ID = Nothing
            End If

            'in the end this form juggling makes no difference 
            'but for now we will pactice good ux and push the focus somewhere 
            'rather than absolutely leaving it in this combo box
            txtResourceName.Focus()
            cboResourceSelector.Focus()
            txtResourceName.Focus()

        End If
    End Sub

    Private Sub cboLanguage_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedValueChanged

        ' SelectedValue is compared with "" through late binding. Only an empty selection changes
        ' the resource here.
        If _starting = False AndAlso _changingDates = False AndAlso _bsSpokenLanguage.Count <> 0 AndAlso cboLanguage.SelectedValue = "" Then

            CType(_bsResource.Current, cScheduleResource).SpokenLanguageCd = Nothing

        End If

    End Sub

    Private Sub cboIntelligentType_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboIntelligentType.SelectedValueChanged

        If _starting = False AndAlso _changingDates = False AndAlso _bsWICAppointmentType.Count <> 0 AndAlso cboIntelligentType.SelectedValue = "" Then

            CType(_bsResource.Current, cScheduleResource).AppointmentTypeCd = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Both checks always run, so both messages can show at once. _resourceNameRequired is True
    ''' whenever either check fails.
    ''' </summary>
    Public Overloads Function IsResourceNameEnteredandUnique() As Boolean
        Dim isValid As Boolean = True

        'Create new ClientList
        Dim errorlist As New ClientList(Of cErrorMessage)

        If IsResourceNameEntered() = False Then
            Dim er = _presenter.ErrService.GetErrorMessage(9001)
            er.PublicErrorDc = String.Format(er.PublicErrorDc, "Resource Name")
            errorlist.Add(er)
            isValid = False
        End If

        If IsResourceNameUnique() = False Then
            isValid = False
            Dim er = _presenter.ErrService.GetErrorMessage(9006)
            er.PublicErrorDc = String.Format(er.PublicErrorDc, "Resource Name")
            errorlist.Add(er)
            isValid = False
        End If

        _resourceNameRequired = Not isValid

        enableControls(isValid)

        If isValid = False Then
            _presenter.DisplayErrors(errorlist)
        Else
            ' On success, errors are cleared and the column and template group boxes are
            ' refreshed.
            _presenter.DisplayErrors(Nothing)
            SetColumnGroupBoxAppearance()
            'JIRA-867: Effects on Clear Button of Having a Resource with No Name
            SetTemplateGroupboxAppearance()
        End If

        Return isValid
    End Function

    Public Overloads Function IsResourceNameEntered() As Boolean
        Dim isValid As Boolean = True

        'Create new ClientList
        Dim errorlist As New ClientList(Of cErrorMessage)

        ' Returns True without checking unless Maintain Resources has been opened and at least one
        ' resource exists.
        If _maintainResourcesOpened = True AndAlso Not _presenter.Data.cScheduleResourceList Is Nothing AndAlso _presenter.Data.cScheduleResourceList.Count <> 0 Then
            If String.IsNullOrEmpty(txtResourceName.Text) = True Then
                isValid = False
            Else
                ' The current entry is judged by the text box; every other entry is judged by its
                ' DisplayText.
                For i As Integer = 0 To cboResourceSelector.Items.Count - 1
                    If i = cboResourceSelector.SelectedIndex Then
                        'selected index on RSC collection may or may not be pointing at the record.
                        If String.IsNullOrEmpty(txtResourceName.Text) = True Then
                            isValid = False
                            Exit For
                        End If
                    Else
                        'Make sure none of the other resources have a blank name, in this case
                        'set SelectedIndex to the name of the one that is blank, set our flag to false
                        ' and exit. We do this so the user cant get to Save and then be returned to an
                        'a frole Maintain Resources with the erred resource selected in the dropdown.
                        If Not String.IsNullOrEmpty(CType(cboResourceSelector.Items(i), cScheduleResource).DisplayText) Then
                            Continue For
                        Else
                            ' The first other resource with a blank name becomes the selected one,
                            ' so this check can change the selection.
                            cboResourceSelector.SelectedIndex = i
                            isValid = False
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        Return isValid
    End Function


End Class
