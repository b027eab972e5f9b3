Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports Xunit

Public Class ShellTests
    Inherits ScreenTest

    <Fact>
    Public Sub StartShowsTheWindowAndLoadsTheModuleWithItsTranslators()
        ' Round trip through the translator service: the clinic's stored master schedule becomes a
        ' client entity that must carry exactly one update-history row, and that entity must
        ' translate back to the service-side type.
        Ui.Run(Sub()
                   Assert.True(Window.Visible)
                   Assert.Same(Window.MainWorkspace, Window.RootWorkItem.Workspaces("MainWorkspace"))
                   Assert.Equal("Ready", Window.StatusLabel.Text)
                   Dim translators = Window.RootWorkItem.Services.Get(Of IEntityTranslatorService)(True)
                   Dim data = translators.Translate(Of cMasterScheduleDataSetEntity)(Proxy.GetSchedulerMasterScheduleByClinicID(Seed.HomeClinic))
                   Assert.Single(data.cMasterScheduleUpdateHistoryList)
                   Assert.IsType(Of MasterScheduleDataSetEntity)(translators.Translate(Of MasterScheduleDataSetEntity)(data))
               End Sub)
    End Sub

    <Fact>
    Public Sub MenuCommandShowsTheScreenWithItsOwnPresenterAndTheServices()
        ' Each opened screen must get a presenter whose View is that very screen, along with an
        ' error service.
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   Assert.True(screen.Visible)
                   Assert.Same(screen, screen._presenter.View)
                   Assert.NotNull(screen._presenter.ErrService)
                   ClickMenu("&Scheduler", "&Master Schedule/Template")
                   ' Opening the screen a second time through the menu must leave two forms in the
                   ' main workspace, and their presenters must be two distinct instances.
                   Dim presenters = Window.MainWorkspace.Controls.OfType(Of SystemAdmin.Scheduler.COSTemplateForm)().Select(Function(f) f._presenter).ToArray()
                   Assert.Equal(2, presenters.Length)
                   Assert.NotSame(presenters(0), presenters(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub StatusAndMessagesFromTheScreenReachTheShell()
        Ui.Run(Sub()
                   Dim screen = OpenScreen()
                   screen._presenter.DisplayStatus("Saving Data...")
                   Assert.Equal("Saving Data...", Window.StatusLabel.Text)
                   Dim messages As New Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                   ' The message is fetched by code 5006 through the presenter's error service,
                   ' and its public description is expected as the only line in the shell's
                   ' message list.
                   messages.Add(screen._presenter.ErrService.GetErrorMessage(5006))
                   screen._presenter.DisplayErrors(messages)
                   Assert.Equal({messages(0).PublicErrorDc}, Window.Messages.Items.Cast(Of String)())
                   ' Passing Nothing is expected to clear the shell's message list, with no error.
                   screen._presenter.DisplayErrors(Nothing)
                   Assert.Empty(Window.Messages.Items)
               End Sub)
    End Sub

    <Fact>
    Public Sub MouseStaysLockedUntilEveryLockIsUndone()
        Ui.Run(Sub()
                   Dim presenter = OpenScreen()._presenter
                   ' Locks nest. After two locks and one unlock the wait cursor is still on, and
                   ' only the second unlock turns it off, so the lock behaves like a counter, not
                   ' a flag.
                   presenter.LockTheMouse()
                   presenter.LockTheMouse()
                   presenter.UnLockTheMouse()
                   Assert.True(Application.UseWaitCursor)
                   presenter.UnLockTheMouse()
                   Assert.False(Application.UseWaitCursor)
               End Sub)
    End Sub

End Class
