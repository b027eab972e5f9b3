' Stands in for DevExpress: the lookup editor and the colour editor of DevExpress.XtraEditors.
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' Picks a row of Properties.DataSource: shows its DisplayMember, keeps its ValueMember as
    ''' EditValue. A row is picked in the drop-down list, by typing its shown text, or with Up/Down.
    ''' </summary>
    Public Class LookUpEdit
        Inherits PopupBaseEdit

        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemLookUpEdit
        End Function

        Private Function Rows() As List(Of Object)
            Dim list As New List(Of Object)
            Dim source As IEnumerable = TryCast(ListBindingHelper.GetList(Properties.DataSource), IEnumerable)
            If source IsNot Nothing Then list.AddRange(source.Cast(Of Object)())
            Return list
        End Function

        Private Shared Function Field(row As Object, member As String) As Object
            If member = "" Then Return row
            Dim p As PropertyDescriptor = TypeDescriptor.GetProperties(row).Find(member, True)
            Return p?.GetValue(row)
        End Function

        Private Function IndexOfValue(value As Object) As Integer
            Return Rows().FindIndex(Function(r) Equals(Field(r, Properties.ValueMember), value))
        End Function

        Protected Overrides Function FormatValue(value As Object) As String
            Dim i As Integer = IndexOfValue(value)
            Return If(i < 0, Properties.NullText, CStr(Field(Rows()(i), Properties.DisplayMember)))
        End Function

        Protected Overrides Function TryParse(text As String, ByRef value As Object) As Boolean
            Dim row As Object = Rows().Find(Function(r) String.Equals(CStr(Field(r, Properties.DisplayMember)), text.Trim(), StringComparison.CurrentCultureIgnoreCase))
            If row Is Nothing AndAlso text.Trim() <> "" Then Return False
            value = If(row Is Nothing, Nothing, Field(row, Properties.ValueMember))
            Return True
        End Function

        Protected Overrides Sub OnEditorKeyDown(e As KeyEventArgs)
            If (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso Not e.Alt AndAlso Not Properties.ReadOnly Then
                Dim rowList As List(Of Object) = Rows()
                Dim i As Integer = IndexOfValue(EditValue) + If(e.KeyCode = Keys.Down, 1, -1)
                If i >= 0 AndAlso i < rowList.Count Then EditValue = Field(rowList(i), Properties.ValueMember)
                e.Handled = True
            Else
                MyBase.OnEditorKeyDown(e)
            End If
        End Sub

        Protected Overrides Sub FillPopup(window As Form)
            ' The drop-down is a plain ListBox of DisplayMember texts, unlike DevExpress, whose
            ' lookup popup is a grid of columns.
            Dim list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
            Dim rowList As List(Of Object) = Rows()
            For Each r As Object In rowList
                list.Items.Add(CStr(Field(r, Properties.DisplayMember)))
            Next
            list.SelectedIndex = IndexOfValue(EditValue)
            Dim pick As Action = Sub()
                                     If list.SelectedIndex >= 0 Then EditValue = Field(rowList(list.SelectedIndex), Properties.ValueMember)
                                     ClosePopup()
                                 End Sub
            AddHandler list.MouseClick, Sub(s, e) pick()
            AddHandler list.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then pick()
            window.ClientSize = New Size(Width, Math.Max(1, Math.Min(rowList.Count, 10)) * list.ItemHeight + 4)
            window.Controls.Add(list)
        End Sub

    End Class

    ''' <summary>
    ''' In this stub ColorEdit is only a text editor with no colour popup, unlike DevExpress, whose
    ''' ColorEdit drops down a colour palette and holds a Color as its value.
    ''' </summary>
    Public Class ColorEdit
        Inherits TextEdit
    End Class

End Namespace
