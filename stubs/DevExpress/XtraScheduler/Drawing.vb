' Stands in for DevExpress: the layout and hit-testing types of DevExpress.XtraScheduler.Drawing.
Imports DevExpress.Utils

Namespace DevExpress.XtraScheduler.Drawing

    Public Enum SchedulerHitTest
        None
        Cell
        AppointmentContent
    End Enum

    ''' <summary>
    ''' What lies under a point of the scheduler: a cell (its start Time and Resource) or an
    ''' appointment, which may be hit on its bottom edge.
    ''' </summary>
    Public Class SchedulerHitInfo
        Friend Sub New(hitTest As SchedulerHitTest)
            Me.HitTest = hitTest
        End Sub

        Public ReadOnly Property HitTest As SchedulerHitTest
        Friend Column As SchedulerColumn
        Friend Time As Date
        Friend Appointment As Appointment
        Friend AtBottomEdge As Boolean
    End Class

    ''' <summary>
    ''' One column of the day view: a visible day and resource.
    ''' </summary>
    Friend Class SchedulerColumn
        Friend [Date] As Date
        Friend Resource As Resource
        Friend Bounds As Rectangle
    End Class

    ''' <summary>
    ''' An appointment as it is drawn: its box in a column and its appearance.
    ''' </summary>
    Public Class AppointmentViewInfo
        Friend Sub New(apt As Appointment, column As SchedulerColumn, color As Color)
            Appointment = apt
            Me.Column = column
            Appearance = New AppearanceObject With {.BackColor = color, .ForeColor = Color.Black}
        End Sub

        Public ReadOnly Property Appointment As Appointment
        Public ReadOnly Property Appearance As AppearanceObject
        Friend ReadOnly Column As SchedulerColumn
        Friend Bounds As Rectangle
    End Class

    ''' <summary>
    ''' The layout of the day view as last drawn: header, time rows, columns and appointment boxes.
    ''' </summary>
    Public Class SchedulerViewInfo
        Friend Const RulerWidth As Integer = 64
        Friend Const RowHeight As Integer = 20
        Friend HeaderHeight As Integer
        Friend FirstRowTime As TimeSpan
        Friend RowCount As Integer
        Friend TimeScale As TimeSpan
        Friend ReadOnly Columns As New List(Of SchedulerColumn)
        Friend ReadOnly Appointments As New List(Of AppointmentViewInfo)

        Friend Function RowTop(time As TimeSpan) As Integer
            Return HeaderHeight + CInt((time - FirstRowTime).Ticks / TimeScale.Ticks * RowHeight)
        End Function

        Public Function CalcHitInfo(pt As Point, layoutOnly As Boolean) As SchedulerHitInfo
            Dim column As SchedulerColumn = Columns.FirstOrDefault(Function(c) c.Bounds.Contains(pt))
            Dim row As Integer = (pt.Y - HeaderHeight) \ RowHeight
            If column Is Nothing OrElse pt.Y < HeaderHeight OrElse row >= RowCount Then Return New SchedulerHitInfo(SchedulerHitTest.None)
            Dim box As AppointmentViewInfo = Appointments.LastOrDefault(Function(a) a.Bounds.Contains(pt))
            Dim hit As New SchedulerHitInfo(If(box Is Nothing, SchedulerHitTest.Cell, SchedulerHitTest.AppointmentContent)) With {
                .Column = column, .Time = column.Date + FirstRowTime + TimeSpan.FromTicks(TimeScale.Ticks * row)}
            If box IsNot Nothing Then
                hit.Appointment = box.Appointment
                hit.AtBottomEdge = pt.Y >= box.Bounds.Bottom - 4
            End If
            Return hit
        End Function
    End Class

End Namespace
