' Stands in for DevExpress: the date editor of DevExpress.XtraEditors.
Imports DevExpress.XtraEditors.Calendar
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A date typed in the text box or picked in a drop-down calendar, within Properties.MinValue
    ''' and MaxValue. EditValue is a Date or Nothing; DateTime is Date.MinValue when it is Nothing.
    ''' The calendar raises DrawItem for each day cell.
    ''' </summary>
    Public Class DateEdit
        Inherits PopupBaseEdit

        Public Event DrawItem As EventHandler(Of CustomDrawDayNumberCellEventArgs)

        Public Shadows ReadOnly Property Properties As RepositoryItemDateEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemDateEdit)
            End Get
        End Property

        Public Property DateTime As Date
            Get
                Return If(TypeOf EditValue Is Date, CDate(EditValue), Date.MinValue)
            End Get
            Set(value As Date)
                EditValue = value
            End Set
        End Property

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemDateEdit
        End Function

        Protected Overrides Function TryParse(text As String, ByRef value As Object) As Boolean
            Dim d As Date
            If text.Trim() = "" Then
                value = Nothing
            ElseIf Date.TryParse(text, d) AndAlso d.Date >= Properties.MinValue.Date AndAlso d <= Properties.MaxValue Then
                value = d
            Else
                Return False
            End If
            Return True
        End Function

        Protected Overrides Function FormatValue(value As Object) As String
            Return If(TypeOf value Is Date, CDate(value).ToString(Properties.ShownFormat("d")), "")
        End Function

        Protected Overrides Sub FillPopup(window As Form)
            Dim calendar As New CalendarControl With {.MinValue = Properties.MinValue, .MaxValue = Properties.MaxValue}
            If TypeOf EditValue Is Date Then calendar.DateTime = DateTime.Date
            AddHandler calendar.CustomDrawDayNumberCell, Sub(s, e) RaiseEvent DrawItem(Me, e)
            AddHandler calendar.EditDateModified, Sub(s, e)
                                                      EditValue = calendar.DateTime
                                                      ClosePopup()
                                                  End Sub
            window.ClientSize = calendar.Size
            window.Controls.Add(calendar)
        End Sub

    End Class

End Namespace
