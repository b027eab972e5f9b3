Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace [Interface]

    ''' <summary>Base of a view's presenter; it is built in the view's WorkItem, which is injected.</summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

        Private _saveTask As Command
        Private _mouseLocks As Integer

        Public Property View As TView

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        ''' <summary>Called by the view when it is loaded.</summary>
        Public Overridable Sub OnViewReady()
        End Sub

        Protected Sub ShowSystemMessage()
            WorkItem.EventTopics("StatusUpdate").Fire(Me, New EventArgs(Of String)("Ready"), Nothing, PublicationScope.Global)
        End Sub

        Protected Sub RemoveSystemMessage()
            WorkItem.EventTopics("StatusUpdate").Fire(Me, New EventArgs(Of String)(String.Empty), Nothing, PublicationScope.Global)
        End Sub

        ''' <summary>Registers StartSave as the handler of the shell's command of that name.</summary>
        Protected Sub AddSaveTask(name As String, caption As String)
            _saveTask = WorkItem.Commands(name)
            AddHandler _saveTask.ExecuteAction, AddressOf OnSaveTask
        End Sub

        Protected Sub RemoveSaveTask()
            RemoveHandler _saveTask.ExecuteAction, AddressOf OnSaveTask
        End Sub

        Private Sub OnSaveTask(sender As Object, e As System.EventArgs)
            StartSave()
        End Sub

        Protected Overridable Sub StartSave()
            Save()
        End Sub

        ''' <summary>Saves the view's data; returns False when it could not be saved.</summary>
        Protected MustOverride Function Save() As Boolean

        ''' <summary>Shows the wait cursor until every LockMouse has been matched by an UnLockMouse.</summary>
        Protected Sub LockMouse()
            _mouseLocks += 1
            Application.UseWaitCursor = True
        End Sub

        Protected Sub UnLockMouse()
            _mouseLocks -= 1
            Application.UseWaitCursor = _mouseLocks > 0
        End Sub

        ''' <summary>Closes the view in the workspace that shows it and removes it from the WorkItem.</summary>
        Protected Sub CloseView()
            CType(CType(CObj(View), System.Windows.Forms.Control).Parent, IWorkspace).Close(View)
            WorkItem.SmartParts.Remove(View)
        End Sub

        ''' <summary>Removes the presenter from its WorkItem, which ends its subscriptions.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            WorkItem.Items.Remove(Me)
        End Sub

    End Class

End Namespace
