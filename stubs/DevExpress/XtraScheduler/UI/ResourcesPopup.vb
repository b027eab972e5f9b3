' Stands in for DevExpress: the resource visibility drop-down of DevExpress.XtraScheduler.UI.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraScheduler.UI

    ''' <summary>
    ''' A drop-down listing the SchedulerControl's resources with check boxes: an item's check is
    ''' its resource's Visible, so unchecking one hides its column. The popup window holds a close
    ''' button, a size grip and a PopupContainerControl around the ResourcesCheckedListBoxControl,
    ''' in that order; the first two show as Properties.ShowPopupCloseButton and PopupSizeable say.
    ''' </summary>
    Public Class ResourcesPopupCheckedListBoxControl
        Inherits PopupBaseEdit

        Private ReadOnly _container As New PopupContainerControl With {.Dock = DockStyle.Fill}
        Private ReadOnly _close As New Button With {.Text = "Close", .Size = New Size(60, 20), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        Private ReadOnly _grip As New Label With {.Size = New Size(16, 16), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .Cursor = Cursors.SizeNWSE}

        Public Sub New()
            ResourcesCheckedListBoxControl = New ResourcesCheckedListBoxControl With {.Dock = DockStyle.Fill}
            _container.Controls.Add(ResourcesCheckedListBoxControl)
            AddHandler _close.Click, Sub(s, e) ClosePopup()
            AddHandler _grip.Paint, Sub(s, e) ControlPaint.DrawSizeGrip(e.Graphics, _grip.BackColor, _grip.ClientRectangle)
            AddHandler _grip.MouseMove, Sub(s, e)
                                            If e.Button = MouseButtons.Left Then _grip.Parent.Size += New Size(e.X - _grip.Width, e.Y - _grip.Height)
                                        End Sub
        End Sub

        Public Property SchedulerControl As SchedulerControl
        Public ReadOnly Property ResourcesCheckedListBoxControl As ResourcesCheckedListBoxControl

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemPopupBase
        End Function

        Protected Overrides Sub FillPopup(window As Form)
            Dim list As ResourcesCheckedListBoxControl = ResourcesCheckedListBoxControl
            list.Items.Clear()
            For Each r As Resource In If(SchedulerControl?.Storage?.Resources.Items, New ResourceCollection)
                list.Items.Add(New ResourceCheckedListBoxItem(r), r.Visible)
            Next
            _close.Visible = Properties.ShowPopupCloseButton
            _grip.Visible = Properties.PopupSizeable
            Dim footer As Integer = If(_close.Visible OrElse _grip.Visible, 22, 0)
            window.Size = New Size(Width, Math.Min(list.ItemHeight * (list.Items.Count + 1), 300) + footer)
            window.Padding = New Padding(0, 0, 0, footer)
            _close.Location = New Point(2, window.ClientSize.Height - 21)
            _grip.Location = New Point(window.ClientSize.Width - 17, window.ClientSize.Height - 17)
            window.Controls.AddRange(New Control() {_close, _grip, _container})
        End Sub
    End Class

    ''' <summary>
    ''' A checked list of ResourceCheckedListBoxItems; checking or unchecking an item sets its
    ''' resource's Visible.
    ''' </summary>
    Public Class ResourcesCheckedListBoxControl
        Inherits CheckedListBox

        ''' <summary>
        ''' This stub builds on the WinForms CheckedListBox, while the DevExpress
        ''' ResourcesCheckedListBoxControl derives from the XtraEditors CheckedListBoxControl.
        ''' </summary>
        Public Sub New()
            Items = New ResourceCheckedListBoxItemCollection(Me)
        End Sub

        Public Shadows ReadOnly Property Items As ResourceCheckedListBoxItemCollection

        Friend ReadOnly Property ListItems As ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Protected Overrides Sub OnItemCheck(e As ItemCheckEventArgs)
            MyBase.OnItemCheck(e)
            Items(e.Index).Resource.Visible = e.NewValue = CheckState.Checked
        End Sub
    End Class

    Public Class ResourceCheckedListBoxItemCollection
        Private ReadOnly _owner As ResourcesCheckedListBoxControl

        Friend Sub New(owner As ResourcesCheckedListBoxControl)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _owner.ListItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ResourceCheckedListBoxItem
            Get
                Return DirectCast(_owner.ListItems(index), ResourceCheckedListBoxItem)
            End Get
        End Property

        Public Sub Add(item As Object, isChecked As Boolean)
            DirectCast(item, ResourceCheckedListBoxItem).Owner = _owner
            _owner.ListItems.Add(item, isChecked)
        End Sub

        Public Sub Clear()
            _owner.ListItems.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A resource in a ResourcesCheckedListBoxControl; its CheckState is the item's check in the list.
    ''' </summary>
    Public Class ResourceCheckedListBoxItem
        Friend Owner As ResourcesCheckedListBoxControl

        Public Sub New(resource As Resource)
            Me.Resource = resource
        End Sub

        Public ReadOnly Property Resource As Resource

        ''' <summary>
        ''' Here the check is read from and written to the owning list, so an item not yet added has
        ''' no Owner and fails; the DevExpress CheckedListBoxItem keeps its CheckState on the item
        ''' itself.
        ''' </summary>
        Public Property CheckState As CheckState
            Get
                Return Owner.GetItemCheckState(Owner.ListItems.IndexOf(Me))
            End Get
            Set(value As CheckState)
                Owner.SetItemCheckState(Owner.ListItems.IndexOf(Me), value)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Resource.Caption
        End Function
    End Class

End Namespace
