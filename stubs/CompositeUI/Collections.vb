' Stand-in for the Composite UI Application Block's WorkItem collections.
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI.Collections

    ''' <summary>Objects built in a WorkItem; removing one undoes what was wired for it.</summary>
    Public Class ManagedObjectCollection(Of TItem)
        Private ReadOnly _workItem As WorkItem
        Private ReadOnly _items As New List(Of TItem)

        Friend Sub New(workItem As WorkItem)
            _workItem = workItem
        End Sub

        Public Function AddNew(Of TTypeToBuild As TItem)() As TTypeToBuild
            Dim item As TTypeToBuild = CType(Builder.Build(GetType(TTypeToBuild), _workItem), TTypeToBuild)
            Track(item)
            Return item
        End Function

        Public Sub Remove(item As TItem)
            _items.Remove(item)
            _workItem.TearDown(item)
        End Sub

        Public Function Contains(item As TItem) As Boolean
            Return _items.Contains(item)
        End Function

        Friend Sub Track(item As TItem)
            If Not Contains(item) Then _items.Add(item)
        End Sub
    End Class

    ''' <summary>Objects kept by name and created on first access.</summary>
    Public Class NamedCollection(Of TItem As New)
        Private ReadOnly _items As New Dictionary(Of String, TItem)

        Default Public ReadOnly Property Item(name As String) As TItem
            Get
                If Not _items.ContainsKey(name) Then _items(name) = New TItem()
                Return _items(name)
            End Get
        End Property
    End Class

    ''' <summary>A WorkItem's services, looked up through its parents.</summary>
    Public Class ServiceCollection
        Private ReadOnly _workItem As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(workItem As WorkItem)
            _workItem = workItem
        End Sub

        Public Sub Add(Of TService)(service As TService)
            ' A second service of the same type replaces the first in this stub, unlike the
            ' Composite UI Application Block, which throws an ArgumentException for a duplicate
            ' service type.
            _services(GetType(TService)) = service
        End Sub

        ''' <summary>Returns the service, or Nothing when it is missing and ensureExists is False.</summary>
        Public Function [Get](Of TService)(ensureExists As Boolean) As TService
            Return CType([Get](GetType(TService), ensureExists), TService)
        End Function

        Friend Function [Get](serviceType As Type, ensureExists As Boolean) As Object
            Dim service As Object = Nothing
            If _services.TryGetValue(serviceType, service) Then Return service
            If _workItem.Parent IsNot Nothing Then Return _workItem.Parent.Services.Get(serviceType, ensureExists)
            If ensureExists Then Throw New ServiceMissingException(serviceType)
            Return Nothing
        End Function
    End Class

    ''' <summary>A WorkItem's workspaces by name, looked up through its parents.</summary>
    Public Class WorkspaceCollection
        Private ReadOnly _workItem As WorkItem
        Private ReadOnly _workspaces As New Dictionary(Of String, IWorkspace)

        Friend Sub New(workItem As WorkItem)
            _workItem = workItem
        End Sub

        Public Sub Add(workspace As IWorkspace, name As String)
            _workspaces(name) = workspace
        End Sub

        Default Public ReadOnly Property Item(name As String) As IWorkspace
            Get
                Dim workspace As IWorkspace = Nothing
                If _workspaces.TryGetValue(name, workspace) OrElse _workItem.Parent Is Nothing Then Return workspace
                Return _workItem.Parent.Workspaces(name)
            End Get
        End Property
    End Class

End Namespace
