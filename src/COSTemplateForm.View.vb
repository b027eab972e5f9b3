Imports Microsoft.Practices.CompositeUI.SmartParts

Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder

Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.Scheduler.Interface
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.Entities

Imports DevExpress.XtraEditors
Imports DevExpress.XtraScheduler.UI
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports System.Windows.Forms
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports DevExpress.XtraScheduler
Imports TALMEBEX.SecurityController.Interface.BusinessEntities

Partial Public Class COSTemplateForm
    Inherits BaseClass_Form
    Implements IMasterSchedule

#Region "Controls"

#End Region

#Region "Declarations"

#End Region

#Region "Interface-Published Events"

    ''' <summary>
    ''' Global scope sends the messages to every subscriber of the "ShowMessages" topic in the
    ''' application, not only those in this form's work item.
    ''' </summary>
    <EventPublication("ShowMessages", PublicationScope.[Global])> Public Event SendMessages As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage)))

#End Region

#Region "Interface-Implemented Methods: IMasterSchedule"

    ''' <summary>Remove all controls from view</summary>
    Public Sub Disable() Implements IMasterSchedule.Disable

        ' Only direct children are hidden; controls nested in group boxes disappear with their
        ' container, and nothing is removed from the collection.
        For Each ctl As Control In Me.Controls
            ctl.Visible = False
        Next ctl

    End Sub

    ''' <summary>Tells whether the view runs in master schedule mode</summary>
    Public ReadOnly Property MasterScheduleMode As Boolean
        Get
            Return _masterScheduleMode
        End Get
    End Property

#End Region

#Region "Internal Methods"

    ''' <summary>Handles the load of the form by calling for the
    ''' presenters OnViewReady method. The presenter is responsible
    ''' for loading the view with the required model data</summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Kept hidden while the presenter fills the view, so the scheduler appears only if
        ' SetSchedulerVisibility shows it afterwards.
        SchedulerControl.Visible = False
        _presenter.OnViewReady()
        ' The day shown at the start is loaded as a picked day is.
        SchedulerControl_VisibleIntervalChanged(SchedulerControl, System.EventArgs.Empty)
        SetSchedulerVisibility()
        ' Runs after OnViewReady so the clinic id read from the presenter reflects the data the
        ' presenter has just loaded.
        cboLAClinic.SelectedValue = _presenter.SelectedClinicId
        ' Called last because the base OnLoad raises the Load event, so Load handlers see the view
        ' already filled and the clinic selected.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Setup the members</summary>
    <CreateNew()> Public WriteOnly Property Presenter() As MasterSchedulePresenter
        Set(ByVal value As MasterSchedulePresenter)
            ' With CreateNew, ObjectBuilder supplies a new presenter for each form, so this view
            ' never shares one with another view.
            _presenter = value
            ' Links the presenter back to this view so OnViewReady can fill it.
            _presenter.View = Me
        End Set
    End Property

#End Region

End Class
