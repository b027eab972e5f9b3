' Stands in for DevExpress: the month calendar and its day-cell drawing data of DevExpress.XtraEditors.Calendar.
Imports System.Globalization
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Calendar

    ''' <summary>
    ''' Data for drawing one day cell: handlers set Style, or set Handled to leave the cell blank.
    ''' </summary>
    Public Class CustomDrawDayNumberCellEventArgs
        Inherits EventArgs

        Public Sub New([date] As Date, style As AppearanceObject)
            Me.Date = [date]
            Me.Style = style
        End Sub

        Public ReadOnly Property [Date] As Date
        Public ReadOnly Property Style As AppearanceObject
        Public Property Handled As Boolean
    End Class

    ''' <summary>
    ''' A month of day cells under a title with previous/next arrows. Each cell is drawn as the
    ''' CustomDrawDayNumberCell handlers set it. A click on a day, or Enter, picks the day and raises
    ''' EditDateModified; the arrow keys and Page Up/Down move the date; days outside
    ''' MinValue..MaxValue cannot be picked.
    ''' </summary>
    Public Class CalendarControl
        Inherits Control

        Private Const CellWidth As Integer = 28
        Private Const CellHeight As Integer = 20
        Private _date As Date = Date.Today
        Private _month As Date = New Date(Date.Today.Year, Date.Today.Month, 1)

        Public Event CustomDrawDayNumberCell As EventHandler(Of CustomDrawDayNumberCellEventArgs)
        Public Event DateTimeChanged As EventHandler
        Public Event EditDateModified As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Size = New Size(CellWidth * 7, CellHeight * 8)
        End Sub

        Public Property MinValue As Date = Date.MinValue
        Public Property MaxValue As Date = Date.MaxValue

        Public Property DateTime As Date
            Get
                Return _date
            End Get
            Set(value As Date)
                If value = _date Then Return
                _date = value
                _month = New Date(value.Year, value.Month, 1)
                Invalidate()
                RaiseEvent DateTimeChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private ReadOnly Property FirstShown As Date
            Get
                Dim offset As Integer = (7 + _month.DayOfWeek - CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7
                Return If(_month.Ticks >= offset * TimeSpan.TicksPerDay, _month.AddDays(-offset), _month)
            End Get
        End Property

        Private Function CellBounds(index As Integer) As Rectangle
            Return New Rectangle((index Mod 7) * CellWidth, (index \ 7 + 2) * CellHeight, CellWidth, CellHeight)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim center As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Dim title As New Rectangle(0, 0, Width, CellHeight)
            g.FillRectangle(SystemBrushes.Control, title)
            g.DrawString("<", Font, SystemBrushes.ControlText, New Rectangle(0, 0, CellWidth, CellHeight), center)
            g.DrawString(">", Font, SystemBrushes.ControlText, New Rectangle(Width - CellWidth, 0, CellWidth, CellHeight), center)
            g.DrawString(_month.ToString("MMMM yyyy"), Font, SystemBrushes.ControlText, title, center)
            Dim names As String() = CultureInfo.CurrentCulture.DateTimeFormat.ShortestDayNames
            For i As Integer = 0 To 6
                Dim name As String = names((i + CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7)
                g.DrawString(name, Font, SystemBrushes.GrayText, New Rectangle(i * CellWidth, CellHeight, CellWidth, CellHeight), center)
            Next
            For i As Integer = 0 To 41
                Dim day As Date = FirstShown.AddDays(i)
                Dim cell As Rectangle = CellBounds(i)
                Dim style As New AppearanceObject With {.Font = Font, .BackColor = If(day = _date.Date, Color.LightSteelBlue, BackColor),
                    .ForeColor = If(day.Month = _month.Month, ForeColor, SystemColors.GrayText)}
                Dim args As New CustomDrawDayNumberCellEventArgs(day, style)
                RaiseEvent CustomDrawDayNumberCell(Me, args)
                If args.Handled Then Continue For
                Using back As New SolidBrush(style.BackColor), fore As New SolidBrush(style.ForeColor)
                    g.FillRectangle(back, cell)
                    g.DrawString(day.Day.ToString(), style.Font, fore, cell, center)
                End Using
                If day = Date.Today Then g.DrawRectangle(Pens.Firebrick, cell.X, cell.Y, cell.Width - 1, cell.Height - 1)
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Y < CellHeight Then
                If e.X < CellWidth Then ShowMonth(-1)
                If e.X >= Width - CellWidth Then ShowMonth(1)
            ElseIf e.Y >= 2 * CellHeight AndAlso e.X < 7 * CellWidth Then
                Pick(FirstShown.AddDays((e.Y \ CellHeight - 2) * 7 + e.X \ CellWidth), True)
            End If
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Left OrElse keyData = Keys.Right OrElse keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Select Case e.KeyCode
                Case Keys.Left : Pick(_date.AddDays(-1), False)
                Case Keys.Right : Pick(_date.AddDays(1), False)
                Case Keys.Up : Pick(_date.AddDays(-7), False)
                Case Keys.Down : Pick(_date.AddDays(7), False)
                Case Keys.PageUp : Pick(_date.AddMonths(-1), False)
                Case Keys.PageDown : Pick(_date.AddMonths(1), False)
                Case Keys.Enter, Keys.Space : Pick(_date, True)
            End Select
        End Sub

        Private Sub ShowMonth(delta As Integer)
            _month = _month.AddMonths(delta)
            Invalidate()
        End Sub

        Private Sub Pick(day As Date, picked As Boolean)
            If day.Date < MinValue.Date OrElse day.Date > MaxValue.Date Then Return
            DateTime = day.Date
            If picked Then RaiseEvent EditDateModified(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
