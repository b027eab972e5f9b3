' Stands in for DevExpress: the popup-owner contract of DevExpress.Utils.Win.
Namespace DevExpress.Utils.Win

    Public Interface IPopupControl
        ''' <summary>
        ''' The window the popup is shown in, or Nothing before it has been shown.
        ''' </summary>
        ReadOnly Property PopupWindow As Control
    End Interface

End Namespace
