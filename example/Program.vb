Imports System.Globalization
Imports System.Threading
Imports Microsoft.Practices.CompositeUI

''' <summary>Starts the shell: the root WorkItem, its services, the main window and the module.</summary>
Public Module Program

    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(Start())
    End Sub

    ''' <summary>Sets up the shell as Main does and shows its main window; tests start the program here.</summary>
    Public Function Start() As ShellForm
        ' The module reads some dates from en-US text, such as "6/6/2079 11:59:59".
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US")
        Dim root As New WorkItem()
        Dim translator As New Infrastructure.Library.EntityTranslatorService()
        translator.RegisterEntityTranslator(New WICAppointmentDetails.EntityTranslators.WICAppointmentDetailsDataSetTranslator())
        root.Services.Add(Of Infrastructure.Interface.Services.IEntityTranslatorService)(translator)
        root.Services.Add(Of SystemAdminSchedulerProxyService.ISystemAdminSchedulerProxyService)(New SystemAdminSchedulerProxyService.Services.SystemAdminSchedulerProxy())
        root.Services.Add(Of CodeController.Interface.Services.ICodeService)(New CodeController.Services.CodeService())
        root.Services.Add(Of ErrorMessageController.Interface.Services.IErrorMessageService)(New ErrorMessageController.Services.ErrorMessageService())
        root.Services.Add(Of LoginController.Interface.Services.ILoginService)(New LoginController.Services.LoginService())
        root.Services.Add(Of UserController.Interface.Services.IUserService)(New UserController.Services.UserService())
        root.Services.Add(Of LAClinicCountiesController.Interface.Services.ILocalAgencyService)(New LAClinicCountiesController.Services.LocalAgencyService())
        root.Services.Add(Of SecurityController.Interface.Services.ISecurityService)(New SecurityController.Services.SecurityService())
        Dim shell = root.Items.AddNew(Of ShellForm)()
        root.Workspaces.Add(shell.MainWorkspace, "MainWorkspace")
        root.Items.AddNew(Of SystemAdmin.Scheduler.ModuleInitializer)().Load()
        shell.Show()
        Return shell
    End Function

End Module
