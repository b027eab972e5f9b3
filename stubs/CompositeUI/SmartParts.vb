' Stand-in for the Composite UI Application Block's smart parts and the workspace interface.
Namespace Microsoft.Practices.CompositeUI.SmartParts

    ''' <summary>Marks a view that is tracked in the SmartParts of the WorkItem it is built in.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class

    Public Interface IWorkspace
        Sub Show(smartPart As Object)
        Sub Close(smartPart As Object)
    End Interface

End Namespace
