' Stands in for DevExpress: the scheduler storage of DevExpress.XtraScheduler, bound to its data sources.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.XtraScheduler.Native

Namespace DevExpress.XtraScheduler

    ''' <summary>
    ''' Holds the appointments and resources built from the rows of their data sources. Setting a
    ''' data source, a list change it reports, or RefreshData reloads them; between BeginUpdate and
    ''' EndUpdate the reload waits for EndUpdate.
    ''' </summary>
    Public Class SchedulerStorage
        Inherits Component
        Implements ISupportInitialize

        Private _updates As Integer
        Private ReadOnly _pending As New List(Of PersistentObjectStorage)

        Public Event AppointmentDeleting As EventHandler(Of PersistentObjectCancelEventArgs)
        Public Event FilterAppointment As EventHandler(Of PersistentObjectCancelEventArgs)
        Public Event FilterResource As EventHandler(Of PersistentObjectCancelEventArgs)
        Public Event ResourceCollectionLoaded As EventHandler

        ''' <summary>
        ''' Raised after any change of what the storage holds, for the controls that show it.
        ''' </summary>
        Friend Event Changed As EventHandler

        Public Sub New(container As IContainer)
            container.Add(Me)
            Appointments = New AppointmentStorage(Me)
            Resources = New ResourceStorage(Me)
        End Sub

        Public ReadOnly Property Appointments As AppointmentStorage
        Public ReadOnly Property Resources As ResourceStorage

        Public Sub BeginUpdate()
            _updates += 1
        End Sub

        Public Sub EndUpdate()
            If _updates > 0 Then _updates -= 1
            If _updates > 0 Then Return
            Dim pending As List(Of PersistentObjectStorage) = _pending.ToList()
            _pending.Clear()
            pending.ForEach(AddressOf Reload)
        End Sub

        Public Sub RefreshData()
            Reload(Resources)
            Reload(Appointments)
        End Sub

        Friend Sub Reload(part As PersistentObjectStorage)
            If _updates > 0 Then
                If Not _pending.Contains(part) Then _pending.Add(part)
                Return
            End If
            part.Load()
            If part Is Resources Then RaiseEvent ResourceCollectionLoaded(Me, EventArgs.Empty)
            For Each o As PersistentObject In part.Objects
                Keeps(o)
            Next
            OnChanged()
        End Sub

        ''' <summary>
        ''' Raises FilterResource or FilterAppointment for the object; False when a handler cancels.
        ''' </summary>
        Friend Function Keeps(o As PersistentObject) As Boolean
            Dim e As New PersistentObjectCancelEventArgs(o)
            If TypeOf o Is Resource Then RaiseEvent FilterResource(Me, e) Else RaiseEvent FilterAppointment(Me, e)
            Return Not e.Cancel
        End Function

        Friend Function AllowsDelete(apt As Appointment) As Boolean
            Dim e As New PersistentObjectCancelEventArgs(apt)
            RaiseEvent AppointmentDeleting(Me, e)
            Return Not e.Cancel
        End Function

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub
    End Class

    ''' <summary>
    ''' A storage part bound to a data source (a list, or a BindingSource): it reads and writes the
    ''' rows' members by name, ignoring case, and reloads when the list reports a change.
    ''' </summary>
    Public MustInherit Class PersistentObjectStorage
        Friend ReadOnly Storage As SchedulerStorage
        Private _dataSource As Object
        Private _writing As Boolean

        Friend Sub New(storage As SchedulerStorage)
            Me.Storage = storage
        End Sub

        ''' <summary>
        ''' False keeps the objects as they are when the data source reports a change.
        ''' </summary>
        Public Property AutoReload As Boolean = True

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                Dim watched As IBindingList = TryCast(List, IBindingList)
                If watched IsNot Nothing Then RemoveHandler watched.ListChanged, AddressOf List_ListChanged
                _dataSource = value
                watched = TryCast(List, IBindingList)
                If watched IsNot Nothing Then AddHandler watched.ListChanged, AddressOf List_ListChanged
                Storage.Reload(Me)
            End Set
        End Property

        Friend ReadOnly Property List As IList
            Get
                Return If(_dataSource Is Nothing, Nothing, TryCast(ListBindingHelper.GetList(_dataSource), IList))
            End Get
        End Property

        Friend ReadOnly Property Rows As List(Of Object)
            Get
                Return If(List Is Nothing, New List(Of Object), List.Cast(Of Object)().ToList())
            End Get
        End Property

        Friend MustOverride ReadOnly Property Objects As IEnumerable(Of PersistentObject)

        Friend MustOverride Sub Load()

        Friend Shared Function GetMember(row As Object, name As String) As Object
            Dim p As PropertyDescriptor = Find(row, name)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function

        ''' <summary>
        ''' Writes the value, converted to the member's type, unless the member already holds it.
        ''' </summary>
        Friend Sub SetMember(row As Object, name As String, value As Object)
            Dim p As PropertyDescriptor = Find(row, name)
            If p Is Nothing Then Return
            Dim type As Type = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            If value Is Nothing AndAlso type.IsValueType AndAlso type Is p.PropertyType Then
                value = Activator.CreateInstance(type)
            ElseIf value IsNot Nothing AndAlso Not type.IsInstanceOfType(value) Then
                value = Convert.ChangeType(value, type)
            End If
            If Not Equals(p.GetValue(row), value) Then Quietly(Sub() p.SetValue(row, value))
        End Sub

        ''' <summary>
        ''' Runs a change of the list or its rows without reloading on the changes it reports.
        ''' </summary>
        Friend Sub Quietly(change As Action)
            Dim was As Boolean = _writing
            _writing = True
            Try
                change()
            Finally
                _writing = was
            End Try
        End Sub

        Private Shared Function Find(row As Object, name As String) As PropertyDescriptor
            If row Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Return TypeDescriptor.GetProperties(row).Find(name, True)
        End Function

        Private Sub List_ListChanged(sender As Object, e As ListChangedEventArgs)
            If AutoReload AndAlso Not _writing Then Storage.Reload(Me)
        End Sub
    End Class

    ''' <summary>
    ''' The appointments: one for each row of DataSource, read through Mappings and
    ''' CustomFieldMappings. Label and Status map text or number members to LabelId and StatusId.
    ''' With ResourceSharing the resource member holds the ids as text, e.g.
    ''' &lt;ResourceIds&gt;&lt;ResourceId Type="System.Int32" Value="12" /&gt;&lt;/ResourceIds&gt;.
    ''' </summary>
    Public Class AppointmentStorage
        Inherits PersistentObjectStorage

        Private Const IdPattern As String = "<ResourceId Type=""([^""]*)"" Value=""([^""]*)"" />"
        Friend ReadOnly Items As New List(Of Appointment)

        Friend Sub New(storage As SchedulerStorage)
            MyBase.New(storage)
        End Sub

        Public Property ResourceSharing As Boolean
        Public ReadOnly Property Mappings As New AppointmentMappingInfo
        Public ReadOnly Property CustomFieldMappings As New AppointmentCustomFieldMappingCollection
        Public ReadOnly Property Labels As New AppointmentLabelCollection
        Public ReadOnly Property Statuses As New AppointmentStatusCollection

        Friend Overrides ReadOnly Property Objects As IEnumerable(Of PersistentObject)
            Get
                Return Items
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the appointments from the rows; a row already loaded keeps its Appointment.
        ''' </summary>
        Friend Overrides Sub Load()
            Dim old As List(Of Appointment) = Items.ToList()
            Items.Clear()
            For Each row As Object In Rows
                Dim apt As Appointment = old.FirstOrDefault(Function(a) a.Row Is row)
                If apt Is Nothing Then apt = New Appointment With {.Row = row}
                old.Remove(apt)
                Read(apt)
                Items.Add(apt)
            Next
            For Each gone As Appointment In old
                gone.Owner = Nothing
                gone.Row = Nothing
            Next
        End Sub

        Private Sub Read(apt As Appointment)
            Dim row As Object = apt.Row
            apt.Owner = Nothing
            apt.Start = CDate(If(GetMember(row, Mappings.Start), Date.MinValue))
            apt.End = CDate(If(GetMember(row, Mappings.End), Date.MinValue))
            apt.Subject = CStr(GetMember(row, Mappings.Subject))
            apt.LabelId = ToInteger(GetMember(row, Mappings.Label))
            apt.StatusId = ToInteger(GetMember(row, Mappings.Status))
            apt.ResourceIds.Reset(ParseResourceIds(GetMember(row, Mappings.ResourceId)))
            For Each m As AppointmentCustomFieldMapping In CustomFieldMappings
                apt.CustomFields(m.Name) = GetMember(row, m.Member)
            Next
            apt.Owner = Me
        End Sub

        ''' <summary>
        ''' Writes the appointment's values into its row.
        ''' </summary>
        Friend Sub Save(apt As Appointment)
            Dim row As Object = apt.Row
            SetMember(row, Mappings.Start, apt.Start)
            SetMember(row, Mappings.End, apt.End)
            SetMember(row, Mappings.Subject, apt.Subject)
            SetMember(row, Mappings.Label, apt.LabelId)
            SetMember(row, Mappings.Status, apt.StatusId)
            SetMember(row, Mappings.ResourceId, FormatResourceIds(apt.ResourceIds))
            For Each m As AppointmentCustomFieldMapping In CustomFieldMappings
                SetMember(row, m.Member, apt.CustomFields(m.Name))
            Next
            Storage.OnChanged()
        End Sub

        ''' <summary>
        ''' Adds a row for the appointment through the data source's AddNew, so that its AddingNew
        ''' handlers supply the row, and fills the row from the appointment.
        ''' </summary>
        Friend Sub Add(apt As Appointment)
            Dim rows As IBindingList = DirectCast(List, IBindingList)
            Quietly(Sub()
                        apt.Row = rows.AddNew()
                        apt.Owner = Me
                        Items.Add(apt)
                        Save(apt)
                        TryCast(rows, ICancelAddNew)?.EndNew(rows.IndexOf(apt.Row))
                    End Sub)
        End Sub

        Friend Sub Remove(apt As Appointment)
            If Not Storage.AllowsDelete(apt) Then Return
            Quietly(Sub() List.Remove(apt.Row))
            Items.Remove(apt)
            apt.Owner = Nothing
            Storage.OnChanged()
        End Sub

        Private Shared Function ToInteger(value As Object) As Integer
            Dim result As Integer
            Integer.TryParse(Convert.ToString(value), result)
            Return result
        End Function

        Private Function ParseResourceIds(value As Object) As List(Of Object)
            Dim ids As New List(Of Object)
            If ResourceSharing Then
                For Each m As Match In Regex.Matches(Convert.ToString(value), IdPattern)
                    ids.Add(Convert.ChangeType(m.Groups(2).Value, Type.GetType(m.Groups(1).Value)))
                Next
            ElseIf Convert.ToString(value) <> "" Then
                ids.Add(value)
            End If
            If ids.Count = 0 Then ids.Add(EmptyResource.Value)
            Return ids
        End Function

        Private Function FormatResourceIds(ids As ResourceIdCollection) As Object
            Dim real As List(Of Object) = ids.Where(Function(id) Not TypeOf id Is EmptyResource).ToList()
            If Not ResourceSharing Then Return real.FirstOrDefault()
            If real.Count = 0 Then Return ""
            Return "<ResourceIds>" & String.Concat(real.Select(Function(id) String.Format("<ResourceId Type=""{0}"" Value=""{1}"" />", id.GetType().FullName, id))) & "</ResourceIds>"
        End Function
    End Class

    ''' <summary>
    ''' The resources: one for each row of DataSource, read through Mappings.
    ''' </summary>
    Public Class ResourceStorage
        Inherits PersistentObjectStorage

        Friend Sub New(storage As SchedulerStorage)
            MyBase.New(storage)
        End Sub

        Public ReadOnly Property Mappings As New ResourceMappingInfo
        Public ReadOnly Property Items As New ResourceCollection

        Friend Overrides ReadOnly Property Objects As IEnumerable(Of PersistentObject)
            Get
                Return Items
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the resources from the rows; a row already loaded keeps its Resource and Visible.
        ''' </summary>
        Friend Overrides Sub Load()
            Dim old As List(Of Resource) = Items.ToList()
            Items.Clear()
            For Each row As Object In Rows
                Dim r As Resource = If(old.FirstOrDefault(Function(x) x.Row Is row), New Resource With {.Row = row, .Owner = Me})
                r.Id = GetMember(row, Mappings.Id)
                r.Caption = Convert.ToString(GetMember(row, Mappings.Caption))
                Items.Add(r)
            Next
        End Sub
    End Class

    Public Class AppointmentMappingInfo
        Public Property ResourceId As String
        Public Property Start As String
        Public Property [End] As String
        Public Property Subject As String
        Public Property Label As String
        Public Property Status As String
    End Class

    Public Class ResourceMappingInfo
        Public Property Id As String
        Public Property Caption As String
    End Class

    ''' <summary>
    ''' Ties an appointment's custom field name to a member of its row.
    ''' </summary>
    Public Class AppointmentCustomFieldMapping
        Public Sub New(name As String, member As String)
            Me.Name = name
            Me.Member = member
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Member As String
    End Class

    Public Class AppointmentCustomFieldMappingCollection
        Inherits Collection(Of AppointmentCustomFieldMapping)
    End Class

End Namespace
