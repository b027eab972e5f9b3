' Keeps a scheduling form's Open, Closed and Holiday radio buttons in step with the stored
' schedule, in two modes: dated master-schedule days or the single current template.
' SetOpenCloseHolidayWhenChanged pushes the checked choice into each visible day's record or into
' the template. It will not close a day or template that has appointments, and reports each
' refusal through OpenClosedHolidayErrorMessage. SetOpenClosedHolidayFromData works the other way,
' copying one visible day's stored status into the controls. The rounded-rectangle helpers build
' and fill a GraphicsPath for custom painting.
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI.SmartParts

Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IMasterSchedule

#Region "Methods"
    ''' <summary>
    ''' BeginUpdate here pairs with EndUpdate at the end, so the scheduler redraws once after all
    ''' visible days are changed rather than once per record.
    ''' </summary>
    Public Sub SetOpenCloseHolidayWhenChanged()
        Dim masterSchedule As cMasterSchedule = Nothing
        Dim setOpen As Boolean = False
        Dim selectedDay As Date
        Dim errors As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)

        ' Clears earlier errors, so only the refusals from this pass are shown; each refusal adds
        ' to the same list and redisplays it.
        _presenter.DisplayErrors(Nothing)
        SchedulerControl.BeginUpdate()
        If _masterScheduleMode Then
            selectedDay = GetSelectedDay()
            ' Each visible interval is taken as one day, keyed by its start. A day with no record
            ' gets a new one dated to that day, so the choice has somewhere to be stored.
            For Each ti As TimeInterval In SchedulerControl.ActiveView.GetVisibleIntervals
                Dim visibleDay As Date = ti.Start
                masterSchedule = GetMasterScheduleRecordForADay(visibleDay)
                If masterSchedule Is Nothing Then
                    masterSchedule = CreateNewMasterScheduleRecord(True)
                    masterSchedule.MasterScheduleDt = visibleDay.Date
                    masterSchedule.MasterScheduleDtDate = visibleDay.Date
                End If
                If rdbOpen.Checked Then
                    masterSchedule.HolidayName = Nothing
                    txtHolidayName.Text = Nothing
                    masterSchedule.ClosedReason = Nothing
                    txtClosedReason.Text = Nothing
                    ' Times are stored as strings joining the day's short date with the editor's
                    ' short time, so each day keeps its own date with the shared open and close
                    ' hours.
                    masterSchedule.OpenTimeDateTime = visibleDay.Date.ToShortDateString & " " & TimeEditOpen.Time.ToShortTimeString
                    masterSchedule.CloseTimeDateTime = visibleDay.Date.ToShortDateString & " " & TimeEditClose.Time.ToShortTimeString

                ElseIf rdbClosed.Checked Then
                    'don't set closed if appopintments for the day
                    If GetAppointmentsForADay(masterSchedule.MasterScheduleDtDate.Value.Date).Count = 0 Then
                        masterSchedule.HolidayName = Nothing
                        masterSchedule.ClosedReason = "Multi-Day closure"
                        ' Columns are removed only after the appointment check passed, so a day
                        ' with bookings keeps its layout and current status.
                        DeleteMasterScheduleColumnsForADay(masterSchedule)
                    Else
                        OpenClosedHolidayErrorMessage(errors, visibleDay)
                        setOpen = True
                    End If

                ElseIf rdbHoliday.Checked Then
                    If GetAppointmentsForADay(masterSchedule.MasterScheduleDtDate.Value.Date).Count = 0 Then
                        masterSchedule.HolidayName = "Multi-Day holiday"
                        masterSchedule.ClosedReason = Nothing
                        DeleteMasterScheduleColumnsForADay(masterSchedule)
                    Else
                        OpenClosedHolidayErrorMessage(errors, visibleDay)
                        setOpen = True
                    End If
                End If
            Next
            SchedulerControl.ActiveView.LayoutChanged()
            ' With several days visible, the earlier selected day is selected again after the
            ' layout change.
            If SchedulerControl.ActiveView.GetVisibleIntervals().Count > 1 Then
                ResetDaySelected(selectedDay)
            End If
            ' If the selected day has appointments, closing it was refused above, so the radio
            ' goes back to Open to match the data.
            If GetAppointmentsForADay(selectedDay.Date).Count <> 0 Then
                rdbOpen.Checked = True
            End If
        Else
            ' Template mode changes only the record current in the binding source. With none
            ' current nothing is written, but the appearance refresh below still runs.
            Dim templateSchedule As cTemplateSchedule = Nothing
            templateSchedule = _bsTemplate.Current
            If templateSchedule IsNot Nothing Then
                If rdbOpen.Checked Then
                    templateSchedule.HolidayName = Nothing
                    templateSchedule.ClosedReason = Nothing
                    templateSchedule.OpenTime = TimeEditOpen.Time
                    templateSchedule.CloseTime = TimeEditClose.Time
                ElseIf rdbClosed.Checked Then
                    If templateSchedule.cTemplateAppointmentList.Count = 0 Then
                        ' Columns and appointments are deleted before the status fields change.
                        ' Focus then moves to the reason box so the user can type a reason.
                        DeleteTemplateColumnsAndAppointments(templateSchedule)
                        templateSchedule.HolidayName = Nothing
                        templateSchedule.ClosedReason = ""
                    Else
                        ' The 1/1/1900 date makes the error routine name the template instead of a
                        ' day.
                        OpenClosedHolidayErrorMessage(errors, CDate("1/1/1900"))
                        setOpen = True
                    End If
                    txtClosedReason.Focus()
                ElseIf rdbHoliday.Checked Then
                    If templateSchedule.cTemplateAppointmentList.Count = 0 Then
                        DeleteTemplateColumnsAndAppointments(templateSchedule)
                        templateSchedule.HolidayName = ""
                        templateSchedule.ClosedReason = Nothing
                    Else
                        OpenClosedHolidayErrorMessage(errors, CDate("1/1/1900"))
                        setOpen = True
                    End If
                    txtHolidayName.Focus()
                End If
            End If

            ' In template mode a refused close or holiday sets the radio back to Open.
            If setOpen Then
                rdbOpen.Checked = True
            End If
        End If

        ' The group boxes, the column box and scheduler visibility are refreshed in both modes,
        ' whatever branch ran.
        SetOpenClosedHolidayGroupBoxAppearance()
        SetColumnGroupBoxAppearance()
        SetSchedulerVisibility()
        SchedulerControl.Refresh()
        SchedulerControl.EndUpdate()
        DateNavigator1.Refresh()

    End Sub


    ''' <summary>
    ''' Fetches message 5008 and fills {0} with the day or "The template" and {1} with wording from
    ''' the checked radio. For example, a refused close on a visible day gives that short date and
    ''' "closed". With Open checked, {1} stays empty.
    ''' </summary>
    Private Sub OpenClosedHolidayErrorMessage(ByVal errors As Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage), ByVal d As Date)
        Dim err As cErrorMessage
        err = _presenter.ErrService.GetErrorMessage(5008)
        Dim displayedSelectedDate As String
        If d = CDate("1/1/1900") Then
            displayedSelectedDate = "The template"
        Else
            displayedSelectedDate = d.ToShortDateString

        End If
        Dim strType As String = ""
        If rdbClosed.Checked Then
            strType = "closed"
        ElseIf rdbHoliday.Checked Then
            strType = "closed for a holiday"
        End If

        ' The formatted text replaces PublicErrorDc on the fetched message object before it joins
        ' the shared list.
        err.PublicErrorDc = System.String.Format(err.PublicErrorDc, displayedSelectedDate, strType)
        errors.Add(err)
        _presenter.DisplayErrors(errors)

    End Sub

    ''' <summary>
    ''' Works only when exactly one day is visible. With several visible, the controls and the flag
    ''' end as they started.
    ''' </summary>
    Private Sub SetOpenClosedHolidayFromData()
        ' Showing the stored values must not write them back, nor make records for days that have
        ' none, through the change handlers.
        Dim changingDates As Boolean = _changingDates
        _changingDates = True
        If SchedulerControl.ActiveView.GetVisibleIntervals().Count = 1 Then
            Dim d As Object = Nothing
            If _masterScheduleMode Then
                d = GetMasterScheduleRecord()
            Else
                d = CType(_bsTemplate.Current, cTemplateSchedule)
            End If
            ' d is Object, so these members are resolved late bound. The order of tests means a
            ' record with both a reason and a holiday name shows as Closed.
            If d IsNot Nothing AndAlso String.IsNullOrEmpty(d.ClosedReason) AndAlso String.IsNullOrEmpty(d.HolidayName) Then
                SchedulerControl.Visible = True
                ' Work time takes only the hour, minute and second of the stored times and drops
                ' their date. For example, a record opening at 08:30:00 and closing at 17:00:00
                ' gives a work time from 08:30 to 17:00.
                SchedulerControl.DayView.WorkTime = New DevExpress.XtraScheduler.TimeOfDayInterval(New TimeSpan(d.OpenTimedatetime.Hour, d.OpenTimedatetime.Minute, d.OpenTimedatetime.Second), New TimeSpan(d.CloseTimedatetime.Hour, d.CloseTimedatetime.Minute, d.CloseTimedatetime.Second))
                rdbOpen.Checked = True
                TimeEditOpen.Time = d.OpenTimeDateTime
                TimeEditClose.Time = d.CloseTimeDateTime
                txtHolidayName.Text = Nothing
                txtClosedReason.Text = Nothing
            ElseIf d IsNot Nothing AndAlso Not String.IsNullOrEmpty(d.ClosedReason) Then
                SchedulerControl.Visible = False
                rdbClosed.Checked = True
                txtClosedReason.Text = d.ClosedReason
                txtHolidayName.Text = Nothing
            ElseIf d IsNot Nothing AndAlso Not String.IsNullOrEmpty(d.HolidayName) Then
                SchedulerControl.Visible = False
                rdbHoliday.Checked = True
                txtHolidayName.Text = d.HolidayName
                txtClosedReason.Text = Nothing
            Else
                SchedulerControl.Visible = False
                rdbClosed.Checked = True
                txtHolidayName.Text = Nothing
                txtClosedReason.Text = Nothing

            End If
            SetOpenClosedHolidayGroupBoxAppearance()
            SetColumnGroupBoxAppearance()
            SetSchedulerVisibility()
        End If
        ' Restores the earlier value rather than False, so a caller that had already set the flag
        ' keeps its guard.
        _changingDates = changingDates
    End Sub

    ''' <summary>
    ''' Message 5009 has its two placeholders filled with empty strings and is shown alone in a
    ''' fresh list.
    ''' </summary>
    Private Sub DisplayCopyEndDateError()
        Dim errors As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)


        Dim err As cErrorMessage

        err = _presenter.ErrService.GetErrorMessage(5009)
        err.PublicErrorDc = System.String.Format(err.PublicErrorDc, "", "")
        errors.Add(err)
        _presenter.DisplayErrors(errors)
    End Sub

    Private Sub FillRoundedRect( _
    ByVal gr As Graphics, _
    ByVal br As Brush, _
    ByVal r As Rectangle, _
    ByVal roundRadius As Integer)
        ' The Using block disposes both the path and the region after the fill.
        Using path As GraphicsPath = Me.CreateRoundedRectPath(r, roundRadius), pathRegion As New Region(path)
            gr.FillRegion(br, pathRegion)
        End Using
    End Sub

    Private Function CreateRoundedRectPath( _
    ByVal r As Rectangle, _
    ByVal radius As Integer) _
   As GraphicsPath
        ' Traces the outline clockwise: top edge, top-right arc from 270°, right edge,
        ' bottom-right arc from 0°, bottom edge, bottom-left arc from 90°, left edge, then
        ' top-left arc from 180°. Each arc sits in a square of side 2×radius. For example, with r
        ' = (0, 0, 100, 50) and radius 10, the top line runs from x=10 to x=80 and the top-right
        ' arc's box is (80, 0, 20, 20).
        Dim gp As New GraphicsPath

        gp.AddLine(r.Left + radius, r.Top,
        r.Left + r.Width - (radius * 2), r.Top)
        gp.AddArc(r.Left + r.Width - (radius * 2), r.Top,
        radius * 2, radius * 2, 270, 90)
        gp.AddLine(r.Left + r.Width, r.Top + radius,
        r.Left + r.Width, r.Top + r.Height - (radius * 2))
        gp.AddArc(r.Left + r.Width - (radius * 2),
        r.Top + r.Height - (radius * 2),
        radius * 2, radius * 2, 0, 90)
        gp.AddLine(r.Left + r.Width - (radius * 2),
        r.Top + r.Height,
        r.Left + radius, r.Top + r.Height)
        gp.AddArc(r.Left, r.Top + r.Height - (radius * 2),
        radius * 2, radius * 2, 90, 90)
        gp.AddLine(r.Left, r.Top + r.Height - (radius * 2),
        r.Left, r.Top + radius)
        gp.AddArc(r.Left, r.Top, radius * 2, radius * 2, 180, 90)
        ' CloseFigure joins the last arc back to the start of the top edge, so the shape fills as
        ' one closed region.
        gp.CloseFigure()

        Return gp
    End Function

#End Region '"Methods"

End Class
