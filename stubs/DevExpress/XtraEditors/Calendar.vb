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

        Private _date As Date = Date.Today
        Private _month As Date = New Date(Date.Today.Year, Date.Today.Month, 1)

        Public Event CustomDrawDayNumberCell As EventHandler(Of CustomDrawDayNumberCellEventArgs)
        Public Event DateTimeChanged As EventHandler
        Public Event EditDateModified As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            Size = New Size(7 * 28, 8 * 20)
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

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MonthGrid.PaintTitle(e.Graphics, Me, _month)
            MonthGrid.PaintDays(e.Graphics, Me, _month, Function(day) day = _date.Date, Sub(args) RaiseEvent CustomDrawDayNumberCell(Me, args))
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim cell As Size = MonthGrid.CellSize(Me)
            If e.Y < cell.Height Then
                If e.X < cell.Width Then ShowMonth(-1)
                If e.X >= Width - cell.Width Then ShowMonth(1)
            Else
                Dim day As Date? = MonthGrid.DayAt(Me, _month, e.Location)
                If day IsNot Nothing Then Pick(day.Value, True)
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

    ''' <summary>
    ''' The month grid the calendar and the date navigator draw: a title row with the month between
    ''' previous/next arrows, a row of day names, then six weeks of day cells; the eight rows and
    ''' seven columns fill the control.
    ''' </summary>
    Friend Module MonthGrid

        Private ReadOnly Center As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

        Public Function CellSize(owner As Control) As Size
            Return New Size(owner.ClientSize.Width \ 7, owner.ClientSize.Height \ 8)
        End Function

        ''' <summary>
        ''' The first day shown for a month: the start of the week that holds its first day.
        ''' </summary>
        Private Function FirstShown(month As Date) As Date
            Dim offset As Integer = (7 + month.DayOfWeek - CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7
            Return If(month.Ticks >= offset * TimeSpan.TicksPerDay, month.AddDays(-offset), month)
        End Function

        ''' <summary>
        ''' The day under a point, or Nothing outside the day cells.
        ''' </summary>
        Public Function DayAt(owner As Control, month As Date, pt As Point) As Date?
            Dim cell As Size = CellSize(owner)
            Dim row As Integer = pt.Y \ cell.Height - 2, col As Integer = pt.X \ cell.Width
            If row < 0 OrElse row > 5 OrElse col > 6 Then Return Nothing
            Return FirstShown(month).AddDays(row * 7 + col)
        End Function

        Public Sub PaintTitle(g As Graphics, owner As Control, month As Date)
            Dim cell As Size = CellSize(owner)
            Dim title As New Rectangle(0, 0, owner.ClientSize.Width, cell.Height)
            g.FillRectangle(SystemBrushes.Control, title)
            g.DrawString(month.ToString("MMMM yyyy"), owner.Font, SystemBrushes.ControlText, title, Center)
            g.DrawString("<", owner.Font, SystemBrushes.ControlText, New Rectangle(0, 0, cell.Width, cell.Height), Center)
            g.DrawString(">", owner.Font, SystemBrushes.ControlText, New Rectangle(owner.ClientSize.Width - cell.Width, 0, cell.Width, cell.Height), Center)
            Dim format As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            For i As Integer = 0 To 6
                g.DrawString(format.ShortestDayNames((i + format.FirstDayOfWeek) Mod 7), owner.Font, SystemBrushes.GrayText, New Rectangle(i * cell.Width, cell.Height, cell.Width, cell.Height), Center)
            Next
        End Sub

        ''' <summary>
        ''' Draws each day cell in the Style that the handlers called through raise set, or leaves it blank when they set Handled.
        ''' </summary>
        Public Sub PaintDays(g As Graphics, owner As Control, month As Date, isSelected As Func(Of Date, Boolean), raise As Action(Of CustomDrawDayNumberCellEventArgs))
            Dim cell As Size = CellSize(owner)
            For i As Integer = 0 To 41
                Dim day As Date = FirstShown(month).AddDays(i)
                Dim bounds As New Rectangle((i Mod 7) * cell.Width, (i \ 7 + 2) * cell.Height, cell.Width, cell.Height)
                Dim style As New AppearanceObject With {.Font = owner.Font, .BackColor = If(isSelected(day), Color.LightSteelBlue, owner.BackColor),
                    .ForeColor = If(day.Month = month.Month, owner.ForeColor, SystemColors.GrayText)}
                Dim args As New CustomDrawDayNumberCellEventArgs(day, style)
                raise(args)
                If args.Handled Then Continue For
                Using back As New SolidBrush(style.BackColor), fore As New SolidBrush(style.ForeColor)
                    g.FillRectangle(back, bounds)
                    g.DrawString(day.Day.ToString(), style.Font, fore, bounds, Center)
                End Using
                If day = Date.Today Then g.DrawRectangle(Pens.Firebrick, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
            Next
        End Sub

    End Module

End Namespace
