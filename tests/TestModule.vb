Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.Infrastructure.Interface

' A small module built like the scheduler: a controller, a view and its presenter, and a service.

Public Interface IGreetingService
End Interface

Public Class GreetingService
    Implements IGreetingService
End Class

Public Class TestMessage
    Public Property PublicErrorDc As String
End Class

Public Class TestController
    Inherits WorkItemController

    Public View As TestView

    <CommandHandler("ShowSystemAdminSchedulerMasterSchedule")>
    Public Sub OnShow(sender As Object, e As System.EventArgs)
        View = ShowViewInWorkspace(Of TestView)("MainWorkspace")
    End Sub
End Class

<SmartPart()>
Public Class TestView
    Inherits Form

    Public Presenter As TestPresenter

    Public Sub New()
        TopLevel = False
    End Sub

    <CreateNew()>
    Public WriteOnly Property NewPresenter As TestPresenter
        Set(value As TestPresenter)
            Presenter = value
            Presenter.View = Me
        End Set
    End Property
End Class

Public Class TestPresenter
    Inherits Presenter(Of TestView)

    Public Saves As Integer
    Public MayClose As Boolean = True

    <ServiceDependency()>
    Public Property Greeting As IGreetingService

    <EventPublication("ShowMessages", PublicationScope.Global)>
    Public Event SendMessages As EventHandler(Of EventArgs(Of List(Of TestMessage)))

    Public Sub DisplayErrors(messages As List(Of TestMessage))
        RaiseEvent SendMessages(Me, New EventArgs(Of List(Of TestMessage))(messages))
    End Sub

    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)>
    Public Sub OnCloseMyView(sender As Object, e As EventArgs(Of Boolean))
        e.Data = MayClose
    End Sub

    Public Sub Open()
        AddSaveTask("Save", "&Save")
    End Sub

    Public Sub Close()
        RemoveSaveTask()
        CloseView()
    End Sub

    Public Sub Lock(locked As Boolean)
        If locked Then LockMouse() Else UnLockMouse()
    End Sub

    Protected Overrides Function Save() As Boolean
        Saves += 1
        Return True
    End Function
End Class
