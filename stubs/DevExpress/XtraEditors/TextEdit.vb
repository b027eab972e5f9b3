' Stands in for DevExpress: the text editor on which the other editors of DevExpress.XtraEditors are built.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' An editor that keeps EditValue and shows it in a text box. Every change, typed or set,
    ''' raises the cancellable EditValueChanging and then EditValueChanged.
    ''' </summary>
    Public Class TextEdit
        Inherits UserControl

        Friend ReadOnly Box As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly _properties As RepositoryItemTextEdit
        Private _value As Object

        Public Event EditValueChanging As EventHandler(Of ChangingEventArgs)
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            _properties = CreateProperties()
            _properties.Owner = Me
            MyBase.BackColor = SystemColors.Window
            Controls.Add(Box)
            Size = New Size(100, 20)
            AddHandler Box.TextChanged, AddressOf Box_TextChanged
            AddHandler Box.KeyDown, Sub(s, e) OnEditorKeyDown(e)
            AddHandler Box.LostFocus, Sub(s, e)
                                          Commit()
                                          OnLostFocus(e)
                                      End Sub
        End Sub

        Public ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return _properties
            End Get
        End Property

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                ChangeValue(value)
            End Set
        End Property

        ''' <summary>
        ''' The text shown; setting it parses the text into EditValue.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return If(Box Is Nothing, "", Box.Text)
            End Get
            Set(value As String)
                Dim parsed As Object = Nothing
                If Box IsNot Nothing AndAlso TryParse(value, parsed) Then ChangeValue(parsed)
            End Set
        End Property

        Protected Overridable Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemTextEdit
        End Function

        ''' <summary>
        ''' Reads text into a value; False when the text holds no valid value.
        ''' </summary>
        Protected Overridable Function TryParse(text As String, ByRef value As Object) As Boolean
            value = text
            Return True
        End Function

        Protected Overridable Function FormatValue(value As Object) As String
            Return If(value Is Nothing, "", value.ToString())
        End Function

        ''' <summary>
        ''' True when typed text becomes EditValue at each keystroke, False when on Enter or leaving the box.
        ''' </summary>
        Protected Overridable ReadOnly Property CommitsWhileTyping As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overridable Sub OnEditorKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then Commit()
        End Sub

        Friend Sub ChangeValue(value As Object)
            If Not Equals(value, _value) Then
                Dim e As New ChangingEventArgs(_value, value)
                RaiseEvent EditValueChanging(Me, e)
                If Not e.Cancel Then
                    _value = value
                    ShowValue()
                    RaiseEvent EditValueChanged(Me, EventArgs.Empty)
                    Return
                End If
            End If
            ShowValue()
        End Sub

        ''' <summary>
        ''' Takes the typed text as the new value, or puts the shown value back when it cannot be taken.
        ''' </summary>
        Friend Sub Commit()
            If Box.Text = FormatValue(_value) Then Return
            Dim parsed As Object = Nothing
            If Not Properties.ReadOnly AndAlso TryParse(Box.Text, parsed) Then ChangeValue(parsed) Else ShowValue()
        End Sub

        Friend Sub ShowValue()
            Dim shown As String = FormatValue(_value)
            If Box.Text <> shown Then Box.Text = shown
        End Sub

        Friend Sub SyncBox()
            Box.ReadOnly = Properties.ReadOnly OrElse Properties.TextEditStyle <> TextEditStyles.Standard
            Box.MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
        End Sub

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            OnTextChanged(e)
            If CommitsWhileTyping AndAlso Box.Focused Then Commit()
        End Sub

        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            If Box IsNot Nothing Then Box.ForeColor = ForeColor
        End Sub

        ''' <summary>
        ''' Back to the inherited colour; the text box is given it outright, as resetting alone leaves
        ''' the text it holds in the old colour.
        ''' </summary>
        Public Overrides Sub ResetForeColor()
            MyBase.ResetForeColor()
            Box.ForeColor = ForeColor
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If Box IsNot Nothing Then Box.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Box.Focus()
        End Sub

    End Class

End Namespace
