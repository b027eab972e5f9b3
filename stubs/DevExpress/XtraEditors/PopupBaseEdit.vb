' Stands in for DevExpress: the popup editors and popup container of DevExpress.XtraEditors.
Imports System.ComponentModel
Imports DevExpress.Utils.Win
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A text editor with a drop-down button (or F4, Alt+Down) that opens a popup window below it.
    ''' ShowPopup raises Popup once the window is shown; ClosePopup raises the cancellable
    ''' QueryCloseUp and then Closed. Escape, and unless turned off a mouse click outside the
    ''' popup and the editor, close it.
    ''' </summary>
    Public MustInherit Class PopupBaseEdit
        Inherits TextEdit
        Implements IPopupControl

        ''' <summary>
        ''' Only this one combo-style button is shown, and Properties.Buttons is never read, unlike
        ''' DevExpress, which draws the editor's buttons from that collection.
        ''' </summary>
        Private ReadOnly _button As New Button With {.Dock = DockStyle.Right, .Width = 18, .TabStop = False}
        Private _popup As Form
        Private _outerClick As OuterClickFilter

        Public Event Popup As EventHandler
        Public Event QueryCloseUp As CancelEventHandler
        Public Event Closed As EventHandler(Of ClosedEventArgs)

        Public Sub New()
            Controls.Add(_button)
            AddHandler _button.Paint, Sub(s, e) ControlPaint.DrawComboButton(e.Graphics, _button.ClientRectangle, ButtonState.Normal)
            AddHandler _button.Click, AddressOf Button_Click
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemPopupBase
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemPopupBase)
            End Get
        End Property

        Public ReadOnly Property PopupWindow As Control Implements IPopupControl.PopupWindow
            Get
                Return _popup
            End Get
        End Property

        Protected Overrides ReadOnly Property CommitsWhileTyping As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Puts the popup's content into a new popup window and sizes the window.
        ''' </summary>
        Protected MustOverride Sub FillPopup(window As Form)

        ''' <summary>
        ''' No cancellable QueryPopUp is raised before the window opens, unlike DevExpress, where a
        ''' handler of that event can stop the popup from opening.
        ''' </summary>
        Public Sub ShowPopup()
            If Properties.ReadOnly OrElse (_popup IsNot Nothing AndAlso _popup.Visible) Then Return
            Dim old As Form = _popup
            _popup = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True,
                .StartPosition = FormStartPosition.Manual, .KeyPreview = True, .BindingContext = BindingContext,
                .Location = PointToScreen(New Point(0, Height))}
            FillPopup(_popup)
            old?.Dispose()
            AddHandler _popup.KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then ClosePopup()
            _popup.Show()
            If Properties.CloseOnOuterMouseClick Then
                _outerClick = New OuterClickFilter(Me)
                Application.AddMessageFilter(_outerClick)
            End If
            RaiseEvent Popup(Me, EventArgs.Empty)
        End Sub

        Public Sub ClosePopup()
            If _popup Is Nothing OrElse Not _popup.Visible Then Return
            Dim e As New CancelEventArgs
            RaiseEvent QueryCloseUp(Me, e)
            If e.Cancel Then Return
            Application.RemoveMessageFilter(_outerClick)
            _popup.Hide()
            Box.Focus()
            RaiseEvent Closed(Me, New ClosedEventArgs)
        End Sub

        Protected Overrides Sub OnEditorKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.F4 OrElse (e.Alt AndAlso e.KeyCode = Keys.Down) Then ShowPopup() Else MyBase.OnEditorKeyDown(e)
        End Sub

        Private Sub Button_Click(sender As Object, e As EventArgs)
            If _popup IsNot Nothing AndAlso _popup.Visible Then ClosePopup() Else ShowPopup()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                Application.RemoveMessageFilter(_outerClick)
                _popup?.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Closes the open popup on a mouse press outside it and outside its editor.
        ''' </summary>
        Private Class OuterClickFilter
            Implements IMessageFilter

            Private Const LeftButtonDown As Integer = &H201
            Private Const RightButtonDown As Integer = &H204
            Private ReadOnly _edit As PopupBaseEdit

            Public Sub New(edit As PopupBaseEdit)
                _edit = edit
            End Sub

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                Dim at As Point = Control.MousePosition
                If (m.Msg = LeftButtonDown OrElse m.Msg = RightButtonDown) AndAlso Not _edit._popup.Bounds.Contains(at) AndAlso
                    Not _edit.RectangleToScreen(_edit.ClientRectangle).Contains(at) Then _edit.ClosePopup()
                Return False
            End Function
        End Class

    End Class

    ''' <summary>
    ''' A popup editor whose popup shows Properties.PopupControl.
    ''' </summary>
    Public Class PopupContainerEdit
        Inherits PopupBaseEdit

        Public Shadows ReadOnly Property Properties As RepositoryItemPopupContainerEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemPopupContainerEdit)
            End Get
        End Property

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemPopupContainerEdit
        End Function

        Protected Overrides Sub FillPopup(window As Form)
            Dim content As PopupContainerControl = Properties.PopupControl
            If content Is Nothing Then Return
            window.ClientSize = content.Size
            content.Location = Point.Empty
            window.Controls.Add(content)
            content.Visible = True
        End Sub

    End Class

    ''' <summary>
    ''' A container whose controls a PopupContainerEdit shows in its popup.
    ''' </summary>
    Public Class PopupContainerControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
