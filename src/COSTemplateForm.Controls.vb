Partial Public Class COSTemplateForm
   Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

    ''' <summary>
    ''' Each control field is Nothing until an instance is assigned to it. Because each is declared
    ''' WithEvents, assigning a new instance moves any Handles-clause handlers in this class onto it
    ''' and off the old one.
    ''' </summary>
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents chkSaturdays As System.Windows.Forms.CheckBox
    Friend WithEvents grpTemplate As System.Windows.Forms.GroupBox
    Friend WithEvents btnTemplateSaveas As System.Windows.Forms.Button
    Friend WithEvents btnTemplateApply As System.Windows.Forms.Button
    ''' <summary>
    ''' A MaskedTextBox checks keystrokes against its Mask, and depending on TextMaskFormat its Text
    ''' can include mask literals, so parse it with that in mind.
    ''' </summary>
    Friend WithEvents txtTheNextXDays As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtHolidayName As System.Windows.Forms.TextBox
    Friend WithEvents txtClosedReason As System.Windows.Forms.TextBox
    Friend WithEvents TimeEditClose As TALMEBEX.Infrastructure.Control.WICTimeEditor
    Friend WithEvents chkWednesdays As System.Windows.Forms.CheckBox
    Friend WithEvents chkMondays As System.Windows.Forms.CheckBox
    Friend WithEvents chkTuesdays As System.Windows.Forms.CheckBox
    Friend WithEvents chkFridays As System.Windows.Forms.CheckBox
    Friend WithEvents grpColumn As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteColumn As System.Windows.Forms.Button
    Friend WithEvents btnAddColumn As System.Windows.Forms.Button
    Friend WithEvents chkThursdays As System.Windows.Forms.CheckBox
    Friend WithEvents chkSundays As System.Windows.Forms.CheckBox
    Friend WithEvents TimeEditOpen As TALMEBEX.Infrastructure.Control.WICTimeEditor
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents rdbHoliday As System.Windows.Forms.RadioButton
    Friend WithEvents rdbClosed As System.Windows.Forms.RadioButton
    Friend WithEvents rdbOpen As System.Windows.Forms.RadioButton
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents DateNavigator1 As DevExpress.XtraScheduler.DateNavigator
    ''' <summary>
    ''' Unlike the Friend fields, this one is Private, so only code in this class, across all its
    ''' partial files, can reach the scheduler directly.
    ''' </summary>
    Private WithEvents SchedulerControl As DevExpress.XtraScheduler.SchedulerControl
    Friend WithEvents SchedulerStorage1 As DevExpress.XtraScheduler.SchedulerStorage
    Friend WithEvents grpCopyThisDay As System.Windows.Forms.GroupBox
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    ''' <summary>
    ''' ColorEdit returns its pick as a System.Drawing.Color through its Color property.
    ''' </summary>
    Friend WithEvents ColorEdit1 As DevExpress.XtraEditors.ColorEdit
    Friend WithEvents lblCopyEnding As System.Windows.Forms.Label
    ''' <summary>
    ''' A DateEdit can be left empty, and its EditValue is then Nothing, so code reading the copy
    ''' range should allow for that.
    ''' </summary>
    Friend WithEvents DateEditCopyEnd As DevExpress.XtraEditors.DateEdit
    Friend WithEvents DateEditCopyStart As DevExpress.XtraEditors.DateEdit
    Friend WithEvents rdoCopyStarttoEnd As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCopyToTheNext As System.Windows.Forms.RadioButton
    Friend WithEvents grpOpenCloseHolidy As System.Windows.Forms.GroupBox
    Friend WithEvents lblCopyStarting As System.Windows.Forms.Label
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
End Class
