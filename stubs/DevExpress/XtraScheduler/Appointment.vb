' Stands in for DevExpress: the appointments, resources and their collections of DevExpress.XtraScheduler.
Imports System.Collections.ObjectModel
Imports DevExpress.XtraScheduler.Native

Namespace DevExpress.XtraScheduler

    ''' <summary>
    ''' An object a storage builds from one row of its data source.
    ''' </summary>
    Public MustInherit Class PersistentObject
        Friend Row As Object

        ''' <summary>
        ''' The data source row this object was built from; Nothing for an object not in a storage.
        ''' </summary>
        Public Function GetSourceObject(storage As SchedulerStorage) As Object
            Return Row
        End Function
    End Class

    ''' <summary>
    ''' An appointment. While it is in a storage, every change is written back to its row through
    ''' the storage's mappings.
    ''' </summary>
    Public Class Appointment
        Inherits PersistentObject

        Friend Owner As AppointmentStorage
        Private _start As Date
        Private _end As Date
        Private _subject As String
        Private _labelId As Integer
        Private _statusId As Integer

        Friend Sub New()
            ResourceIds = New ResourceIdCollection With {.Changed = AddressOf Save}
            ResourceIds.Add(EmptyResource.Value)
            CustomFields = New CustomFieldCollection With {.Changed = AddressOf Save}
        End Sub

        Public ReadOnly Property ResourceIds As ResourceIdCollection
        Public ReadOnly Property CustomFields As CustomFieldCollection
        Public Property AllDay As Boolean

        Public Property Start As Date
            Get
                Return _start
            End Get
            Set(value As Date)
                _start = value
                Save()
            End Set
        End Property

        Public Property [End] As Date
            Get
                Return _end
            End Get
            Set(value As Date)
                _end = value
                Save()
            End Set
        End Property

        Public Property Subject As String
            Get
                Return _subject
            End Get
            Set(value As String)
                _subject = value
                Save()
            End Set
        End Property

        Public Property LabelId As Integer
            Get
                Return _labelId
            End Get
            Set(value As Integer)
                _labelId = value
                Save()
            End Set
        End Property

        Public Property StatusId As Integer
            Get
                Return _statusId
            End Get
            Set(value As Integer)
                _statusId = value
                Save()
            End Set
        End Property

        ''' <summary>
        ''' The first resource id; an EmptyResource when the appointment has no resource.
        ''' </summary>
        Public Property ResourceId As Object
            Get
                Return If(ResourceIds.Count = 0, EmptyResource.Value, ResourceIds(0))
            End Get
            Set(value As Object)
                ResourceIds.Reset({value})
            End Set
        End Property

        ''' <summary>
        ''' Removes the appointment from its storage, unless an AppointmentDeleting handler cancels.
        ''' </summary>
        Public Sub Delete()
            Owner?.Remove(Me)
        End Sub

        Friend Function Clone() As Appointment
            Dim copy As New Appointment
            copy.Assign(Me, True)
            Return copy
        End Function

        Friend Sub Assign(source As Appointment, withCustomFields As Boolean)
            Start = source.Start
            [End] = source.End
            Subject = source.Subject
            LabelId = source.LabelId
            StatusId = source.StatusId
            AllDay = source.AllDay
            If Not ResourceIds.SequenceEqual(source.ResourceIds) Then ResourceIds.Reset(source.ResourceIds)
            If withCustomFields Then
                For Each name As String In source.CustomFields.Names
                    CustomFields(name) = source.CustomFields(name)
                Next
            End If
        End Sub

        Private Sub Save()
            Owner?.Save(Me)
        End Sub
    End Class

    ''' <summary>
    ''' A resource: one column of the scheduler while it is Visible and kept by FilterResource.
    ''' </summary>
    Public Class Resource
        Inherits PersistentObject

        ''' <summary>
        ''' The resource of a selection in no resource's column.
        ''' </summary>
        Friend Shared ReadOnly Empty As New Resource With {.Id = EmptyResource.Value, .Caption = "(Any)"}
        Friend Owner As ResourceStorage
        Private _visible As Boolean = True

        Friend Sub New()
        End Sub

        Public Property Id As Object
        Public Property Caption As String
        Public Property Color As Color

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Owner?.Storage.OnChanged()
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Caption
        End Function
    End Class

    ''' <summary>
    ''' The ids of an appointment's resources; it holds a single EmptyResource when there are none.
    ''' </summary>
    Public Class ResourceIdCollection
        Inherits Collection(Of Object)

        Friend Changed As Action

        Public Sub AddRange(ids As ResourceIdCollection)
            For Each id As Object In ids.ToList()
                Items.Add(id)
            Next
            Changed?.Invoke()
        End Sub

        ''' <summary>
        ''' Replaces all ids at once, so that no one sees the collection half changed.
        ''' </summary>
        Friend Sub Reset(ids As IEnumerable(Of Object))
            Dim copy As List(Of Object) = ids.ToList()
            Items.Clear()
            copy.ForEach(AddressOf Items.Add)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Object)
            MyBase.SetItem(index, item)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changed?.Invoke()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed?.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' Named values of an appointment; the storage's CustomFieldMappings tie names to row members.
    ''' A name never set reads as Nothing.
    ''' </summary>
    Public Class CustomFieldCollection
        Private ReadOnly _values As New Dictionary(Of String, Object)
        Friend Changed As Action

        Default Public Property Item(name As String) As Object
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(name, value)
                Return value
            End Get
            Set(value As Object)
                _values(name) = value
                Changed?.Invoke()
            End Set
        End Property

        Friend ReadOnly Property Names As List(Of String)
            Get
                Return _values.Keys.ToList()
            End Get
        End Property
    End Class

    Public Class AppointmentBaseCollection
        Inherits List(Of Appointment)
    End Class

    Public Class ResourceCollection
        Inherits List(Of Resource)
    End Class

    Public Class AppointmentLabel
        Friend Sub New(color As Color, displayName As String, menuCaption As String)
            Me.Color = color
            Me.DisplayName = displayName
            Me.MenuCaption = menuCaption
        End Sub

        Public ReadOnly Property Color As Color
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property MenuCaption As String
    End Class

    ''' <summary>
    ''' The labels an appointment's LabelId indexes.
    ''' </summary>
    Public Class AppointmentLabelCollection
        Inherits Collection(Of AppointmentLabel)

        Public Overloads Sub Add(color As Color, displayName As String, menuCaption As String)
            Add(New AppointmentLabel(color, displayName, menuCaption))
        End Sub
    End Class

    ''' <summary>
    ''' The statuses an appointment's StatusId indexes; a StatusId need not have one.
    ''' </summary>
    Public Class AppointmentStatusCollection
        Inherits AppointmentLabelCollection
    End Class

End Namespace

Namespace DevExpress.XtraScheduler.Native

    ''' <summary>
    ''' The resource id of an appointment or selection that has no resource.
    ''' </summary>
    Public NotInheritable Class EmptyResource
        Friend Shared ReadOnly Value As New EmptyResource

        Private Sub New()
        End Sub
    End Class

End Namespace
