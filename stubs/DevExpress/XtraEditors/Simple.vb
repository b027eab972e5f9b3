' Stands in for DevExpress: the form, button, label and panel of DevExpress.XtraEditors.
Imports System.ComponentModel
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    ''' <summary>
    ''' A push button; as any Button, its DialogResult closes a modal dialog with that result.
    ''' </summary>
    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class LabelControl
        Inherits Label
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
