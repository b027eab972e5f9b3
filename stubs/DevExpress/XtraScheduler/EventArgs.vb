' Stands in for DevExpress: the event data and the popup menu of DevExpress.XtraScheduler.
Imports System.ComponentModel
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraScheduler.Drawing

Namespace DevExpress.XtraScheduler

    Public Class PersistentObjectCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(o As PersistentObject)
            [Object] = o
        End Sub

        Public ReadOnly Property [Object] As PersistentObject
    End Class

    Public Class AppointmentEventArgs
        Inherits EventArgs

        Public Sub New(apt As Appointment)
            Appointment = apt
        End Sub

        Public ReadOnly Property Appointment As Appointment
    End Class

    ''' <summary>
    ''' Asks whether an operation on Appointment may go ahead; it does unless a handler clears Allow.
    ''' </summary>
    Public Class AppointmentOperationEventArgs
        Inherits AppointmentEventArgs

        Public Sub New(apt As Appointment)
            MyBase.New(apt)
        End Sub

        Public Property Allow As Boolean = True
    End Class

    ''' <summary>
    ''' The appointments of AppointmentClone's resources that overlap it. The change goes ahead when
    ''' the handlers leave Allow set and Conflicts empty.
    ''' </summary>
    Public Class AppointmentConflictEventArgs
        Inherits AppointmentOperationEventArgs

        Public Sub New(apt As Appointment, clone As Appointment, conflicts As AppointmentBaseCollection)
            MyBase.New(apt)
            AppointmentClone = clone
            Me.Conflicts = conflicts
        End Sub

        Public ReadOnly Property AppointmentClone As Appointment
        Public ReadOnly Property Conflicts As AppointmentBaseCollection
    End Class

    ''' <summary>
    ''' A move or copy of SourceAppointment to where EditedAppointment is; it goes ahead unless a
    ''' handler clears Allow.
    ''' </summary>
    Public Class AppointmentDragEventArgs
        Inherits EventArgs

        Public Sub New(source As Appointment, edited As Appointment)
            SourceAppointment = source
            EditedAppointment = edited
        End Sub

        Public ReadOnly Property SourceAppointment As Appointment
        Public ReadOnly Property EditedAppointment As Appointment
        Public Property Allow As Boolean = True
        Public Property Handled As Boolean
    End Class

    ''' <summary>
    ''' A resize of SourceAppointment to EditedAppointment's end; it goes ahead unless a handler
    ''' clears Allow.
    ''' </summary>
    Public Class AppointmentResizeEventArgs
        Inherits EventArgs

        Public Sub New(source As Appointment, edited As Appointment)
            SourceAppointment = source
            EditedAppointment = edited
        End Sub

        Public ReadOnly Property SourceAppointment As Appointment
        Public ReadOnly Property EditedAppointment As Appointment
        Public Property Allow As Boolean = True
        Public Property Handled As Boolean
    End Class

    ''' <summary>
    ''' Raised before the appointment form opens; a handler that shows its own form sets Handled.
    ''' </summary>
    Public Class AppointmentFormEventArgs
        Inherits AppointmentEventArgs

        Public Sub New(apt As Appointment)
            MyBase.New(apt)
        End Sub

        Public Property DialogResult As DialogResult
        Public Property Handled As Boolean
    End Class

    Public Class AppointmentViewInfoCustomizingEventArgs
        Inherits EventArgs

        Public Sub New(viewInfo As AppointmentViewInfo)
            Me.ViewInfo = viewInfo
        End Sub

        Public ReadOnly Property ViewInfo As AppointmentViewInfo
    End Class

    Public Class PreparePopupMenuEventArgs
        Inherits EventArgs

        Public Sub New(menu As SchedulerPopupMenu)
            Me.Menu = menu
        End Sub

        Public ReadOnly Property Menu As SchedulerPopupMenu
    End Class

    ''' <summary>
    ''' The scheduler's right-click menu. Its own items carry their SchedulerMenuItemId in Tag.
    ''' </summary>
    Public Class SchedulerPopupMenu
        Inherits DXSubMenuItem

        Friend Sub New(id As SchedulerMenuItemId)
            Me.Id = id
        End Sub

        Public ReadOnly Property Id As SchedulerMenuItemId

        Public Sub RemoveMenuItem(id As SchedulerMenuItemId)
            Dim item As DXMenuItem = Items.FirstOrDefault(Function(i) Equals(i.Tag, id))
            If item IsNot Nothing Then Items.Remove(item)
        End Sub

        ''' <summary>
        ''' The menu's items are never disabled, so there is nothing to change.
        ''' </summary>
        Public Sub EnableMenuItem(id As SchedulerMenuItemId)
        End Sub

        Friend Sub Add(id As SchedulerMenuItemId, caption As String, click As Action)
            Items.Add(New DXMenuItem(caption, Sub(s, e) click()) With {.Tag = id})
        End Sub
    End Class

End Namespace
