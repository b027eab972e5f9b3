' Sets up the scheduler module when its work item runs. Translators are registered before anything
' else, and two handlers open the template form in the main workspace, one for a command and one
' for a broker event. The service, menu, toolbar and view setup steps are present but empty.
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.Commands
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.Scheduler.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Public Class ModuleController
    Inherits WorkItemController
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Registration comes first so the translator service can convert scheduler entities before any
    ''' view or service needs them.
    ''' </summary>
    Public Overrides Sub Run()

        RegisterEntityTranslators()
        AddServices()
        ExtendMenu()
        ExtendToolStrip()
        AddViews()

    End Sub
    Private Sub AddServices()

    End Sub
    Private Sub ExtendMenu()
    End Sub
    Private Sub ExtendToolStrip()
    End Sub
    Private Sub AddViews()

    End Sub
    <CommandHandler("ShowSystemAdminSchedulerMasterSchedule")> _
    Public Sub OnMasterSchedule(ByVal sender As Object, ByVal e As EventArgs)

        ShowViewInWorkspace(Of COSTemplateForm)("MainWorkspace")

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The form is shown and then removed from the work item's SmartParts,
    ''' and any exception is rethrown unchanged.
    ''' </summary>
    <EventSubscription("Master Schedule/Template", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowMasterSchedule(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' View to Start
            Dim currentView As COSTemplateForm = ShowViewInWorkspace(Of COSTemplateForm)("MainWorkspace")
            WorkItem.SmartParts.Remove(currentView)

        Catch fault As Exception
            Throw
        End Try
    End Sub


    Private Sub RegisterEntityTranslators()
        ' Passing True makes Get throw when no translator service is registered, instead of
        ' returning Nothing.
        Dim s As IEntityTranslatorService = WorkItem.Services.Get(Of IEntityTranslatorService)(True)

        s.RegisterEntityTranslator(New MasterScheduleDataSetTranslator())
        s.RegisterEntityTranslator(New MasterScheduleTranslator())
        s.RegisterEntityTranslator(New MasterScheduleColumnTranslator())
        s.RegisterEntityTranslator(New AppointmentTranslator())
        s.RegisterEntityTranslator(New ScheduleResourceTranslator())
        s.RegisterEntityTranslator(New TemplateAppointmentTranslator())
        s.RegisterEntityTranslator(New TemplateDataSetTranslator())
        s.RegisterEntityTranslator(New TemplateScheduleColumnTranslator())
        ' TemplateScheduleTranslator is built with no staff id or user list, so it falls back to
        ' LoginService for both.
        s.RegisterEntityTranslator(New TemplateScheduleTranslator())
        s.RegisterEntityTranslator(New MasterScheduleUpdateHistoryTranslator())

    End Sub
End Class
