' Stand-in for the Composite UI Application Block's WorkItem, ModuleInit and ServiceDependencyAttribute.
Imports Microsoft.Practices.CompositeUI.Collections
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.EventBroker

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' A container of services, built objects, smart parts, child WorkItems and workspaces. Services and
    ''' workspaces are looked up through the parents; event topics and commands belong to the root.
    ''' </summary>
    Public Class WorkItem
        Private ReadOnly _teardown As New Dictionary(Of Object, Action)
        Private ReadOnly _eventTopics As New NamedCollection(Of EventTopic)
        Private ReadOnly _commands As New NamedCollection(Of Command)

        Public Sub New()
            Services = New ServiceCollection(Me)
            Items = New ManagedObjectCollection(Of Object)(Me)
            SmartParts = New ManagedObjectCollection(Of Object)(Me)
            WorkItems = New ManagedObjectCollection(Of WorkItem)(Me)
            Workspaces = New WorkspaceCollection(Me)
        End Sub

        Public ReadOnly Property Services As ServiceCollection
        Public ReadOnly Property Items As ManagedObjectCollection(Of Object)
        Public ReadOnly Property SmartParts As ManagedObjectCollection(Of Object)
        Public ReadOnly Property WorkItems As ManagedObjectCollection(Of WorkItem)
        Public ReadOnly Property Workspaces As WorkspaceCollection

        Friend Property Parent As WorkItem

        Private ReadOnly Property RootWorkItem As WorkItem
            Get
                Return If(Parent Is Nothing, Me, Parent.RootWorkItem)
            End Get
        End Property

        Public ReadOnly Property EventTopics As NamedCollection(Of EventTopic)
            Get
                Return RootWorkItem._eventTopics
            End Get
        End Property

        Public ReadOnly Property Commands As NamedCollection(Of Command)
            Get
                Return RootWorkItem._commands
            End Get
        End Property

        ''' <summary>Runs once this WorkItem has been built into its parent.</summary>
        Protected Friend Overridable Sub OnBuiltUp()
        End Sub

        Friend Sub AddTeardown(item As Object, undo As Action)
            Dim existing As Action = Nothing
            _teardown.TryGetValue(item, existing)
            _teardown(item) = CType([Delegate].Combine(existing, undo), Action)
        End Sub

        ''' <summary>Undoes the publications, subscriptions and command handlers wired for the item.</summary>
        Friend Sub TearDown(item As Object)
            Dim undo As Action = Nothing
            If _teardown.TryGetValue(item, undo) Then
                _teardown.Remove(item)
                undo()
            End If
        End Sub
    End Class

    ''' <summary>Base of a module's entry point; the shell builds it in the root WorkItem and calls Load.</summary>
    Public MustInherit Class ModuleInit
        Public Overridable Sub Load()
        End Sub
    End Class

    ''' <summary>Marks a property or constructor parameter that receives a service of the WorkItem.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Parameter)>
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

    Public Class ServiceMissingException
        Inherits Exception

        Public Sub New(serviceType As Type)
            MyBase.New("The service " & serviceType.FullName & " is not registered.")
        End Sub
    End Class

End Namespace
