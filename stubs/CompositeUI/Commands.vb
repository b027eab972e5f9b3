' Stand-in for the Composite UI Application Block's commands.
Namespace Microsoft.Practices.CompositeUI.Commands

    ''' <summary>Wires the method it marks, an EventHandler, to the named command.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandHandlerAttribute
        Inherits Attribute

        Public Sub New(commandName As String)
            Me.CommandName = commandName
        End Sub

        Public ReadOnly Property CommandName As String
    End Class

    ''' <summary>A named command; Execute calls every handler wired to it.</summary>
    Public Class Command
        Public Event ExecuteAction As EventHandler

        Public Sub Execute()
            RaiseEvent ExecuteAction(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
