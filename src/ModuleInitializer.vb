' Loads the scheduler module. The container injects the root work item, and Load creates a child
' ModuleController work item under it and runs that controller, which registers the translators.
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.Infrastructure

Public Class ModuleInitializer
    Inherits ModuleInit
    Private _rootWorkItem As WorkItem

    <Microsoft.Practices.ObjectBuilder.InjectionConstructor()> _
    Public Sub New(<Microsoft.Practices.CompositeUI.ServiceDependencyAttribute()> ByVal rootWorkItem As WorkItem)
        MyBase.New()


        _rootWorkItem = rootWorkItem

    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        _rootWorkItem.WorkItems.AddNew(Of ControlledWorkItem(Of ModuleController))().Controller.Run()

    End Sub
End Class
