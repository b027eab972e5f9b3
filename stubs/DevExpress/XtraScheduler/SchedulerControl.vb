' Stands in for DevExpress: the scheduler control of DevExpress.XtraScheduler, drawn plainly.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.XtraScheduler.Native

Namespace DevExpress.XtraScheduler

    ''' <summary>
    ''' Shows the storage's appointments in a day view: a column for each visible day and each
    ''' visible resource that FilterResource keeps, a box for each appointment FilterAppointment
    ''' keeps. A click selects a cell or an appointment, a double click opens the appointment form,
    ''' Delete and the right-click menu delete, dragging an appointment moves it (with Ctrl, copies
    ''' it) and dragging its bottom edge resizes it. Each gesture ends in a Friend method taking
    ''' plain arguments, which raises the events a handler can refuse the change in.
    ''' </summary>
    Public Class SchedulerControl
        Inherits Control
        Implements ISupportInitialize

        Private _storage As SchedulerStorage
        Private _days As New List(Of Date) From {Date.Today}
        Private _updates As Integer
        Private _viewInfo As SchedulerViewInfo
        Private _selectedResource As Resource = Resource.Empty
        Private ReadOnly _scroll As New VScrollBar With {.Dock = DockStyle.Right}
        Private _press As SchedulerHitInfo
        Private _pressPoint As Point
        Private _dragTo As SchedulerHitInfo

        Public Event AllowAppointmentDelete As EventHandler(Of AppointmentOperationEventArgs)
        Public Event AllowAppointmentCopy As EventHandler(Of AppointmentOperationEventArgs)
        Public Event AllowAppointmentConflicts As EventHandler(Of AppointmentConflictEventArgs)
        Public Event PreparePopupMenu As EventHandler(Of PreparePopupMenuEventArgs)
        Public Event VisibleIntervalChanged As EventHandler
        Public Event AppointmentResizing As EventHandler(Of AppointmentResizeEventArgs)
        Public Event AppointmentResized As EventHandler(Of AppointmentResizeEventArgs)
        Public Event AppointmentDrag As EventHandler(Of AppointmentDragEventArgs)
        Public Event AppointmentDrop As EventHandler(Of AppointmentDragEventArgs)
        Public Event EditAppointmentFormShowing As EventHandler(Of AppointmentFormEventArgs)
        Public Event AppointmentViewInfoCustomizing As EventHandler(Of AppointmentViewInfoCustomizingEventArgs)
        Public Event InitNewAppointment As EventHandler(Of AppointmentEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Views = New SchedulerViewRepository(Me)
            SelectedInterval = New TimeInterval(Date.Today + DayView.TopRowTime, DayView.TimeScale)
            Controls.Add(_scroll)
            AddHandler _scroll.Scroll, Sub(s, e) DayView.TopRowTime = DayView.VisibleTime.Start + TimeSpan.FromTicks(DayView.TimeScale.Ticks * e.NewValue)
        End Sub

        Public ReadOnly Property Views As SchedulerViewRepository
        Public ReadOnly Property OptionsView As New SchedulerOptionsView
        Public ReadOnly Property OptionsBehavior As New SchedulerOptionsBehavior
        Public ReadOnly Property OptionsCustomization As New SchedulerOptionsCustomization
        Public ReadOnly Property ResourceNavigator As New ResourceNavigator
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public ReadOnly Property WorkDays As New WorkDaysCollection
        Public Property GroupType As SchedulerGroupType

        ''' <summary>
        ''' The days the view may show; Start, GoToDate and the date navigator keep within them.
        ''' </summary>
        Public Property LimitInterval As New TimeInterval(Date.MinValue, Date.MaxValue)
        Public ReadOnly Property SelectedAppointments As New AppointmentBaseCollection
        Friend Property SelectedInterval As TimeInterval

        Public ReadOnly Property DayView As DayView
            Get
                Return Views.DayView
            End Get
        End Property

        Public ReadOnly Property WorkWeekView As WorkWeekView
            Get
                Return Views.WorkWeekView
            End Get
        End Property

        Public ReadOnly Property WeekView As OtherView
            Get
                Return Views.WeekView
            End Get
        End Property

        Public ReadOnly Property MonthView As OtherView
            Get
                Return Views.MonthView
            End Get
        End Property

        Public ReadOnly Property TimelineView As OtherView
            Get
                Return Views.TimelineView
            End Get
        End Property

        ''' <summary>
        ''' ActiveView always returns the day view here, while in DevExpress it returns whichever
        ''' view the control's active view type selects, which may be the week, month or timeline
        ''' view.
        ''' </summary>
        Public ReadOnly Property ActiveView As SchedulerViewBase
            Get
                Return DayView
            End Get
        End Property

        ''' <summary>
        ''' The resource of the selected cell or appointment's column; its Caption is "(Any)" when
        ''' the column has no resource.
        ''' </summary>
        Public ReadOnly Property SelectedResource As Resource
            Get
                Return _selectedResource
            End Get
        End Property

        Public Property Storage As SchedulerStorage
            Get
                Return _storage
            End Get
            Set(value As SchedulerStorage)
                If _storage IsNot Nothing Then RemoveHandler _storage.Changed, AddressOf Storage_Changed
                _storage = value
                If _storage IsNot Nothing Then AddHandler _storage.Changed, AddressOf Storage_Changed
                LayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' The first visible day; setting it shows as many days as before, starting on that day.
        ''' </summary>
        Public Property Start As Date
            Get
                Return _days(0)
            End Get
            Set(value As Date)
                ShowDays(Enumerable.Range(0, _days.Count).Select(Function(i) value.Date.AddDays(i)))
            End Set
        End Property

        Friend ReadOnly Property VisibleDays As List(Of Date)
            Get
                Return _days.ToList()
            End Get
        End Property

        Public Sub GoToToday()
            GoToDate(Date.Today)
        End Sub

        Public Sub GoToDate([date] As Date)
            Start = [date]
        End Sub

        ''' <summary>
        ''' Shows the days, moved into LimitInterval; raises VisibleIntervalChanged when they differ
        ''' from the days shown. A selection outside them moves to the first day.
        ''' </summary>
        Friend Sub ShowDays(days As IEnumerable(Of Date))
            Dim shown As List(Of Date) = days.Select(AddressOf WithinLimit).Distinct().OrderBy(Function(d) d).ToList()
            If shown.Count = 0 OrElse shown.SequenceEqual(_days) Then Return
            _days = shown
            If Not _days.Contains(SelectedInterval.Start.Date) Then
                SelectedInterval = New TimeInterval(_days(0) + DayView.TopRowTime, DayView.TimeScale)
            End If
            LayoutChanged()
            RaiseEvent VisibleIntervalChanged(Me, EventArgs.Empty)
        End Sub

        Private Function WithinLimit(day As Date) As Date
            If day < LimitInterval.Start.Date Then Return LimitInterval.Start.Date
            If day > LimitInterval.End Then Return LimitInterval.End.Date
            Return day.Date
        End Function

        Public Sub BeginUpdate()
            _updates += 1
        End Sub

        Public Sub EndUpdate()
            If _updates > 0 Then _updates -= 1
            If _updates = 0 Then LayoutChanged()
        End Sub

        Friend ReadOnly Property IsUpdating As Boolean
            Get
                Return _updates > 0
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>
        ''' Lays the view out again from the storage.
        ''' </summary>
        Public Sub RefreshData()
            LayoutChanged()
        End Sub

        Public Overrides Sub Refresh()
            LayoutChanged()
            MyBase.Refresh()
        End Sub

        Friend Event LaidOut As EventHandler

        ''' <summary>
        ''' Lays the view out again; a linked date navigator redraws its days.
        ''' </summary>
        Friend Sub LayoutChanged()
            _viewInfo = Nothing
            If _updates = 0 Then Invalidate()
            RaiseEvent LaidOut(Me, EventArgs.Empty)
        End Sub

        Private Sub Storage_Changed(sender As Object, e As EventArgs)
            SelectedAppointments.RemoveAll(Function(a) a.Owner Is Nothing)
            LayoutChanged()
        End Sub

#Region "Gestures"

        Friend Sub SelectCell(start As Date, resource As Resource, Optional keepAppointments As Boolean = False)
            SelectedInterval = New TimeInterval(start, DayView.TimeScale)
            _selectedResource = If(resource, Resource.Empty)
            If Not keepAppointments Then SelectedAppointments.Clear()
            Invalidate()
        End Sub

        Friend Sub SelectAppointment(apt As Appointment, resource As Resource)
            SelectedAppointments.Clear()
            SelectedAppointments.Add(apt)
            SelectedInterval = New TimeInterval(apt.Start, apt.End)
            _selectedResource = If(resource, Resource.Empty)
            Invalidate()
        End Sub

        ''' <summary>
        ''' Clicks, or double-clicks, the left button at the time in the column of the resource
        ''' with that id: on the cell there, or on an appointment drawn over it.
        ''' </summary>
        Friend Sub ClickCell(time As Date, resourceId As Object, Optional twice As Boolean = False)
            Dim column As SchedulerColumn = ViewInfo.Columns.First(Function(c) c.Date = time.Date AndAlso Equals(c.Resource.Id, resourceId))
            For clicks As Integer = 1 To If(twice, 2, 1)
                Dim at As New MouseEventArgs(MouseButtons.Left, clicks, column.Bounds.Left + 4, ViewInfo.RowTop(time.TimeOfDay) + 1, 0)
                OnMouseDown(at)
                OnMouseUp(at)
                If clicks = 2 Then OnMouseDoubleClick(at)
            Next
        End Sub

        ''' <summary>
        ''' Opens the appointment form for a new appointment in the selected interval and resource;
        ''' the form adds it to the storage.
        ''' </summary>
        Friend Sub CreateAppointmentInSelection()
            Dim apt As New Appointment With {.Start = SelectedInterval.Start, .End = SelectedInterval.End}
            apt.ResourceId = SelectedResource.Id
            RaiseEvent InitNewAppointment(Me, New AppointmentEventArgs(apt))
            ShowEditAppointmentForm(apt)
        End Sub

        ''' <summary>
        ''' Raises EditAppointmentFormShowing; the handler shows the form. There is no built-in form.
        ''' </summary>
        Friend Sub ShowEditAppointmentForm(apt As Appointment)
            ' Only this event is raised; DevExpress shows its own appointment editing form after
            ' this event unless a handler sets Handled, whereas here nothing opens unless a
            ' handler opens a form itself.
            RaiseEvent EditAppointmentFormShowing(Me, New AppointmentFormEventArgs(apt))
        End Sub

        Friend Sub DeleteSelectedAppointments()
            For Each apt As Appointment In SelectedAppointments.ToList()
                Dim e As New AppointmentOperationEventArgs(apt)
                ' Raised for each selected appointment whatever OptionsCustomization holds; in
                ' DevExpress AllowAppointmentDelete is raised only when the customization option
                ' for deleting appointments is set to Custom.
                RaiseEvent AllowAppointmentDelete(Me, e)
                If e.Allow Then apt.Delete()
            Next
        End Sub

        ''' <summary>
        ''' Moves the appointment, or a copy of it, to start at the time in the resource's column
        ''' (Nothing keeps its resources). False when a handler refuses or a conflict remains.
        ''' </summary>
        Friend Function DragAppointment(apt As Appointment, start As Date, resource As Resource, copy As Boolean) As Boolean
            If copy Then
                Dim allow As New AppointmentOperationEventArgs(apt)
                ' Raised on every copy regardless of OptionsCustomization, unlike DevExpress,
                ' which raises AllowAppointmentCopy only when the copy option is set to Custom.
                RaiseEvent AllowAppointmentCopy(Me, allow)
                If Not allow.Allow Then Return False
            End If
            Dim edited As Appointment = apt.Clone()
            edited.Start = start
            edited.End = start + (apt.End - apt.Start)
            If resource IsNot Nothing Then edited.ResourceId = resource.Id
            Dim e As New AppointmentDragEventArgs(apt, edited)
            ' AppointmentDrag is raised once here, with the final position, just before the drop;
            ' in DevExpress it is raised repeatedly while the mouse moves during the drag.
            RaiseEvent AppointmentDrag(Me, e)
            If Not e.Allow Then Return False
            e = New AppointmentDragEventArgs(apt, edited)
            RaiseEvent AppointmentDrop(Me, e)
            If Not e.Allow OrElse Not ConflictsResolved(If(copy, edited, apt), edited) Then Return False
            If copy Then _storage.Appointments.Add(edited) Else apt.Assign(edited, False)
            Return True
        End Function

        ''' <summary>
        ''' Moves the appointment's end. False when a handler refuses or a conflict remains.
        ''' </summary>
        Friend Function ResizeAppointment(apt As Appointment, [end] As Date) As Boolean
            Dim edited As Appointment = apt.Clone()
            edited.End = [end]
            Dim e As New AppointmentResizeEventArgs(apt, edited)
            ' AppointmentResizing is raised once here, with the final end, right before
            ' AppointmentResized; in DevExpress it is raised repeatedly while the user drags the
            ' edge.
            RaiseEvent AppointmentResizing(Me, e)
            If Not e.Allow Then Return False
            e = New AppointmentResizeEventArgs(apt, edited)
            RaiseEvent AppointmentResized(Me, e)
            If Not e.Allow OrElse Not ConflictsResolved(apt, edited) Then Return False
            apt.End = [end]
            Return True
        End Function

        ''' <summary>
        ''' Raises AllowAppointmentConflicts with the storage's appointments that share a resource
        ''' with the clone and overlap it; True when the handlers leave none and Allow set.
        ''' </summary>
        Friend Function ConflictsResolved(apt As Appointment, clone As Appointment) As Boolean
            Dim conflicts As New AppointmentBaseCollection
            conflicts.AddRange(_storage.Appointments.Items.Where(Function(a) a IsNot clone AndAlso a.Start < clone.End AndAlso clone.Start < a.End AndAlso a.ResourceIds.Intersect(clone.ResourceIds).Any()))
            Dim e As New AppointmentConflictEventArgs(apt, clone, conflicts)
            ' Raised on every move, copy or resize whatever OptionsCustomization holds; DevExpress
            ' raises AllowAppointmentConflicts only when the conflicts option is set to Custom.
            RaiseEvent AllowAppointmentConflicts(Me, e)
            Return e.Allow AndAlso e.Conflicts.Count = 0
        End Function

        ''' <summary>
        ''' The right-click menu for an appointment or for a cell, as PreparePopupMenu left it.
        ''' </summary>
        Friend Function PreparePopupMenuFor(onAppointment As Boolean) As SchedulerPopupMenu
            Dim menu As SchedulerPopupMenu
            If onAppointment Then
                menu = New SchedulerPopupMenu(SchedulerMenuItemId.AppointmentMenu)
                menu.Add(SchedulerMenuItemId.OpenAppointment, "Open", Sub() ShowEditAppointmentForm(SelectedAppointments(0)))
                menu.Add(SchedulerMenuItemId.DeleteAppointment, "Delete", AddressOf DeleteSelectedAppointments)
            Else
                menu = New SchedulerPopupMenu(SchedulerMenuItemId.DefaultMenu)
                menu.Add(SchedulerMenuItemId.NewAppointment, "New Appointment", AddressOf CreateAppointmentInSelection)
            End If
            RaiseEvent PreparePopupMenu(Me, New PreparePopupMenuEventArgs(menu))
            Return menu
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            Dim hit As SchedulerHitInfo = ViewInfo.CalcHitInfo(e.Location, False)
            Dim resource As Resource = hit.Column?.Resource
            If hit.Appointment IsNot Nothing Then
                SelectAppointment(hit.Appointment, resource)
            ElseIf hit.HitTest = SchedulerHitTest.Cell AndAlso (e.Button <> MouseButtons.Right OrElse OptionsBehavior.SelectOnRightClick) Then
                SelectCell(hit.Time, resource, e.Button = MouseButtons.Right)
            End If
            _press = If(e.Button = MouseButtons.Left AndAlso hit.Appointment IsNot Nothing, hit, Nothing)
            _pressPoint = e.Location
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Right AndAlso hit.HitTest <> SchedulerHitTest.None Then
                Dim strip As New ContextMenuStrip
                For Each item As DXMenuItem In PreparePopupMenuFor(hit.Appointment IsNot Nothing).Items
                    strip.Items.Add(item.Caption, Nothing, Sub(s, a) item.PerformClick())
                Next
                If strip.Items.Count > 0 Then strip.Show(Me, e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim hit As SchedulerHitInfo = ViewInfo.CalcHitInfo(e.Location, False)
            If _press Is Nothing Then
                Cursor = If(hit.AtBottomEdge, Cursors.SizeNS, Cursors.Default)
            ElseIf _dragTo IsNot Nothing OrElse Math.Abs(e.X - _pressPoint.X) + Math.Abs(e.Y - _pressPoint.Y) > 4 Then
                _dragTo = If(hit.HitTest = SchedulerHitTest.None, Nothing, hit)
                Cursor = If(_dragTo Is Nothing, Cursors.No, If(_press.AtBottomEdge, Cursors.SizeNS, Cursors.SizeAll))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim press As SchedulerHitInfo = _press, target As SchedulerHitInfo = _dragTo
            _press = Nothing
            _dragTo = Nothing
            Cursor = Cursors.Default
            If press Is Nothing OrElse target Is Nothing Then Return
            Dim apt As Appointment = press.Appointment
            If press.AtBottomEdge Then
                If target.Time + DayView.TimeScale > apt.Start Then ResizeAppointment(apt, target.Time + DayView.TimeScale)
            Else
                DragAppointment(apt, apt.Start + (target.Time - press.Time), target.Column.Resource, (ModifierKeys And Keys.Control) = Keys.Control)
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim hit As SchedulerHitInfo = ViewInfo.CalcHitInfo(e.Location, False)
            If hit.Appointment IsNot Nothing Then
                ShowEditAppointmentForm(hit.Appointment)
            ElseIf hit.HitTest = SchedulerHitTest.Cell Then
                CreateAppointmentInSelection()
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Delete Then DeleteSelectedAppointments()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            DayView.TopRowTime -= TimeSpan.FromTicks(DayView.TimeScale.Ticks * Math.Sign(e.Delta) * 3)
        End Sub

#End Region

#Region "Layout and drawing"

        Friend ReadOnly Property ViewInfo As SchedulerViewInfo
            Get
                If _viewInfo Is Nothing Then _viewInfo = CalcViewInfo()
                Return _viewInfo
            End Get
        End Property

        ''' <summary>
        ''' Lays out the columns and the appointment boxes, raising FilterResource, FilterAppointment
        ''' and AppointmentViewInfoCustomizing. Overlapping boxes in a column share its width.
        ''' </summary>
        Private Function CalcViewInfo() As SchedulerViewInfo
            Dim view As DayView = DayView
            Dim visible As TimeOfDayInterval = view.VisibleTime
            Dim allRows As Integer = CInt(Math.Ceiling((visible.End - visible.Start).Ticks / view.TimeScale.Ticks))
            Dim info As New SchedulerViewInfo With {.HeaderHeight = If(view.ShowDayHeaders, 2, 1) * SchedulerViewInfo.RowHeight, .TimeScale = view.TimeScale}
            Dim shownRows As Integer = Math.Max(1, (ClientSize.Height - info.HeaderHeight) \ SchedulerViewInfo.RowHeight)
            Dim topRow As Integer = CInt(Math.Max(0, Math.Min(allRows - shownRows, (view.TopRowTime - visible.Start).Ticks \ view.TimeScale.Ticks)))
            info.FirstRowTime = visible.Start + TimeSpan.FromTicks(view.TimeScale.Ticks * topRow)
            info.RowCount = allRows - topRow
            _scroll.Maximum = Math.Max(0, allRows - 1)
            _scroll.LargeChange = shownRows
            _scroll.Value = topRow

            Dim resources As New List(Of Resource)
            Dim appointments As New List(Of Appointment)
            If _storage IsNot Nothing Then
                resources = _storage.Resources.Items.Where(Function(r) r.Visible AndAlso _storage.Keeps(r)).ToList()
                appointments = _storage.Appointments.Items.Where(Function(a) _storage.Keeps(a)).ToList()
            End If
            If resources.Count = 0 Then resources.Add(Resource.Empty)
            Dim columns As New List(Of SchedulerColumn)
            For Each d As Date In _days
                columns.AddRange(resources.Select(Function(r) New SchedulerColumn With {.Date = d, .Resource = r}))
            Next
            If GroupType = SchedulerGroupType.Resource Then columns = columns.OrderBy(Function(c) resources.IndexOf(c.Resource)).ToList()
            Dim width As Double = (ClientSize.Width - SchedulerViewInfo.RulerWidth - _scroll.Width) / columns.Count
            For i As Integer = 0 To columns.Count - 1
                Dim left As Integer = SchedulerViewInfo.RulerWidth + CInt(i * width)
                columns(i).Bounds = New Rectangle(left, 0, SchedulerViewInfo.RulerWidth + CInt((i + 1) * width) - left, ClientSize.Height)
                info.Columns.Add(columns(i))
                AddBoxes(info, columns(i), appointments)
            Next
            Return info
        End Function

        Private Sub AddBoxes(info As SchedulerViewInfo, column As SchedulerColumn, appointments As List(Of Appointment))
            Dim dayEnd As Date = column.Date.AddDays(1)
            Dim inColumn As List(Of Appointment) = appointments.Where(Function(a) a.Start < dayEnd AndAlso (a.Start >= column.Date OrElse a.End > column.Date) AndAlso
                (a.ResourceIds.Contains(column.Resource.Id) OrElse (Not OptionsView.ShowOnlyResourceAppointments AndAlso a.ResourceIds.Contains(EmptyResource.Value)))).OrderBy(Function(a) a.Start).ToList()
            Dim laneEnds As New List(Of Date)
            Dim lanes As New List(Of Integer)
            For Each apt As Appointment In inColumn
                Dim lane As Integer = laneEnds.FindIndex(Function(t) t <= apt.Start)
                If lane < 0 Then
                    lane = laneEnds.Count
                    laneEnds.Add(apt.End)
                Else
                    laneEnds(lane) = apt.End
                End If
                lanes.Add(lane)
            Next
            Dim laneWidth As Double = (column.Bounds.Width - 6) / Math.Max(1, laneEnds.Count)
            For i As Integer = 0 To inColumn.Count - 1
                Dim apt As Appointment = inColumn(i)
                Dim labels As AppointmentLabelCollection = _storage.Appointments.Labels
                Dim box As New AppointmentViewInfo(apt, column, If(apt.LabelId >= 0 AndAlso apt.LabelId < labels.Count, labels(apt.LabelId).Color, Color.White))
                Dim top As Integer = info.RowTop(If(apt.Start < column.Date, TimeSpan.Zero, apt.Start - column.Date))
                Dim bottom As Integer = info.RowTop(If(apt.End > dayEnd, TimeSpan.FromDays(1), apt.End - column.Date))
                box.Bounds = New Rectangle(column.Bounds.Left + 3 + CInt(lanes(i) * laneWidth), top, CInt(laneWidth), Math.Max(6, bottom - top))
                RaiseEvent AppointmentViewInfoCustomizing(Me, New AppointmentViewInfoCustomizingEventArgs(box))
                info.Appointments.Add(box)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            _viewInfo = CalcViewInfo()
            Dim info As SchedulerViewInfo = _viewInfo, view As DayView = DayView, g As Graphics = e.Graphics
            Dim centered As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
            Dim rowHeight As Integer = SchedulerViewInfo.RowHeight
            For row As Integer = 0 To info.RowCount - 1
                Dim time As TimeSpan = info.FirstRowTime + TimeSpan.FromTicks(info.TimeScale.Ticks * row)
                Dim top As Integer = info.HeaderHeight + row * rowHeight
                If top > ClientSize.Height Then Exit For
                Using fore As New SolidBrush(view.Appearance.TimeRuler.ForeColor)
                    g.DrawString(Date.MinValue.Add(time).ToString("h:mm tt"), view.Appearance.TimeRuler.Font, fore, New Rectangle(0, top, SchedulerViewInfo.RulerWidth - 4, rowHeight), New StringFormat With {.Alignment = StringAlignment.Far})
                End Using
                For Each column As SchedulerColumn In info.Columns
                    Dim cell As New Rectangle(column.Bounds.Left, top, column.Bounds.Width, rowHeight)
                    Dim back As Color = If(column.Resource.Color.IsEmpty, BackColor, column.Resource.Color)
                    If time < view.WorkTime.Start OrElse time >= view.WorkTime.End Then back = Color.FromArgb(back.R * 15 \ 16, back.G * 15 \ 16, back.B * 15 \ 16)
                    If column.Resource Is SelectedResource AndAlso column.Date + time >= SelectedInterval.Start AndAlso column.Date + time < SelectedInterval.End Then back = Color.LightSteelBlue
                    Using fill As New SolidBrush(back)
                        g.FillRectangle(fill, cell)
                    End Using
                    g.DrawRectangle(Pens.Gainsboro, cell)
                Next
            Next
            For Each column As SchedulerColumn In info.Columns
                Dim header As New Rectangle(column.Bounds.Left, 0, column.Bounds.Width, info.HeaderHeight)
                g.FillRectangle(SystemBrushes.Control, header)
                g.DrawRectangle(SystemPens.ControlDark, header)
                Dim caption As String = If(view.ShowDayHeaders, column.Date.ToString("ddd M/d") & vbLf, "") & column.Resource.Caption
                Using fore As New SolidBrush(view.Appearance.ResourceHeaderCaption.ForeColor)
                    g.DrawString(caption, view.Appearance.ResourceHeaderCaption.Font, fore, header, centered)
                End Using
            Next
            For Each box As AppointmentViewInfo In info.Appointments
                Using fill As New SolidBrush(box.Appearance.BackColor), fore As New SolidBrush(box.Appearance.ForeColor)
                    g.FillRectangle(fill, box.Bounds)
                    g.DrawString(box.Appointment.Subject, box.Appearance.Font, fore, box.Bounds)
                End Using
                g.DrawRectangle(If(SelectedAppointments.Contains(box.Appointment), New Pen(Color.Black, 2), Pens.DimGray), box.Bounds)
            Next
            If _dragTo IsNot Nothing Then
                Dim apt As Appointment = _press.Appointment
                Dim start As Date = If(_press.AtBottomEdge, apt.Start, apt.Start + (_dragTo.Time - _press.Time))
                Dim [end] As Date = If(_press.AtBottomEdge, _dragTo.Time + view.TimeScale, start + (apt.End - apt.Start))
                Dim column As SchedulerColumn = If(_press.AtBottomEdge, _press.Column, _dragTo.Column)
                Dim top As Integer = info.RowTop(start - column.Date)
                Using ghost As New Pen(Color.Black) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(ghost, column.Bounds.Left + 3, top, column.Bounds.Width - 7, info.RowTop([end] - column.Date) - top)
                End Using
            End If
        End Sub

#End Region

    End Class

End Namespace
