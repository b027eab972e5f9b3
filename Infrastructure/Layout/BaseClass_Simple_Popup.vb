Namespace Layout

    ''' <summary>
    ''' Base of the program's small dialogs: a status line along the bottom for the current
    ''' message, and the modified-by labels. Each dialog brings its own buttons.
    ''' </summary>
    Public Class BaseClass_Simple_Popup
        Inherits Form

        Protected lblBaseStatus As New Label With {.Dock = DockStyle.Bottom, .ForeColor = System.Drawing.Color.Red}
        Protected lblModifiedUser As New Label
        Protected lblModifiedDate As New Label

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {lblBaseStatus, lblModifiedUser, lblModifiedDate})
        End Sub

    End Class

End Namespace
