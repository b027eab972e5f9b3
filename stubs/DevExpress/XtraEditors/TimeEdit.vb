' Stands in for DevExpress: the time editor of DevExpress.XtraEditors.
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A time of day typed in the text box, or stepped with the Up/Down keys (hours with the caret
    ''' in the first two characters, else minutes). EditValue is a Date whose date part is kept
    ''' when the time changes, or a TimeSpan given to it, which Time counts from Date.MinValue.
    ''' Empty text is midnight.
    ''' </summary>
    Public Class TimeEdit
        Inherits TextEdit

        Public Shadows ReadOnly Property Properties As RepositoryItemTimeEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemTimeEdit)
            End Get
        End Property

        Public Property Time As Date
            Get
                If TypeOf EditValue Is TimeSpan Then Return Date.MinValue.Add(CType(EditValue, TimeSpan))
                Return If(TypeOf EditValue Is Date, CDate(EditValue), Date.MinValue)
            End Get
            Set(value As Date)
                EditValue = value
            End Set
        End Property

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemTimeEdit
        End Function

        Protected Overrides ReadOnly Property CommitsWhileTyping As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Function TryParse(text As String, ByRef value As Object) As Boolean
            Dim d As Date
            If text.Trim() = "" Then
                value = Time.Date
            ElseIf Date.TryParse(text, d) Then
                value = Time.Date.Add(d.TimeOfDay)
            Else
                Return False
            End If
            Return True
        End Function

        Protected Overrides Function FormatValue(value As Object) As String
            If TypeOf value Is TimeSpan Then value = Date.MinValue.Add(CType(value, TimeSpan))
            Return If(TypeOf value Is Date, CDate(value).ToString(Properties.ShownFormat("t")), "")
        End Function

        Protected Overrides Sub OnEditorKeyDown(e As KeyEventArgs)
            If (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso Not Properties.ReadOnly Then
                Commit()
                Dim caret As Integer = Box.SelectionStart
                Dim stepSize As TimeSpan = If(caret < 3, TimeSpan.FromHours(1), TimeSpan.FromMinutes(1))
                Dim ticks As Long = Time.TimeOfDay.Add(If(e.KeyCode = Keys.Up, stepSize, stepSize.Negate())).Ticks + TimeSpan.TicksPerDay
                EditValue = Time.Date.AddTicks(ticks Mod TimeSpan.TicksPerDay)
                Box.SelectionStart = caret
                e.Handled = True
            Else
                MyBase.OnEditorKeyDown(e)
            End If
        End Sub

    End Class

End Namespace
