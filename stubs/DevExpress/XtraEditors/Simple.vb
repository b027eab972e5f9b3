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
    ''' A push button; its DialogResult closes a modal dialog with that result, unless its Click
    ''' handlers give the dialog a result of their own.
    ''' </summary>
    Public Class SimpleButton
        Inherits Button

        ''' <summary>
        ''' Mono workaround: Mono's Button hands its result to the form before the Click handlers
        ''' run, and Mono's Form closes a modal dialog as soon as it gets a result, so a handler's
        ''' later Abort (which FormClosing cancels) can no longer keep it open. Here the handlers
        ''' run first and the button's result goes to the form only when no handler gave it one,
        ''' which ends as on .NET, where a handler's result replaces the button's before the
        ''' dialog closes.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            Dim result = DialogResult
            Dim form = FindForm()
            If result = Windows.Forms.DialogResult.None OrElse form Is Nothing Then
                MyBase.OnClick(e)
                Return
            End If
            Dim answered = False
            Dim onClosing As FormClosingEventHandler = Sub(sender, args) answered = True
            AddHandler form.FormClosing, onClosing
            DialogResult = Windows.Forms.DialogResult.None
            Try
                MyBase.OnClick(e)
            Finally
                DialogResult = result
                RemoveHandler form.FormClosing, onClosing
            End Try
            If Not answered Then form.DialogResult = result
        End Sub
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
