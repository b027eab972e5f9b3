' Stand-in for the Composite UI Application Block's event broker.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

Namespace Microsoft.Practices.CompositeUI.EventBroker

    Public Enum PublicationScope
        [Global]
    End Enum

    Public Enum ThreadOption
        Publisher
        UserInterface
    End Enum

    ''' <summary>Publishes the event it marks on the named topic.</summary>
    <AttributeUsage(AttributeTargets.Event)>
    Public NotInheritable Class EventPublicationAttribute
        Inherits Attribute

        Public Sub New(topic As String, scope As PublicationScope)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic As String
    End Class

    ''' <summary>Subscribes the method it marks, a handler of (sender, e), to the named topic.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class EventSubscriptionAttribute
        Inherits Attribute

        Public Sub New(topic As String)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic As String
        Public Property Thread As ThreadOption
    End Class

    ''' <summary>
    ''' A named topic shared by the whole WorkItem tree. Fire calls every subscriber synchronously, so
    ''' a subscriber's change to e is seen by the publisher when Fire returns.
    ''' </summary>
    Public Class EventTopic
        Private ReadOnly _subscribers As New List(Of Action(Of Object, EventArgs))

        Public Sub Fire(sender As Object, e As EventArgs, workItem As WorkItem, scope As PublicationScope)
            For Each subscriber In _subscribers.ToArray()
                subscriber(sender, e)
            Next
        End Sub

        Private Sub OnPublished(sender As Object, e As EventArgs)
            Fire(sender, e, Nothing, PublicationScope.Global)
        End Sub

        ''' <summary>Fires this topic whenever the publisher raises the event; returns the undo.</summary>
        Friend Function Publish(publisher As Object, evt As EventInfo) As Action
            Dim handler = [Delegate].CreateDelegate(evt.EventHandlerType, Me, GetType(EventTopic).GetMethod("OnPublished", BindingFlags.NonPublic Or BindingFlags.Instance))
            evt.AddEventHandler(publisher, handler)
            Return Sub() evt.RemoveEventHandler(publisher, handler)
        End Function

        ''' <summary>
        ''' Calls the handler on each Fire; with UserInterface from another thread it is sent to the
        ''' thread that subscribed and waited for. Returns the undo.
        ''' </summary>
        Friend Function Subscribe(target As Object, handler As MethodInfo, onThread As ThreadOption) As Action
            Dim uiThread = Thread.CurrentThread
            Dim uiContext = SynchronizationContext.Current
            Dim subscriber As Action(Of Object, EventArgs) =
                Sub(sender, e)
                    Dim run = Sub()
                                   Try
                                       handler.Invoke(target, {sender, e})
                                   Catch ex As TargetInvocationException
                                       ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                                   End Try
                               End Sub
                    If onThread = ThreadOption.UserInterface AndAlso uiContext IsNot Nothing AndAlso Thread.CurrentThread IsNot uiThread Then
                        uiContext.Send(Sub(state) run(), Nothing)
                    Else
                        run()
                    End If
                End Sub
            _subscribers.Add(subscriber)
            Return Sub() _subscribers.Remove(subscriber)
        End Function
    End Class

End Namespace
