' Stand-in for ObjectBuilder, the builder behind the Composite UI Application Block.
Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace Microsoft.Practices.ObjectBuilder

    ''' <summary>Marks the constructor the builder calls; its parameters are filled like service dependencies.</summary>
    <AttributeUsage(AttributeTargets.Constructor)>
    Public NotInheritable Class InjectionConstructorAttribute
        Inherits Attribute
    End Class

    ''' <summary>Marks a property that receives a new object built in the same WorkItem.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Builds objects in a WorkItem: calls the constructor, injects services and new objects, and wires
    ''' event publications, event subscriptions, command handlers and smart parts.
    ''' </summary>
    Friend Module Builder

        Function Build(type As Type, workItem As WorkItem) As Object
            Dim constructor = type.GetConstructors().FirstOrDefault(Function(c) c.IsDefined(GetType(InjectionConstructorAttribute), False))
            Dim built = If(constructor Is Nothing, Activator.CreateInstance(type),
                           constructor.Invoke(constructor.GetParameters().Select(Function(p) Resolve(p.ParameterType, workItem)).ToArray()))
            Dim child = TryCast(built, WorkItem)
            If child IsNot Nothing Then child.Parent = workItem
            BuildUp(built, workItem)
            If child IsNot Nothing Then child.OnBuiltUp()
            Return built
        End Function

        ''' <summary>A WorkItem dependency is the WorkItem being built in; anything else is a required service.</summary>
        Private Function Resolve(dependencyType As Type, workItem As WorkItem) As Object
            If dependencyType Is GetType(WorkItem) Then Return workItem
            Return workItem.Services.Get(dependencyType, True)
        End Function

        Private Sub BuildUp(built As Object, workItem As WorkItem)
            Dim type = built.GetType()
            For Each p In type.GetProperties()
                If p.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                    p.SetValue(built, Resolve(p.PropertyType, workItem), Nothing)
                ElseIf p.IsDefined(GetType(CreateNewAttribute), True) Then
                    Dim created = Build(p.PropertyType, workItem)
                    workItem.Items.Track(created)
                    p.SetValue(built, created, Nothing)
                End If
            Next
            For Each evt In type.GetEvents()
                For Each a As EventPublicationAttribute In evt.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    workItem.AddTeardown(built, workItem.EventTopics(a.Topic).Publish(built, evt))
                Next
            Next
            For Each m In type.GetMethods()
                For Each a As EventSubscriptionAttribute In m.GetCustomAttributes(GetType(EventSubscriptionAttribute), True)
                    workItem.AddTeardown(built, workItem.EventTopics(a.Topic).Subscribe(built, m, a.Thread))
                Next
                For Each a As CommandHandlerAttribute In m.GetCustomAttributes(GetType(CommandHandlerAttribute), True)
                    Dim command = workItem.Commands(a.CommandName)
                    Dim handler = CType([Delegate].CreateDelegate(GetType(EventHandler), built, m), EventHandler)
                    AddHandler command.ExecuteAction, handler
                    workItem.AddTeardown(built, Sub() RemoveHandler command.ExecuteAction, handler)
                Next
            Next
            If type.IsDefined(GetType(SmartPartAttribute), True) Then workItem.SmartParts.Track(built)
        End Sub

    End Module

End Namespace
