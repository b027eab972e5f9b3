Namespace [Interface]

    ''' <summary>Event data whose Data a subscriber may write back for the publisher to read.</summary>
    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(data As T)
            Me.Data = data
        End Sub

        Public Property Data As T
    End Class

End Namespace
