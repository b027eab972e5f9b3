' Declares the designer-managed part of a Composite UI smart-part form that inherits the project's
' base form and implements IMasterSchedule. Dispose releases the designer's component container
' and then hands off to the base form's disposal. The fields hold the form's controls for
' templates, resources, language, staff, clinic and mode, a presenter reference, the current
' master schedule record and an integer color counter.
Imports TALMEBEX.Infrastructure.Interface.BaseInterfaces
Imports TALMEBEX.Infrastructure.Interface
Imports System.ComponentModel
Imports TALMEBEX.Infrastructure.Layout.WIC_VBNetCodingStandards
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Property
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.MasterSchedule.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCounties.Controller.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCounties.Controller.Interface
Imports TALMEBEX.Login.Controller.Interface.BusinessEntities
Imports TALMEBEX.Login.Controller.Interface

Imports TALMEBEX.SecurityController.Interface
Imports TALMEBEX.SecurityController.Interface.BusinessEntities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Partial Public Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IMasterSchedule

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes base disposal run even if disposing the component container
        ' throws.
        Try
            ' Components are released only on explicit disposal, when disposing is True, and not
            ' from the finalizer path; the Nothing check covers a form whose designer created no
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form is disposed last, after this form's own container has been released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach handlers to these controls, and Friend makes them
    ''' reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents btnTemplateDelete As System.Windows.Forms.Button
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents btnTemplateClear As System.Windows.Forms.Button
    Friend WithEvents btnSaveAsTemplate As System.Windows.Forms.Button
    Friend WithEvents grpMasterSchedule As System.Windows.Forms.GroupBox
    Friend WithEvents lblMasterScheduleDate As System.Windows.Forms.Label
    ''' <summary>
    ''' This label and the popup and resource list controls below are DevExpress types, while the
    ''' other labels and buttons are standard WinForms controls.
    ''' </summary>
    Friend WithEvents lblResource As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents lblStaffPerson As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents grpResources As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectAResource As System.Windows.Forms.Label
    Friend WithEvents txtResourceName As System.Windows.Forms.TextBox
    Friend WithEvents PopupContainerEdit1 As DevExpress.XtraEditors.PopupContainerEdit
    Friend WithEvents PopupContainerControlResource As DevExpress.XtraEditors.PopupContainerControl
    Friend WithEvents btnAddResource As System.Windows.Forms.Button
    Friend WithEvents cboResourceSelector As Infrastructure.Control.WICComboBox
    Friend WithEvents cboIntelligentType As Infrastructure.Control.WICComboBox
    Friend WithEvents cboLanguage As Infrastructure.Control.WICComboBox
    Friend WithEvents cboTemplate As Infrastructure.Control.WICComboBox
    Friend WithEvents cboResource As Infrastructure.Control.WICComboBox
    Friend WithEvents cboMode As Infrastructure.Control.WICComboBox
    Friend WithEvents cboLAClinic As Infrastructure.Control.WICComboBox
    Friend WithEvents cboStaffPerson As Infrastructure.Control.WICComboBox
    Friend WithEvents extBase As Infrastructure.Control.WICExtender
    Friend WithEvents ResourcesPopupCheckedListBoxControl1 As DevExpress.XtraScheduler.UI.ResourcesPopupCheckedListBoxControl
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents btnMaintainResourcesPopupClose As System.Windows.Forms.Button
    Friend WithEvents btnDeleteResource As System.Windows.Forms.Button

#Region "Declarations and Properties"

    ''' <summary>
    ''' Friend access lets code elsewhere in the assembly assign the presenter; until then the field
    ''' is Nothing.
    ''' </summary>
    Friend _presenter As MasterSchedulePresenter
#Region "BindingSources"

#End Region

#Region "MasterSchedule"
    ''' <summary>
    ''' A class-level Dim is Private; the field holds no record, Nothing, until one is assigned.
    ''' </summary>
    Dim _currentMasterScheduleRecord As cMasterSchedule
#End Region

#Region "Resources"
    ''' <summary>
    ''' Starts at zero, the default value for an Integer field.
    ''' </summary>
    Private _nextColor As Integer

#End Region

#End Region

End Class
