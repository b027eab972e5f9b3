Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on the one STA thread that owns every window, and answers the modal dialogs that
''' they open, in the order the answers were registered.
''' </summary>
Public Module Ui
    Private ReadOnly _answers As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly _answering As New List(Of Form)
    Private _failure As ExceptionDispatchInfo
    Private ReadOnly _owner As Control = StartUiThread()

    Public Sub Run(body As Action)
        Run(Function()
                body()
                Return True
            End Function)
    End Sub

    Public Function Run(Of T)(body As Func(Of T)) As T
        Dim result As T
        Dim done = _owner.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    result = body()
                    If _answers.Count > 0 Then Throw New InvalidOperationException("A dialog that the test answers was not shown.")
                Catch ex As Exception
                    Fail(ex)
                End Try
                _answers.Clear()
            End Sub))
        If Not done.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The test body did not finish.")
        Dim failure = Interlocked.Exchange(_failure, Nothing)
        If failure IsNot Nothing Then failure.Throw()
        Return result
    End Function

    ''' <summary>Registers, in a Ui.Run body, the reply to the next dialog: a form of type TForm shown with ShowDialog.</summary>
    Public Sub Answer(Of TForm As Form)(reply As Action(Of TForm))
        _answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is TForm, Sub(f) reply(CType(f, TForm))))
    End Sub

    ''' <summary>Registers, in a Ui.Run body, the button that answers the next dialog, a message box; returns what it showed.</summary>
    Public Function AnswerMessageBox(result As DialogResult) As ShownMessage
        Dim shown As New ShownMessage()
        _answers.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            AddressOf IsMessageBox,
            Sub(f)
                shown.Text = MessageText(f)
                shown.Caption = f.Text
                f.DialogResult = result
            End Sub))
        Return shown
    End Function

    Private Function IsMessageBox(dialog As Form) As Boolean
        Return dialog.GetType().Name = "MessageBoxForm"
    End Function

    Private Function MessageText(dialog As Form) As String
        Return CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
    End Function

    Private Sub Fail(ex As Exception)
        Interlocked.CompareExchange(_failure, ExceptionDispatchInfo.Capture(ex), Nothing)
    End Sub

    ''' <summary>Replies to each open dialog; one that no reply expects fails the test and is cancelled.</summary>
    Private Sub AnswerDialogs(sender As Object, e As System.EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).Except(_answering).ToArray()
            If _answers.Count = 0 OrElse Not _answers.Peek().Key.Invoke(dialog) Then
                Fail(New InvalidOperationException("Unexpected dialog: " & If(IsMessageBox(dialog), MessageText(dialog), dialog.Text)))
                dialog.DialogResult = DialogResult.Cancel
                Continue For
            End If
            _answering.Add(dialog)
            Try
                _answers.Dequeue().Value.Invoke(dialog)
            Catch ex As Exception
                Fail(ex)
                dialog.DialogResult = DialogResult.Cancel
            Finally
                _answering.Remove(dialog)
            End Try
        Next
    End Sub

    Private Function StartUiThread() As Control
        Dim owner As Control = Nothing
        Dim ready As New ManualResetEventSlim()
        Dim uiThread As New Thread(
            Sub()
                owner = New Control()
                owner.CreateControl()
                AddHandler Application.ThreadException, Sub(sender, e) Fail(e.Exception)
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler timer.Tick, AddressOf AnswerDialogs
                timer.Start()
                ready.Set()
                Application.Run()
            End Sub) With {.IsBackground = True}
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        ready.Wait()
        Return owner
    End Function
End Module

''' <summary>What a message box showed; filled in when it is answered.</summary>
Public Class ShownMessage
    Public Property Text As String
    Public Property Caption As String
End Class
