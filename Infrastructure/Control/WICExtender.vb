Imports System.ComponentModel

Namespace Control

    ''' <summary>
    ''' Takes the input settings the screens give their controls (required, never resize, value
    ''' type, integer length, negatives, toggle); the screens read none of them back.
    ''' </summary>
    Public Class WICExtender
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetNeverResize(target As System.Windows.Forms.Control, value As Boolean)
        End Sub

        Public Sub SetRequired(target As System.Windows.Forms.Control, value As Boolean)
        End Sub

        Public Sub SetCanBeNegative(target As System.Windows.Forms.Control, value As Boolean)
        End Sub

        Public Sub SetIntegerLength(target As System.Windows.Forms.Control, value As Byte)
        End Sub

        Public Sub SetValueType(target As System.Windows.Forms.Control, value As AcceptedType)
        End Sub

        Public Sub SetToggle(target As System.Windows.Forms.Control, value As Boolean)
        End Sub

        Public Sub CleanUp()
        End Sub

    End Class

End Namespace
