' Stands in for DevExpress: the menu items of DevExpress.Utils.Menu.
Imports System.Collections.ObjectModel

Namespace DevExpress.Utils.Menu

    ''' <summary>
    ''' A menu entry; clicking it calls its Click handlers with the item as sender.
    ''' </summary>
    Public Class DXMenuItem
        Public Event Click As EventHandler

        Public Sub New(caption As String, Optional click As EventHandler = Nothing)
            Me.Caption = caption
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub

        Public Property Caption As String
        Public Property Tag As Object

        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class DXSubMenuItem
        Inherits DXMenuItem

        Public Sub New(Optional caption As String = "")
            MyBase.New(caption)
        End Sub

        Public ReadOnly Property Items As New Collection(Of DXMenuItem)
    End Class

End Namespace
