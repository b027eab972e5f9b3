Namespace Layout

    ''' <summary>
    ''' Base of the program's screens: a header text, an off-screen focus box, the modified-by
    ''' labels, and a switch that makes the screen's editable controls read-only.
    ''' </summary>
    Public Class BaseClass_Form
        Inherits Form

        ''' <summary>
        ''' Takes the focus, so that the edit in progress is pushed into its binding.
        ''' </summary>
        Protected txtFocus As New TextBox With {.Location = New System.Drawing.Point(-200, -200), .TabStop = False}
        Protected lblmodifiedDate As New Label
        Protected lblModifiedUser As New Label
        Private ReadOnly _madeReadOnly As New List(Of System.Windows.Forms.Control)

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {txtFocus, lblmodifiedDate, lblModifiedUser})
        End Sub

        Public Property HeaderText As String

        ''' <summary>
        ''' True makes every text box read-only and disables the other input controls; False
        ''' gives back what True took away. Controls that were already read-only or disabled stay so.
        ''' </summary>
        Public Sub MakeReadOnly(value As Boolean)
            If value Then
                LockChildren(Me)
            Else
                For Each c As System.Windows.Forms.Control In _madeReadOnly
                    SetLocked(c, False)
                Next
                _madeReadOnly.Clear()
            End If
        End Sub

        Private Sub LockChildren(parent As System.Windows.Forms.Control)
            For Each c As System.Windows.Forms.Control In parent.Controls
                Dim locked As Boolean? = IsLocked(c)
                If locked Is Nothing Then
                    LockChildren(c)
                ElseIf Not locked.Value Then
                    SetLocked(c, True)
                    _madeReadOnly.Add(c)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Whether an input control is read-only or disabled; Nothing for anything else.
        ''' </summary>
        Private Shared Function IsLocked(c As System.Windows.Forms.Control) As Boolean?
            If TypeOf c Is DevExpress.XtraEditors.TextEdit Then Return DirectCast(c, DevExpress.XtraEditors.TextEdit).Properties.ReadOnly
            If TypeOf c Is TextBoxBase Then Return DirectCast(c, TextBoxBase).ReadOnly
            If TypeOf c Is ButtonBase OrElse TypeOf c Is ListControl Then Return Not c.Enabled
            Return Nothing
        End Function

        Private Shared Sub SetLocked(c As System.Windows.Forms.Control, locked As Boolean)
            If TypeOf c Is DevExpress.XtraEditors.TextEdit Then
                DirectCast(c, DevExpress.XtraEditors.TextEdit).Properties.ReadOnly = locked
            ElseIf TypeOf c Is TextBoxBase Then
                DirectCast(c, TextBoxBase).ReadOnly = locked
            Else
                c.Enabled = Not locked
            End If
        End Sub

    End Class

End Namespace
