Imports System.ComponentModel

Namespace Control

    ''' <summary>
    ''' Holds the input settings the screens give their controls (required, never resize, value
    ''' type, integer length, negatives, toggle) until CleanUp lets the controls go.
    ''' </summary>
    Public Class WICExtender
        Inherits Component

        Private ReadOnly _settings As New Dictionary(Of System.Windows.Forms.Control, Dictionary(Of String, Object))

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Private Sub Store(target As System.Windows.Forms.Control, name As String, value As Object)
            If Not _settings.ContainsKey(target) Then _settings(target) = New Dictionary(Of String, Object)
            _settings(target)(name) = value
        End Sub

        Public Sub SetNeverResize(target As System.Windows.Forms.Control, value As Boolean)
            Store(target, "NeverResize", value)
        End Sub

        Public Sub SetRequired(target As System.Windows.Forms.Control, value As Boolean)
            Store(target, "Required", value)
        End Sub

        Public Sub SetCanBeNegative(target As System.Windows.Forms.Control, value As Boolean)
            Store(target, "CanBeNegative", value)
        End Sub

        Public Sub SetIntegerLength(target As System.Windows.Forms.Control, value As Byte)
            Store(target, "IntegerLength", value)
        End Sub

        Public Sub SetValueType(target As System.Windows.Forms.Control, value As AcceptedType)
            Store(target, "ValueType", value)
        End Sub

        Public Sub SetToggle(target As System.Windows.Forms.Control, value As Boolean)
            Store(target, "Toggle", value)
        End Sub

        Public Sub CleanUp()
            _settings.Clear()
        End Sub

    End Class

End Namespace
