' Stands in for DevExpress: the editor buttons, enums and event data of DevExpress.XtraEditors.Controls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>
    ''' Only two of the predefined button kinds exist here; DevExpress defines many more.
    ''' </summary>
    Public Enum ButtonPredefines
        Ellipsis
        Combo
    End Enum

    Public Enum EditValueChangedFiringMode
        [Default]
        Buffered
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    Public Class EditorButton
        Public Sub New(Optional kind As ButtonPredefines = ButtonPredefines.Ellipsis)
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Kind As ButtonPredefines
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)

        Public Sub AddRange(buttons As EditorButton())
            For Each b As EditorButton In buttons
                Add(b)
            Next
        End Sub
    End Class

    Public Class LookUpColumnInfo
        Public Sub New(fieldName As String)
            Me.FieldName = fieldName
        End Sub

        Public ReadOnly Property FieldName As String
    End Class

    ''' <summary>
    ''' Data of EditValueChanging: setting Cancel keeps OldValue in the editor.
    ''' </summary>
    Public Class ChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub

        Public ReadOnly Property OldValue As Object
        ''' <summary>
        ''' NewValue is read-only here, while DevExpress lets a handler set it.
        ''' </summary>
        Public ReadOnly Property NewValue As Object
    End Class

    Public Class ClosedEventArgs
        Inherits EventArgs
    End Class

End Namespace
