' Stands in for DevExpress: the scheduler views and option objects of DevExpress.XtraScheduler.
Imports DevExpress.Utils
Imports DevExpress.XtraScheduler.Drawing

Namespace DevExpress.XtraScheduler

    ''' <summary>
    ''' A view of a SchedulerControl; the visible days and the selection it reports are the control's.
    ''' </summary>
    Public MustInherit Class SchedulerViewBase
        Friend ReadOnly Control As SchedulerControl

        Friend Sub New(control As SchedulerControl)
            Me.Control = control
        End Sub

        Public Property Enabled As Boolean = True

        ''' <summary>
        ''' One day-long interval for each visible day.
        ''' </summary>
        Public Function GetVisibleIntervals() As TimeIntervalCollection
            Dim intervals As New TimeIntervalCollection
            intervals.AddRange(Control.VisibleDays.Select(Function(d) New TimeInterval(d, TimeSpan.FromDays(1))))
            Return intervals
        End Function

        ''' <summary>
        ''' Shows every day the intervals touch.
        ''' </summary>
        Public Sub SetVisibleIntervals(intervals As TimeIntervalCollection)
            Control.ShowDays(intervals.SelectMany(Function(i) DaysOf(i)))
        End Sub

        Public Sub GotoTimeInterval(interval As TimeInterval)
            Control.Start = interval.Start
            Control.DayView.TopRowTime = interval.Start.TimeOfDay
        End Sub

        Public Sub LayoutChanged()
            Control.LayoutChanged()
        End Sub

        Public ReadOnly Property SelectedInterval As TimeInterval
            Get
                Return Control.SelectedInterval
            End Get
        End Property

        Public ReadOnly Property ViewInfo As SchedulerViewInfo
            Get
                Return Control.ViewInfo
            End Get
        End Property

        Private Shared Function DaysOf(interval As TimeInterval) As List(Of Date)
            Dim days As New List(Of Date) From {interval.Start.Date}
            While days.Last().AddDays(1) < interval.End
                days.Add(days.Last().AddDays(1))
            End While
            Return days
        End Function
    End Class

    ''' <summary>
    ''' The day view: rows of TimeScale from VisibleTime.Start to VisibleTime.End, scrolled to
    ''' TopRowTime; WorkTime rows are drawn lighter.
    ''' </summary>
    Public Class DayView
        Inherits SchedulerViewBase

        Private _topRowTime As TimeSpan = TimeSpan.FromHours(8)

        Friend Sub New(control As SchedulerControl)
            MyBase.New(control)
        End Sub

        Public ReadOnly Property TimeRulers As New TimeRulerCollection
        Public ReadOnly Property TimeSlots As New TimeSlotCollection
        Public ReadOnly Property AppointmentDisplayOptions As New DayViewAppointmentDisplayOptions
        Public ReadOnly Property Appearance As New DayViewAppearance
        Public Property ShowWorkTimeOnly As Boolean
        Public Property ShowAllDayArea As Boolean = True
        Public Property ShowDayHeaders As Boolean = True
        Public Property NavigationButtonVisibility As NavigationButtonVisibility
        Public Property TimeScale As TimeSpan = TimeSpan.FromMinutes(30)
        Public Property WorkTime As New TimeOfDayInterval(TimeSpan.FromHours(8), TimeSpan.FromHours(17))
        Public Property VisibleTime As New TimeOfDayInterval(TimeSpan.Zero, TimeSpan.FromDays(1))

        Public Property TopRowTime As TimeSpan
            Get
                Return _topRowTime
            End Get
            Set(value As TimeSpan)
                _topRowTime = value
                Control.Invalidate()
            End Set
        End Property
    End Class

    Public Class WorkWeekView
        Inherits DayView

        Friend Sub New(control As SchedulerControl)
            MyBase.New(control)
        End Sub
    End Class

    ''' <summary>
    ''' A view the screen only switches off.
    ''' </summary>
    Public Class OtherView
        Inherits SchedulerViewBase

        Friend Sub New(control As SchedulerControl)
            MyBase.New(control)
        End Sub
    End Class

    Public Class SchedulerViewRepository
        Friend Sub New(control As SchedulerControl)
            DayView = New DayView(control)
            WorkWeekView = New WorkWeekView(control)
            WeekView = New OtherView(control)
            MonthView = New OtherView(control)
            TimelineView = New OtherView(control)
        End Sub

        Public ReadOnly Property DayView As DayView
        Public ReadOnly Property WorkWeekView As WorkWeekView
        ''' <summary>
        ''' WeekView, MonthView and TimelineView are all typed as the bare OtherView in this stub,
        ''' so they hold only Enabled and the base members. In DevExpress each is its own class
        ''' (WeekView, MonthView, TimelineView) with its own options.
        ''' </summary>
        Public ReadOnly Property WeekView As OtherView
        Public ReadOnly Property MonthView As OtherView
        Public ReadOnly Property TimelineView As OtherView
    End Class

    Public Class DayViewAppointmentDisplayOptions
        Public Property SnapToCellsMode As AppointmentSnapToCellsMode
        Public Property StartTimeVisibility As AppointmentTimeVisibility
        Public Property EndTimeVisibility As AppointmentTimeVisibility
    End Class

    Public Class DayViewAppearance
        Public ReadOnly Property TimeRuler As New AppearanceObject With {.ForeColor = SystemColors.ControlText}
        Public ReadOnly Property ResourceHeaderCaption As New AppearanceObject With {.ForeColor = SystemColors.ControlText}
    End Class

    Public Class SchedulerOptionsView
        Public Property ShowOnlyResourceAppointments As Boolean
    End Class

    Public Class SchedulerOptionsBehavior
        Public Property SelectOnRightClick As Boolean
    End Class

    Public Class SchedulerOptionsCustomization
        Public Property AllowAppointmentDragBetweenResources As UsedAppointmentType
        Public Property AllowInplaceEditor As UsedAppointmentType
        Public Property AllowAppointmentCopy As UsedAppointmentType
        Public Property AllowAppointmentDrag As UsedAppointmentType
        Public Property AllowAppointmentDelete As UsedAppointmentType
        Public Property AllowAppointmentConflicts As AppointmentConflictsMode
    End Class

    Public Class ResourceNavigator
        Public Property Visibility As ResourceNavigatorVisibility
    End Class

End Namespace
