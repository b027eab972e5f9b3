Imports TALMEBEX.Shell

''' <summary>Starts the shell as the program does before each test, and closes it after.</summary>
Public MustInherit Class ShellTest
    Implements IDisposable

    Protected ReadOnly Window As ShellForm = Ui.Run(Function() Program.Start())

    ''' <summary>Clicks the menu item found by following the captions, such as "&amp;File", "&amp;Save".</summary>
    Protected Sub ClickMenu(ParamArray captions As String())
        Dim items = Window.MainMenu.Items
        Dim item As ToolStripMenuItem = Nothing
        For Each caption In captions
            item = items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = caption)
            items = item.DropDownItems
        Next
        item.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub() Window.Dispose())
    End Sub
End Class
