' Stands in for DevExpress: the appointment form controller of DevExpress.XtraScheduler.UI.
Namespace DevExpress.XtraScheduler.UI

    ''' <summary>
    ''' Edits a copy of an appointment for a form. ApplyChanges copies the edit into the source
    ''' appointment (custom fields through ApplyCustomFieldsValues) and adds the source to the
    ''' storage when it is new. Setting Start, StartDate or StartTime keeps the duration.
    ''' </summary>
    Public Class AppointmentFormController
        Private ReadOnly _control As SchedulerControl

        Public Sub New(control As SchedulerControl, apt As Appointment)
            _control = control
            SourceAppointment = apt
            EditedAppointmentCopy = apt.Clone()
        End Sub

        Public ReadOnly Property SourceAppointment As Appointment
        Public ReadOnly Property EditedAppointmentCopy As Appointment

        Public Property Subject As String
            Get
                Return EditedAppointmentCopy.Subject
            End Get
            Set(value As String)
                EditedAppointmentCopy.Subject = value
            End Set
        End Property

        Public ReadOnly Property LabelId As Integer
            Get
                Return EditedAppointmentCopy.LabelId
            End Get
        End Property

        Public Property StatusId As Integer
            Get
                Return EditedAppointmentCopy.StatusId
            End Get
            Set(value As Integer)
                EditedAppointmentCopy.StatusId = value
            End Set
        End Property

        Public Property Start As Date
            Get
                Return EditedAppointmentCopy.Start
            End Get
            Set(value As Date)
                Dim duration As TimeSpan = EditedAppointmentCopy.End - EditedAppointmentCopy.Start
                EditedAppointmentCopy.Start = value
                EditedAppointmentCopy.End = value + duration
            End Set
        End Property

        Public Property [End] As Date
            Get
                Return EditedAppointmentCopy.End
            End Get
            Set(value As Date)
                EditedAppointmentCopy.End = value
            End Set
        End Property

        Public Property StartDate As Date
            Get
                Return Start.Date
            End Get
            Set(value As Date)
                Start = value.Date + Start.TimeOfDay
            End Set
        End Property

        Public Property StartTime As TimeSpan
            Get
                Return Start.TimeOfDay
            End Get
            Set(value As TimeSpan)
                Start = Start.Date + value
            End Set
        End Property

        Public ReadOnly Property EndTime As TimeSpan
            Get
                Return [End].TimeOfDay
            End Get
        End Property

        Public ReadOnly Property ResourceIds As ResourceIdCollection
            Get
                Return EditedAppointmentCopy.ResourceIds
            End Get
        End Property

        ''' <summary>
        ''' Sets LabelId to the label's index in the storage's labels.
        ''' </summary>
        Public Sub SetLabel(label As AppointmentLabel)
            EditedAppointmentCopy.LabelId = _control.Storage.Appointments.Labels.IndexOf(label)
        End Sub

        ''' <summary>
        ''' True when the edited copy, where it now is, leaves no conflict after AllowAppointmentConflicts.
        ''' </summary>
        Public Function IsConflictResolved() As Boolean
            Return _control.ConflictsResolved(SourceAppointment, EditedAppointmentCopy)
        End Function

        ''' <summary>
        ''' True when a standard field of the copy differs from the source; custom fields are not compared.
        ''' </summary>
        Public Overridable Function IsAppointmentChanged() As Boolean
            Dim copy As Appointment = EditedAppointmentCopy, source As Appointment = SourceAppointment
            Return copy.Subject <> source.Subject OrElse copy.Start <> source.Start OrElse copy.End <> source.End OrElse
                copy.LabelId <> source.LabelId OrElse copy.StatusId <> source.StatusId OrElse copy.AllDay <> source.AllDay OrElse
                Not copy.ResourceIds.SequenceEqual(source.ResourceIds)
        End Function

        ''' <summary>
        ''' ApplyChanges calls it after the standard fields; an override copies the custom fields.
        ''' </summary>
        Protected Overridable Sub ApplyCustomFieldsValues()
        End Sub

        Public Sub ApplyChanges()
            SourceAppointment.Assign(EditedAppointmentCopy, False)
            ApplyCustomFieldsValues()
            If SourceAppointment.Owner Is Nothing Then _control.Storage.Appointments.Add(SourceAppointment)
        End Sub

        Public Sub DeleteAppointment()
            SourceAppointment.Delete()
        End Sub

    End Class

End Namespace
