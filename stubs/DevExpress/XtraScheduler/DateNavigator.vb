' Stands in for DevExpress: the date navigator of DevExpress.XtraScheduler.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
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

        Private ReadOnly Property CellSize As Size
            Get
                Return New Size(ClientSize.Width \ 7, ClientSize.Height \ 8)
            End Get
        End Property

        Private ReadOnly Property FirstShown As Date
            Get
                Return _month.AddDays(-((7 + _month.DayOfWeek - CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7))
            End Get
        End Property

        Private Function DayAt(pt As Point) As Date?
            Dim row As Integer = pt.Y \ CellSize.Height - 2, col As Integer = pt.X \ CellSize.Width
            If row < 0 OrElse row > 5 OrElse col > 6 Then Return Nothing
            Return FirstShown.AddDays(row * 7 + col)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics, cell As Size = CellSize
            Dim center As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim title As New Rectangle(0, 0, ClientSize.Width, cell.Height)
            g.FillRectangle(SystemBrushes.Control, title)
            g.DrawString(_month.ToString("MMMM yyyy"), Font, SystemBrushes.ControlText, title, center)
            g.DrawString("<", Font, SystemBrushes.ControlText, New Rectangle(0, 0, cell.Width, cell.Height), center)
            g.DrawString(">", Font, SystemBrushes.ControlText, New Rectangle(ClientSize.Width - cell.Width, 0, cell.Width, cell.Height), center)
            Dim format As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            For i As Integer = 0 To 6
                g.DrawString(format.ShortestDayNames((i + format.FirstDayOfWeek) Mod 7), Font, SystemBrushes.GrayText, New Rectangle(i * cell.Width, cell.Height, cell.Width, cell.Height), center)
            Next
            ' The days are drawn from the scheduler's data, which may be mid-change while it is locked.
            If _scheduler IsNot Nothing AndAlso _scheduler.IsUpdating Then Return
            For i As Integer = 0 To 41
                Dim day As Date = FirstShown.AddDays(i)
                Dim bounds As New Rectangle((i Mod 7) * cell.Width, (i \ 7 + 2) * cell.Height, cell.Width, cell.Height)
                Dim style As New AppearanceObject With {.Font = Font, .BackColor = If(_selected.Contains(day), Color.LightSteelBlue, BackColor),
                    .ForeColor = If(day.Month = _month.Month, ForeColor, SystemColors.GrayText)}
                Dim args As New CustomDrawDayNumberCellEventArgs(day, style)
                RaiseEvent CustomDrawDayNumberCell(Me, args)
                If args.Handled Then Continue For
                Using back As New SolidBrush(style.BackColor), fore As New SolidBrush(style.ForeColor)
                    g.FillRectangle(back, bounds)
                    g.DrawString(day.Day.ToString(), style.Font, fore, bounds, center)
                End Using
                If day = Date.Today Then g.DrawRectangle(Pens.Firebrick, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            If e.Y < CellSize.Height Then
                If e.X < CellSize.Width Then _month = _month.AddMonths(-1)
                If e.X >= ClientSize.Width - CellSize.Width Then _month = _month.AddMonths(1)
                Invalidate()
                Return
            End If
            Dim day As Date? = DayAt(e.Location)
            If day Is Nothing Then Return
            If (ModifierKeys And Keys.Shift) <> Keys.Shift Then _anchor = day.Value
            _selecting = True
            SelectUpTo(day.Value)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim day As Date? = DayAt(e.Location)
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
