Imports Microsoft.Practices.CompositeUI

Namespace [Interface]

    ''' <summary>A WorkItem whose controller is built in it when the WorkItem is added to its parent.</summary>
    Public Class ControlledWorkItem(Of TController)
        Inherits WorkItem

        Public ReadOnly Property Controller As TController

        Protected Overrides Sub OnBuiltUp()
            _Controller = Items.AddNew(Of TController)()
        End Sub

    End Class

End Namespace
