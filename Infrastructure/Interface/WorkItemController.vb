Imports Microsoft.Practices.CompositeUI

Namespace [Interface]

    ''' <summary>Runs a module's WorkItem; it is built in that WorkItem, which is injected.</summary>
    Public MustInherit Class WorkItemController

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        Public Overridable Sub Run()
        End Sub

        ''' <summary>
        ''' Builds the view in this controller's WorkItem, so its presenter and that presenter's services
        ''' are injected, and shows it in the named workspace.
        ''' </summary>
        Protected Function ShowViewInWorkspace(Of TView)(workspaceName As String) As TView
            Dim view = WorkItem.SmartParts.AddNew(Of TView)()
            WorkItem.Workspaces(workspaceName).Show(view)
            Return view
        End Function

    End Class

End Namespace
