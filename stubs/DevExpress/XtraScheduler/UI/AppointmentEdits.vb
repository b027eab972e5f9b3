' Stands in for DevExpress: the label and resource editors of DevExpress.XtraScheduler.UI.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraScheduler.Native

Namespace DevExpress.XtraScheduler.UI

    ''' <summary>
    ''' A drop-down of the Storage's appointment labels; EditValue is the AppointmentLabel picked
    ''' and the text its DisplayName.
    ''' </summary>
    Public Class AppointmentLabelEdit
        Inherits PopupBaseEdit

        Public Sub New()
            Properties.TextEditStyle = TextEditStyles.DisableTextEditor
        End Sub

        Public Property Storage As SchedulerStorage

        Public Property Label As AppointmentLabel
            Get
                Return TryCast(EditValue, AppointmentLabel)
            End Get
            Set(value As AppointmentLabel)
                EditValue = value
            End Set
        End Property

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemPopupBase
        End Function

        Protected Overrides Function FormatValue(value As Object) As String
            Return If(TryCast(value, AppointmentLabel)?.DisplayName, "")
        End Function

        Protected Overrides Sub FillPopup(window As Form)
            Dim list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .DisplayMember = "DisplayName"}
            If Storage IsNot Nothing Then list.Items.AddRange(Storage.Appointments.Labels.ToArray())
            list.SelectedItem = Label
            AddHandler list.Click, Sub(s, e)
                                       If list.SelectedItem IsNot Nothing Then Label = DirectCast(list.SelectedItem, AppointmentLabel)
                                       ClosePopup()
                                   End Sub
            window.Size = New Size(Width, list.ItemHeight * Math.Max(1, Math.Min(list.Items.Count, 10)) + 4)
            window.Controls.Add(list)
        End Sub
    End Class

    ''' <summary>
    ''' A drop-down of the SchedulerControl's resources with check boxes. ResourceIds holds the ids
    ''' of the checked ones, or a single EmptyResource when none is; the text names them, and every
    ''' change of ResourceIds raises EditValueChanged.
    ''' </summary>
    Public Class AppointmentResourcesEdit
        Inherits PopupBaseEdit

        Public Sub New()
            Properties.TextEditStyle = TextEditStyles.DisableTextEditor
            ResourceIds = New ResourceIdCollection With {.Changed = AddressOf ShowResources}
        End Sub

        Public Property SchedulerControl As SchedulerControl
        Public ReadOnly Property ResourceIds As ResourceIdCollection

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemPopupBase
        End Function

        Private ReadOnly Property Resources As List(Of Resource)
            Get
                Return If(SchedulerControl?.Storage?.Resources.Items.ToList(), New List(Of Resource))
            End Get
        End Property

        Private Sub ShowResources()
            EditValue = String.Join(", ", ResourceIds.Select(Function(id) If(Resources.FirstOrDefault(Function(r) Equals(r.Id, id)), Resource.Empty).Caption))
        End Sub

        Protected Overrides Sub FillPopup(window As Form)
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .IntegralHeight = False}
            For Each r As Resource In Resources
                list.Items.Add(r, ResourceIds.Contains(r.Id))
            Next
            AddHandler list.ItemCheck, Sub(s, e)
                                           Dim ids As List(Of Object) = Enumerable.Range(0, list.Items.Count).
                                               Where(Function(i) If(i = e.Index, e.NewValue = CheckState.Checked, list.GetItemChecked(i))).
                                               Select(Function(i) DirectCast(list.Items(i), Resource).Id).ToList()
                                           If ids.Count = 0 Then ids.Add(EmptyResource.Value)
                                           ResourceIds.Reset(ids)
                                       End Sub
            window.Size = New Size(Width, list.ItemHeight * Math.Max(1, Math.Min(list.Items.Count, 10)) + 8)
            window.Controls.Add(list)
        End Sub
    End Class

End Namespace
