' Stand-in for the Composite UI Application Block's Windows Forms workspaces.
Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace Microsoft.Practices.CompositeUI.WinForms

    ''' <summary>Shows one view at a time, filling the workspace; a non-top-level Form is shown as a child control, without a frame of its own.</summary>
    Public Class DeckWorkspace
        Inherits Panel
        Implements IWorkspace

        Public Overloads Sub Show(smartPart As Object) Implements IWorkspace.Show
            Dim view = CType(smartPart, Control)
            If TypeOf view Is Form Then CType(view, Form).FormBorderStyle = FormBorderStyle.None
            view.Dock = DockStyle.Fill
            Controls.Add(view)
            view.BringToFront()
            view.Show()
        End Sub

        Public Sub Close(smartPart As Object) Implements IWorkspace.Close
            Controls.Remove(CType(smartPart, Control))
        End Sub
    End Class

End Namespace
