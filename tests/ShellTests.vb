Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports Xunit

Public Class ShellTests
    Inherits ShellTest

    Private Function LoadTestModule() As TestController
        Window.RootWorkItem.Services.Add(Of IGreetingService)(New GreetingService())
        Return Window.RootWorkItem.WorkItems.AddNew(Of ControlledWorkItem(Of TestController))().Controller
    End Function

    <Fact>
    Public Sub StartShowsTheWindowWithMenuStatusLineMessagesAndMainWorkspace()
        Ui.Run(Sub()
                   Assert.True(Window.Visible)
                   Assert.Same(Window.MainWorkspace, Window.RootWorkItem.Workspaces("MainWorkspace"))
                   Assert.Contains(Window.MainWorkspace, Window.Controls.Cast(Of Control)())
                   Assert.Contains(Window.Messages, Window.Controls.Cast(Of Control)())
                   Assert.Equal("Ready", Window.StatusLabel.Text)
                   Assert.Equal({"&File", "&Scheduler"}, Window.MainMenu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
               End Sub)
    End Sub

    <Fact>
    Public Sub MenuCommandShowsTheViewWithItsPresenterAndServices()
        Ui.Run(Sub()
                   Dim controller = LoadTestModule()
                   ClickMenu("&Scheduler", "&Master Schedule/Template")
                   Dim view = controller.View
                   Assert.Same(Window.MainWorkspace, view.Parent)
                   Assert.True(view.Visible)
                   Assert.Same(view, view.Presenter.View)
                   Assert.Same(controller.WorkItem, view.Presenter.WorkItem)
                   Assert.Same(Window.RootWorkItem.Services.Get(Of IGreetingService)(True), view.Presenter.Greeting)
                   Assert.True(controller.WorkItem.SmartParts.Contains(view))
               End Sub)
    End Sub

    <Fact>
    Public Sub MissingServiceThrowsWhenAskedAndFailsTheViewsBuild()
        Ui.Run(Sub()
                   Dim controller = Window.RootWorkItem.WorkItems.AddNew(Of ControlledWorkItem(Of TestController))().Controller
                   Assert.Null(controller.WorkItem.Services.Get(Of IGreetingService)(False))
                   Assert.Throws(Of ServiceMissingException)(Sub() controller.WorkItem.Services.Get(Of IGreetingService)(True))
                   Assert.Throws(Of ServiceMissingException)(Sub() ClickMenu("&Scheduler", "&Master Schedule/Template"))
                   Assert.Empty(Window.MainWorkspace.Controls)
               End Sub)
    End Sub

    <Fact>
    Public Sub StatusAndMessagesFromTheModuleReachTheShell()
        Ui.Run(Sub()
                   Dim controller = LoadTestModule()
                   ClickMenu("&Scheduler", "&Master Schedule/Template")
                   controller.WorkItem.EventTopics("StatusUpdate").Fire(Me, New EventArgs(Of String)("Saving Data..."), Nothing, PublicationScope.Global)
                   Assert.Equal("Saving Data...", Window.StatusLabel.Text)
                   controller.View.Presenter.DisplayErrors(New List(Of TestMessage) From {New TestMessage With {.PublicErrorDc = "First"}, New TestMessage With {.PublicErrorDc = "Second"}})
                   Assert.Equal({"First", "Second"}, Window.Messages.Items.Cast(Of String)())
                   controller.View.Presenter.DisplayErrors(Nothing)
                   Assert.Empty(Window.Messages.Items)
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingStaysOpenWhileAViewAnswersFalseAndNotAfterItsPresenterIsDisposed()
        Ui.Run(Sub()
                   Dim controller = LoadTestModule()
                   ClickMenu("&Scheduler", "&Master Schedule/Template")
                   Dim presenter = controller.View.Presenter
                   presenter.MayClose = False
                   Window.Close()
                   Assert.True(Window.Visible)
                   presenter.Dispose()
                   Window.Close()
                   Assert.False(Window.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveMenuRunsTheSaveTaskWhileItIsRegistered()
        Ui.Run(Sub()
                   Dim controller = LoadTestModule()
                   ClickMenu("&Scheduler", "&Master Schedule/Template")
                   Dim presenter = controller.View.Presenter
                   presenter.Open()
                   ClickMenu("&File", "&Save")
                   Assert.Equal(1, presenter.Saves)
                   presenter.Close()
                   ClickMenu("&File", "&Save")
                   Assert.Equal(1, presenter.Saves)
                   Assert.Empty(Window.MainWorkspace.Controls)
                   Assert.False(controller.WorkItem.SmartParts.Contains(controller.View))
               End Sub)
    End Sub

    <Fact>
    Public Sub MouseStaysLockedUntilEveryLockIsUndone()
        Ui.Run(Sub()
                   Dim presenter = LoadTestModule().WorkItem.Items.AddNew(Of TestPresenter)()
                   presenter.Lock(True)
                   presenter.Lock(True)
                   presenter.Lock(False)
                   Assert.True(Application.UseWaitCursor)
                   presenter.Lock(False)
                   Assert.False(Application.UseWaitCursor)
               End Sub)
    End Sub

End Class
