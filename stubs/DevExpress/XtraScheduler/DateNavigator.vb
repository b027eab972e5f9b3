' Stands in for DevExpress: the date navigator of DevExpress.XtraScheduler.
Imports System.ComponentModel
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Calendar

Namespace DevExpress.XtraScheduler

    ''' <summary>
    ''' A month calendar whose selected days are its SchedulerControl's visible days. A click selects
    ''' a day, Shift+click or a drag a run of days; the scheduler then shows them and
    ''' EditDateModified is raised. Each day cell is drawn as the CustomDrawDayNumberCell handlers
    ''' set its Style, or left blank when they set Handled, and drawn again whenever the scheduler lays
    ''' its view out. The arrows in the title change the month.
    ''' </summary>
    Public Class DateNavigator
        Inherits Control
        Implements ISupportInitialize

        Private _scheduler As SchedulerControl
        Private _month As New Date(Date.Today.Year, Date.Today.Month, 1)
        Private _selected As New List(Of Date) From {Date.Today}
        Private _anchor As Date = Date.Today
        Private _selecting As Boolean

        Public Event CustomDrawDayNumberCell As EventHandler(Of CustomDrawDayNumberCellEventArgs)
        Public Event EditDateModified As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            Size = New Size(180, 150)
        End Sub

        Public Property HotDate As Date?
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property ShowTodayButton As Boolean = True
        Public Property ShowWeekNumbers As Boolean = True
        Public Property BoldAppointmentDates As Boolean = True

        Public Property SchedulerControl As SchedulerControl
            Get
                Return _scheduler
            End Get
            Set(value As SchedulerControl)
                If _scheduler IsNot Nothing Then
                    RemoveHandler _scheduler.VisibleIntervalChanged, AddressOf Scheduler_VisibleIntervalChanged
                    RemoveHandler _scheduler.LaidOut, AddressOf Scheduler_LaidOut
                End If
                _scheduler = value
                If _scheduler IsNot Nothing Then
                    AddHandler _scheduler.VisibleIntervalChanged, AddressOf Scheduler_VisibleIntervalChanged
                    AddHandler _scheduler.LaidOut, AddressOf Scheduler_LaidOut
                End If
            End Set
        End Property

        ''' <summary>
        ''' The first selected day; setting it selects that day alone and shows its month.
        ''' </summary>
        Public Property DateTime As Date
            Get
                Return _selected(0)
            End Get
            Set(value As Date)
                Follow({value.Date}.ToList())
            End Set
        End Property

        ''' <summary>
        ''' Selects the days from first to last (in either order) as a user does: the scheduler shows
        ''' them and EditDateModified is raised.
        ''' </summary>
        Friend Sub SelectDays(first As Date, last As Date)
            If last < first Then
                Dim swap As Date = first
                first = last
                last = swap
            End If
            Dim days As List(Of Date) = Enumerable.Range(0, (last.Date - first.Date).Days + 1).Select(Function(i) first.Date.AddDays(i)).ToList()
            If _scheduler IsNot Nothing Then
                _scheduler.ShowDays(days)
                days = _scheduler.VisibleDays
            End If
            Follow(days)
            RaiseEvent EditDateModified(Me, EventArgs.Empty)
        End Sub

        Private Sub Follow(days As List(Of Date))
            _selected = days
            If Not days.Any(Function(d) d.Year = _month.Year AndAlso d.Month = _month.Month) Then _month = New Date(days(0).Year, days(0).Month, 1)
            Invalidate()
        End Sub

        Private Sub Scheduler_VisibleIntervalChanged(sender As Object, e As EventArgs)
            Follow(_scheduler.VisibleDays)
        End Sub

        Private Sub Scheduler_LaidOut(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            MonthGrid.PaintTitle(e.Graphics, Me, _month)
            ' The days are drawn from the scheduler's data, which may be mid-change while it is locked.
            If _scheduler IsNot Nothing AndAlso _scheduler.IsUpdating Then Return
            MonthGrid.PaintDays(e.Graphics, Me, _month, AddressOf _selected.Contains, Sub(args) RaiseEvent CustomDrawDayNumberCell(Me, args))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim cell As Size = MonthGrid.CellSize(Me)
            If e.Y < cell.Height Then
                If e.X < cell.Width Then _month = _month.AddMonths(-1)
                If e.X >= ClientSize.Width - cell.Width Then _month = _month.AddMonths(1)
                Invalidate()
                Return
            End If
            Dim day As Date? = MonthGrid.DayAt(Me, _month, e.Location)
            If day Is Nothing Then Return
            If (ModifierKeys And Keys.Shift) <> Keys.Shift Then _anchor = day.Value
            _selecting = True
            SelectUpTo(day.Value)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim day As Date? = MonthGrid.DayAt(Me, _month, e.Location)
            If _selecting AndAlso day IsNot Nothing Then SelectUpTo(day.Value)
        End Sub

        Private Sub SelectUpTo(day As Date)
            Dim first As Date = If(day < _anchor, day, _anchor)
            _selected = Enumerable.Range(0, Math.Abs((day - _anchor).Days) + 1).Select(Function(i) first.AddDays(i)).ToList()
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not _selecting Then Return
            _selecting = False
            SelectDays(_selected.First(), _selected.Last())
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
