Imports System.ComponentModel

Public Class MasterScheduleOrig
    Private _presenter As MasterSchedulePresenter = Nothing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()


    End Sub
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' The presenter is told the view is ready before the Load event handlers run.
        _presenter.OnViewReady()

        MyBase.OnLoad(e)

    End Sub

End Class
