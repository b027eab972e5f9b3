Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.WinForms
Imports TALMEBEX.Infrastructure.Interface

''' <summary>The shell's main window: its menu, the MainWorkspace, a message area and a status line.</summary>
Public Class ShellForm
    Inherits Form

    Public ReadOnly MainMenu As New MenuStrip()
    Public ReadOnly MainWorkspace As New DeckWorkspace With {.Name = "MainWorkspace", .Dock = DockStyle.Fill}
    Public ReadOnly Messages As New ListBox With {.Name = "Messages", .Dock = DockStyle.Bottom, .Height = 80}
    Public ReadOnly StatusLabel As New ToolStripStatusLabel("Ready")

    ''' <summary>
    ''' Global scope lets views in any WorkItem subscribe; CloseYourView is raised when the window
    ''' closes, and Close when the menu's Close item is chosen.
    ''' </summary>
    <EventPublication("CloseYourView", PublicationScope.Global)>
    Public Event CloseYourView As EventHandler(Of EventArgs(Of Boolean))

    <EventPublication("Close", PublicationScope.Global)>
    Public Event CloseView As EventHandler(Of EventArgs(Of Boolean))

    ''' <summary>
    ''' Injected after the constructor runs, so the menu handlers read it only when clicked, never
    ''' while the menus are built.
    ''' </summary>
    <ServiceDependency()>
    Public Property RootWorkItem As WorkItem

    Public Sub New()
        Text = "TALMEBEX System Administration"
        ClientSize = New Size(1024, 720)
        ' Save and the scheduler item run root WorkItem commands by name, so those names must be
        ' registered before the items are clicked; Close sends True to the views.
        MainMenu.Items.Add(New ToolStripMenuItem("&File", Nothing,
            New ToolStripMenuItem("&Save", Nothing, Sub() RootWorkItem.Commands("Save").Execute()) With {.ShortcutKeys = Keys.Control Or Keys.S},
            New ToolStripMenuItem("&Close", Nothing, Sub() RaiseEvent CloseView(Me, New EventArgs(Of Boolean)(True))),
            New ToolStripMenuItem("E&xit", Nothing, Sub() Close())))
        MainMenu.Items.Add(New ToolStripMenuItem("&Scheduler", Nothing,
            New ToolStripMenuItem("&Master Schedule/Template", Nothing, Sub() RootWorkItem.Commands("ShowSystemAdminSchedulerMasterSchedule").Execute())))
        Dim statusLine As New StatusStrip()
        statusLine.Items.Add(StatusLabel)
        ' MainWorkspace goes first because docking is laid out from the last control backward: the
        ' menu, status line and message list take their edges, and the Fill workspace gets what is
        ' left.
        Controls.AddRange({MainWorkspace, Messages, statusLine, MainMenu})
        MainMenuStrip = MainMenu
    End Sub

    <EventSubscription("StatusUpdate", Thread:=ThreadOption.UserInterface)>
    Public Sub OnStatusUpdate(sender As Object, e As EventArgs(Of String))
        StatusLabel.Text = e.Data
    End Sub

    ''' <summary>Lists the text of each message; Nothing or an empty list clears the area.</summary>
    <EventSubscription("ShowMessages", Thread:=ThreadOption.UserInterface)>
    Public Sub OnShowMessages(sender As Object, e As System.EventArgs)
        Messages.Items.Clear()
        ' The event data is read late bound from whatever the publisher passed, and each message
        ' needs a PublicErrorDc member or the loop throws at run time.
        Dim list As Object = CObj(e).Data
        If list IsNot Nothing Then
            For Each message As Object In list
                Messages.Items.Add(message.PublicErrorDc)
            Next
        End If
    End Sub

    ''' <summary>Asks the open views whether they may close; the window stays open when one answers False.</summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Starts at True, so the window closes when no view is subscribed or none objects.
        Dim args As New EventArgs(Of Boolean)(True)
        RaiseEvent CloseYourView(Me, args)
        e.Cancel = Not args.Data
        MyBase.OnFormClosing(e)
    End Sub

End Class
