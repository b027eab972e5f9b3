Imports Microsoft.VisualBasic
#Region "Imports"
Imports DevExpress.XtraScheduler
Imports System.Windows.Forms
Imports DevExpress.XtraScheduler.UI
#End Region ' Imports

' Our custom appointment form controller with AppointmentSlot
' custom field editor.
Public Class AppointmentSlotFormController
  Inherits AppointmentFormController

  Public Sub New(ByVal control As SchedulerControl, ByVal apt As Appointment)
    MyBase.New(control, apt)
  End Sub

#Region "AllowOverbooks custom field"
  ' Controller proxy property for easy appointment custom field access.
  Public Property AllowOverbooks() As Boolean
    Get
      ' Getters and setters act on the edited copy, so the source appointment is untouched until
      ' ApplyCustomFieldsValues runs. A missing field reads as False here.
      Return CBool(EditedAppointmentCopy.CustomFields("AllowOverbooks"))
    End Get
    Set(ByVal value As Boolean)
      EditedAppointmentCopy.CustomFields("AllowOverbooks") = value
    End Set
  End Property
  Private Property SourceAllowOverbooks() As Boolean
    Get
      Return CBool(SourceAppointment.CustomFields("AllowOverbooks"))
    End Get
    Set(ByVal value As Boolean)
      SourceAppointment.CustomFields("AllowOverbooks") = value
    End Set
  End Property
#End Region ' AllowOverbooks custom field

#Region "WICAppointmentTypeCd custom field"
  ' Controller proxy property for easy appointment custom field access.
  Public Property WICAppointmentTypeCd() As String
    Get
      Return CStr(EditedAppointmentCopy.CustomFields("WICAppointmentTypeCd"))
    End Get
    Set(ByVal value As String)
      EditedAppointmentCopy.CustomFields("WICAppointmentTypeCd") = value
    End Set
  End Property
  Private Property SourceWICAppointmentTypeCd() As String
    Get
      Return CStr(SourceAppointment.CustomFields("WICAppointmentTypeCd"))
    End Get
    Set(ByVal value As String)
      SourceAppointment.CustomFields("WICAppointmentTypeCd") = value
    End Set
  End Property
#End Region ' WICAppointmentTypeCd custom field

  ' Determines whether an appointment is changed.
  Public Overloads Overrides Function IsAppointmentChanged() As Boolean

    ' The base check covers the standard appointment fields only. The two custom fields are
    ' compared below.
    If MyBase.IsAppointmentChanged() Then
      Return True
    End If
    ' In Visual Basic, Nothing and an empty string compare as equal. A type code going from
    ' Nothing to empty is therefore not a change.
    Return Not (SourceAllowOverbooks = AllowOverbooks) Or _
      SourceWICAppointmentTypeCd <> WICAppointmentTypeCd
  End Function

  ' This method is called when the changed controller's properties should be applied
  ' to the source appointment (when the form's OK button is pressed).
  Protected Overrides Sub ApplyCustomFieldsValues()
    ' Copies both custom fields from the edited copy back to the source when OK is pressed.
    Me.SourceAllowOverbooks = AllowOverbooks
    Me.SourceWICAppointmentTypeCd = WICAppointmentTypeCd
  End Sub
End Class
