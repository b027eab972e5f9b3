' Stands in for DevExpress: the time intervals, time rulers, time slots and enums of DevExpress.XtraScheduler.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraScheduler

    Public Class TimeInterval
        Public Sub New(start As Date, duration As TimeSpan)
            Me.New(start, start + duration)
        End Sub

        Public Sub New(start As Date, [end] As Date)
            Me.Start = start
            Me.End = [end]
        End Sub

        Public ReadOnly Property Start As Date
        Public ReadOnly Property [End] As Date
    End Class

    Public Class TimeIntervalCollection
        Inherits List(Of TimeInterval)

        ''' <summary>
        ''' The earliest start of the intervals.
        ''' </summary>
        Public ReadOnly Property Start As Date
            Get
                Return Me.Min(Function(i) i.Start)
            End Get
        End Property
    End Class

    Public Class TimeOfDayInterval
        Public Sub New(start As TimeSpan, [end] As TimeSpan)
            Me.Start = start
            Me.End = [end]
        End Sub

        Public ReadOnly Property Start As TimeSpan
        Public ReadOnly Property [End] As TimeSpan
    End Class

    Public Class TimeSlot
        Public Sub New(value As TimeSpan, displayName As String)
            Me.Value = value
            Me.DisplayName = displayName
        End Sub

        Public ReadOnly Property Value As TimeSpan
        Public ReadOnly Property DisplayName As String
    End Class

    Public Class TimeSlotCollection
        Inherits Collection(Of TimeSlot)
    End Class

    Public Class TimeRuler
        Public Property ShowMinutes As Boolean
        Public Property ShowCurrentTime As Boolean = True
    End Class

    Public Class TimeRulerCollection
        Inherits Collection(Of TimeRuler)
    End Class

    Public Class WorkDaysCollection
        Inherits Collection(Of WeekDays)
    End Class

    <Flags>
    Public Enum WeekDays
        ''' <summary>
        ''' Only EveryDay is defined in this stub; the DevExpress WeekDays enum also has a flag for
        ''' each day of the week and combinations such as WorkDays.
        ''' </summary>
        EveryDay = 127
    End Enum

    Public Enum ResourceNavigatorVisibility
        Always
        Auto
    End Enum

    ''' <summary>
    ''' The DevExpress enum also has None, which this stub lacks.
    ''' </summary>
    Public Enum SchedulerGroupType
        [Date]
        Resource
    End Enum

    Public Enum AppointmentSnapToCellsMode
        Never
    End Enum

    Public Enum AppointmentTimeVisibility
        Never
    End Enum

    Public Enum NavigationButtonVisibility
        Never
    End Enum

    Public Enum UsedAppointmentType
        None
        Custom
    End Enum

    Public Enum AppointmentConflictsMode
        Custom
    End Enum

    Public Enum SchedulerMenuItemId
        DefaultMenu
        AppointmentMenu
        SelectedAppointmentsMenu
        GotoMenu
        OpenAppointment
        DeleteAppointment
        DeleteSeries
        EditSeries
        ChangeAppointmentLabel
        ShowTimeAs
        NewAppointment
        NewAllDayEvent
        NewRecurringAppointment
        NewEvent
    End Enum

End Namespace
