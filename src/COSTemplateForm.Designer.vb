Partial Class COSTemplateForm
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim TimeRuler1 As DevExpress.XtraScheduler.TimeRuler = New DevExpress.XtraScheduler.TimeRuler
        Dim TimeRuler2 As DevExpress.XtraScheduler.TimeRuler = New DevExpress.XtraScheduler.TimeRuler
        Me.btnCopy = New System.Windows.Forms.Button
        Me.chkSaturdays = New System.Windows.Forms.CheckBox
        Me.grpTemplate = New System.Windows.Forms.GroupBox
        Me.cboTemplate = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.btnTemplateClear = New System.Windows.Forms.Button
        Me.lblTemplateName = New System.Windows.Forms.Label
        Me.btnTemplateDelete = New System.Windows.Forms.Button
        Me.btnTemplateSaveas = New System.Windows.Forms.Button
        Me.btnTemplateApply = New System.Windows.Forms.Button
        Me.txtTheNextXDays = New System.Windows.Forms.MaskedTextBox
        Me.txtHolidayName = New System.Windows.Forms.TextBox
        Me.txtClosedReason = New System.Windows.Forms.TextBox
        Me.TimeEditClose = New TALMEBEX.Infrastructure.Control.WICTimeEditor
        Me.chkWednesdays = New System.Windows.Forms.CheckBox
        Me.chkMondays = New System.Windows.Forms.CheckBox
        Me.chkTuesdays = New System.Windows.Forms.CheckBox
        Me.chkFridays = New System.Windows.Forms.CheckBox
        Me.grpColumn = New System.Windows.Forms.GroupBox
        Me.cboResource = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblResource = New DevExpress.XtraEditors.LabelControl
        Me.btnDeleteColumn = New System.Windows.Forms.Button
        Me.btnAddColumn = New System.Windows.Forms.Button
        Me.lbl8 = New System.Windows.Forms.Label
        Me.ColorEdit1 = New DevExpress.XtraEditors.ColorEdit
        Me.chkThursdays = New System.Windows.Forms.CheckBox
        Me.chkSundays = New System.Windows.Forms.CheckBox
        Me.TimeEditOpen = New TALMEBEX.Infrastructure.Control.WICTimeEditor
        Me.lbl5 = New System.Windows.Forms.Label
        Me.rdbHoliday = New System.Windows.Forms.RadioButton
        Me.rdbClosed = New System.Windows.Forms.RadioButton
        Me.rdbOpen = New System.Windows.Forms.RadioButton
        Me.btnClear = New System.Windows.Forms.Button
        Me.lbl2 = New System.Windows.Forms.Label
        Me.DateNavigator1 = New DevExpress.XtraScheduler.DateNavigator
        Me.SchedulerControl = New DevExpress.XtraScheduler.SchedulerControl
        Me.SchedulerStorage1 = New DevExpress.XtraScheduler.SchedulerStorage(Me.components)
        Me.grpCopyThisDay = New System.Windows.Forms.GroupBox
        Me.lblCopyStarting = New System.Windows.Forms.Label
        Me.lblCopyEnding = New System.Windows.Forms.Label
        Me.DateEditCopyEnd = New DevExpress.XtraEditors.DateEdit
        Me.DateEditCopyStart = New DevExpress.XtraEditors.DateEdit
        Me.rdoCopyStarttoEnd = New System.Windows.Forms.RadioButton
        Me.lbl9 = New System.Windows.Forms.Label
        Me.rdoCopyToTheNext = New System.Windows.Forms.RadioButton
        Me.grpOpenCloseHolidy = New System.Windows.Forms.GroupBox
        Me.lbl1 = New System.Windows.Forms.Label
        Me.btnSaveAsTemplate = New System.Windows.Forms.Button
        Me.grpMasterSchedule = New System.Windows.Forms.GroupBox
        Me.lblMasterScheduleDate = New System.Windows.Forms.Label
        Me.lblLanguage = New System.Windows.Forms.Label
        Me.lblStaffPerson = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.grpResources = New System.Windows.Forms.GroupBox
        Me.PopupContainerEdit1 = New DevExpress.XtraEditors.PopupContainerEdit
        Me.PopupContainerControlResource = New DevExpress.XtraEditors.PopupContainerControl
        Me.btnMaintainResourcesPopupClose = New System.Windows.Forms.Button
        Me.cboStaffPerson = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboResourceSelector = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboIntelligentType = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboLanguage = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.btnAddResource = New System.Windows.Forms.Button
        Me.txtResourceName = New System.Windows.Forms.TextBox
        Me.lblSelectAResource = New System.Windows.Forms.Label
        Me.cboMode = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboLAClinic = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.ResourcesPopupCheckedListBoxControl1 = New DevExpress.XtraScheduler.UI.ResourcesPopupCheckedListBoxControl
        Me.btnDeleteResource = New System.Windows.Forms.Button
        Me.grpTemplate.SuspendLayout()
        CType(Me.TimeEditClose.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpColumn.SuspendLayout()
        CType(Me.ColorEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeEditOpen.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateNavigator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SchedulerControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SchedulerStorage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCopyThisDay.SuspendLayout()
        CType(Me.DateEditCopyEnd.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditCopyEnd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditCopyStart.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditCopyStart.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOpenCloseHolidy.SuspendLayout()
        Me.grpMasterSchedule.SuspendLayout()
        Me.grpResources.SuspendLayout()
        CType(Me.PopupContainerEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupContainerControlResource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PopupContainerControlResource.SuspendLayout()
        CType(Me.ResourcesPopupCheckedListBoxControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        MyBase.SuspendLayout()
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.Location = New System.Drawing.Point(8652, 8938)
        Me.extBase.SetNeverResize(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.UseMnemonic = False
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.Location = New System.Drawing.Point(8659, 9022)
        Me.extBase.SetNeverResize(Me.lblModifiedUser, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.UseMnemonic = False
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.String)
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(9, 196)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(164, 23)
        Me.btnCopy.TabIndex = 12
        Me.btnCopy.Text = "Copy"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'chkSaturdays
        '
        Me.chkSaturdays.AutoSize = True
        Me.chkSaturdays.Location = New System.Drawing.Point(99, 135)
        Me.chkSaturdays.Name = "chkSaturdays"
        Me.chkSaturdays.Size = New System.Drawing.Size(73, 17)
        Me.chkSaturdays.TabIndex = 10
        Me.chkSaturdays.Text = "Saturdays"
        Me.chkSaturdays.UseVisualStyleBackColor = True
        '
        'grpTemplate
        '
        Me.grpTemplate.Controls.Add(Me.cboTemplate)
        Me.grpTemplate.Controls.Add(Me.btnTemplateClear)
        Me.grpTemplate.Controls.Add(Me.lblTemplateName)
        Me.grpTemplate.Controls.Add(Me.btnTemplateDelete)
        Me.grpTemplate.Controls.Add(Me.btnTemplateSaveas)
        Me.grpTemplate.Controls.Add(Me.btnTemplateApply)
        Me.grpTemplate.Location = New System.Drawing.Point(124, 450)
        Me.grpTemplate.Name = "grpTemplate"
        Me.grpTemplate.Size = New System.Drawing.Size(215, 78)
        Me.grpTemplate.TabIndex = 6
        Me.grpTemplate.TabStop = False
        Me.grpTemplate.Text = "Template"
        '
        'cboTemplate
        '
        Me.cboTemplate.AllowNull = False
        Me.cboTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplate.FormattingEnabled = True
        Me.cboTemplate.Location = New System.Drawing.Point(46, 19)
        Me.cboTemplate.MaxLength = 100
        Me.cboTemplate.MyActiveList = Nothing
        Me.cboTemplate.MyList = Nothing
        Me.cboTemplate.Name = "cboTemplate"
        Me.cboTemplate.ReadOnly = False
        Me.cboTemplate.Size = New System.Drawing.Size(163, 21)
        Me.cboTemplate.TabIndex = 0
        Me.cboTemplate.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'btnTemplateClear
        '
        Me.btnTemplateClear.Location = New System.Drawing.Point(146, 46)
        Me.btnTemplateClear.Name = "btnTemplateClear"
        Me.hpHelp.SetShowHelp(Me.btnTemplateClear, True)
        Me.btnTemplateClear.Size = New System.Drawing.Size(65, 23)
        Me.btnTemplateClear.TabIndex = 4
        Me.btnTemplateClear.Text = "C&lear"
        Me.btnTemplateClear.UseVisualStyleBackColor = True
        '
        'lblTemplateName
        '
        Me.lblTemplateName.AutoSize = True
        Me.lblTemplateName.Location = New System.Drawing.Point(6, 23)
        Me.lblTemplateName.Name = "lblTemplateName"
        Me.extBase.SetNeverResize(Me.lblTemplateName, False)
        Me.extBase.SetRequired(Me.lblTemplateName, False)
        Me.lblTemplateName.Size = New System.Drawing.Size(34, 13)
        Me.lblTemplateName.TabIndex = 9
        Me.lblTemplateName.Text = "Name"
        Me.lblTemplateName.UseMnemonic = False
        '
        'btnTemplateDelete
        '
        Me.btnTemplateDelete.Location = New System.Drawing.Point(4, 46)
        Me.btnTemplateDelete.Name = "btnTemplateDelete"
        Me.btnTemplateDelete.Size = New System.Drawing.Size(65, 23)
        Me.btnTemplateDelete.TabIndex = 1
        Me.btnTemplateDelete.Text = "Remove"
        Me.btnTemplateDelete.UseVisualStyleBackColor = True
        '
        'btnTemplateSaveas
        '
        Me.btnTemplateSaveas.Location = New System.Drawing.Point(75, 46)
        Me.btnTemplateSaveas.Name = "btnTemplateSaveas"
        Me.btnTemplateSaveas.Size = New System.Drawing.Size(64, 23)
        Me.btnTemplateSaveas.TabIndex = 3
        Me.btnTemplateSaveas.Text = "Copy"
        Me.btnTemplateSaveas.UseVisualStyleBackColor = True
        '
        'btnTemplateApply
        '
        Me.btnTemplateApply.Location = New System.Drawing.Point(70, 46)
        Me.btnTemplateApply.Name = "btnTemplateApply"
        Me.btnTemplateApply.Size = New System.Drawing.Size(75, 23)
        Me.btnTemplateApply.TabIndex = 2
        Me.btnTemplateApply.Text = "Appl&y"
        Me.btnTemplateApply.UseVisualStyleBackColor = True
        '
        'txtTheNextXDays
        '
        Me.txtTheNextXDays.HidePromptOnLeave = True
        Me.txtTheNextXDays.Location = New System.Drawing.Point(85, 21)
        Me.txtTheNextXDays.Mask = "##"
        Me.txtTheNextXDays.Name = "txtTheNextXDays"
        Me.txtTheNextXDays.Size = New System.Drawing.Size(20, 20)
        Me.txtTheNextXDays.TabIndex = 1
        '
        'txtHolidayName
        '
        Me.extBase.SetCanBeNegative(Me.txtHolidayName, False)
        Me.extBase.SetIntegerLength(Me.txtHolidayName, CType(0, Byte))
        Me.txtHolidayName.Location = New System.Drawing.Point(473, 11)
        Me.txtHolidayName.MaxLength = 30
        Me.txtHolidayName.Name = "txtHolidayName"
        Me.txtHolidayName.Size = New System.Drawing.Size(90, 20)
        Me.txtHolidayName.TabIndex = 6
        Me.extBase.SetValueType(Me.txtHolidayName, TALMEBEX.Infrastructure.Control.AcceptedType.String)
        '
        'txtClosedReason
        '
        Me.extBase.SetCanBeNegative(Me.txtClosedReason, False)
        Me.extBase.SetIntegerLength(Me.txtClosedReason, CType(0, Byte))
        Me.txtClosedReason.Location = New System.Drawing.Point(314, 11)
        Me.txtClosedReason.MaxLength = 30
        Me.txtClosedReason.Name = "txtClosedReason"
        Me.txtClosedReason.Size = New System.Drawing.Size(90, 20)
        Me.txtClosedReason.TabIndex = 4
        Me.extBase.SetValueType(Me.txtClosedReason, TALMEBEX.Infrastructure.Control.AcceptedType.String)
        '
        'TimeEditClose
        '
        Me.TimeEditClose.EditValue = New Date(2007, 7, 30, 17, 0, 0, 0)
        Me.TimeEditClose.Location = New System.Drawing.Point(168, 11)
        Me.TimeEditClose.Name = "TimeEditClose"
        Me.TimeEditClose.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.TimeEditClose.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.TimeEditClose.Properties.DisplayFormat.FormatString = "d"
        Me.TimeEditClose.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.TimeEditClose.Properties.EditFormat.FormatString = "d"
        Me.TimeEditClose.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.TimeEditClose.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.TimeEditClose.Properties.Mask.EditMask = "hh:mm tt"
        Me.TimeEditClose.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTimeAdvancingCaret
        Me.TimeEditClose.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.TimeEditClose.Readonly = False
        Me.TimeEditClose.Size = New System.Drawing.Size(83, 20)
        Me.TimeEditClose.TabIndex = 2
        '
        'chkWednesdays
        '
        Me.chkWednesdays.AutoSize = True
        Me.chkWednesdays.Location = New System.Drawing.Point(11, 153)
        Me.chkWednesdays.Name = "chkWednesdays"
        Me.chkWednesdays.Size = New System.Drawing.Size(88, 17)
        Me.chkWednesdays.TabIndex = 7
        Me.chkWednesdays.Text = "Wednesdays"
        Me.chkWednesdays.UseVisualStyleBackColor = True
        '
        'chkMondays
        '
        Me.chkMondays.AutoSize = True
        Me.chkMondays.Location = New System.Drawing.Point(11, 117)
        Me.chkMondays.Name = "chkMondays"
        Me.chkMondays.Size = New System.Drawing.Size(69, 17)
        Me.chkMondays.TabIndex = 5
        Me.chkMondays.Text = "Mondays"
        Me.chkMondays.UseVisualStyleBackColor = True
        '
        'chkTuesdays
        '
        Me.chkTuesdays.AutoSize = True
        Me.chkTuesdays.Location = New System.Drawing.Point(11, 135)
        Me.chkTuesdays.Name = "chkTuesdays"
        Me.chkTuesdays.Size = New System.Drawing.Size(72, 17)
        Me.chkTuesdays.TabIndex = 6
        Me.chkTuesdays.Text = "Tuesdays"
        Me.chkTuesdays.UseVisualStyleBackColor = True
        '
        'chkFridays
        '
        Me.chkFridays.AutoSize = True
        Me.chkFridays.Location = New System.Drawing.Point(99, 117)
        Me.chkFridays.Name = "chkFridays"
        Me.chkFridays.Size = New System.Drawing.Size(59, 17)
        Me.chkFridays.TabIndex = 9
        Me.chkFridays.Text = "Fridays"
        Me.chkFridays.UseVisualStyleBackColor = True
        '
        'grpColumn
        '
        Me.grpColumn.Controls.Add(Me.cboResource)
        Me.grpColumn.Controls.Add(Me.lblResource)
        Me.grpColumn.Controls.Add(Me.btnDeleteColumn)
        Me.grpColumn.Controls.Add(Me.btnAddColumn)
        Me.grpColumn.Location = New System.Drawing.Point(527, 450)
        Me.grpColumn.Name = "grpColumn"
        Me.grpColumn.Size = New System.Drawing.Size(244, 78)
        Me.grpColumn.TabIndex = 8
        Me.grpColumn.TabStop = False
        Me.grpColumn.Text = "Column"
        '
        'cboResource
        '
        Me.cboResource.AllowNull = False
        Me.cboResource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResource.FormattingEnabled = True
        Me.cboResource.Location = New System.Drawing.Point(58, 19)
        Me.cboResource.MyActiveList = Nothing
        Me.cboResource.MyList = Nothing
        Me.cboResource.Name = "cboResource"
        Me.cboResource.ReadOnly = False
        Me.cboResource.Size = New System.Drawing.Size(172, 21)
        Me.cboResource.TabIndex = 0
        Me.cboResource.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'lblResource
        '
        Me.lblResource.Location = New System.Drawing.Point(7, 23)
        Me.lblResource.Name = "lblResource"
        Me.lblResource.Size = New System.Drawing.Size(45, 13)
        Me.lblResource.TabIndex = 22
        Me.lblResource.Text = "Resource"
        '
        'btnDeleteColumn
        '
        Me.btnDeleteColumn.Location = New System.Drawing.Point(132, 46)
        Me.btnDeleteColumn.Name = "btnDeleteColumn"
        Me.btnDeleteColumn.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteColumn.TabIndex = 2
        Me.btnDeleteColumn.Text = "Remove"
        Me.btnDeleteColumn.UseVisualStyleBackColor = True
        '
        'btnAddColumn
        '
        Me.btnAddColumn.Location = New System.Drawing.Point(51, 46)
        Me.btnAddColumn.Name = "btnAddColumn"
        Me.btnAddColumn.Size = New System.Drawing.Size(75, 23)
        Me.btnAddColumn.TabIndex = 1
        Me.btnAddColumn.Text = "New"
        Me.btnAddColumn.UseVisualStyleBackColor = True
        '
        'lbl8
        '
        Me.lbl8.AutoSize = True
        Me.lbl8.Location = New System.Drawing.Point(237, 545)
        Me.lbl8.Name = "lbl8"
        Me.extBase.SetNeverResize(Me.lbl8, False)
        Me.extBase.SetRequired(Me.lbl8, False)
        Me.lbl8.Size = New System.Drawing.Size(32, 13)
        Me.lbl8.TabIndex = 58
        Me.lbl8.Text = "Color"
        Me.lbl8.UseMnemonic = False
        Me.lbl8.Visible = False
        '
        'ColorEdit1
        '
        Me.ColorEdit1.EditValue = System.Drawing.Color.Empty
        Me.ColorEdit1.Location = New System.Drawing.Point(144, 542)
        Me.ColorEdit1.Name = "ColorEdit1"
        Me.ColorEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ColorEdit1.Size = New System.Drawing.Size(81, 20)
        Me.ColorEdit1.TabIndex = 57
        Me.ColorEdit1.TabStop = False
        Me.ColorEdit1.Visible = False
        '
        'chkThursdays
        '
        Me.chkThursdays.AutoSize = True
        Me.chkThursdays.Location = New System.Drawing.Point(11, 172)
        Me.chkThursdays.Name = "chkThursdays"
        Me.chkThursdays.Size = New System.Drawing.Size(75, 17)
        Me.chkThursdays.TabIndex = 8
        Me.chkThursdays.Text = "Thursdays"
        Me.chkThursdays.UseVisualStyleBackColor = True
        '
        'chkSundays
        '
        Me.chkSundays.AutoSize = True
        Me.chkSundays.Location = New System.Drawing.Point(99, 153)
        Me.chkSundays.Name = "chkSundays"
        Me.chkSundays.Size = New System.Drawing.Size(67, 17)
        Me.chkSundays.TabIndex = 11
        Me.chkSundays.Text = "Sundays"
        Me.chkSundays.UseVisualStyleBackColor = True
        '
        'TimeEditOpen
        '
        Me.TimeEditOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeEditOpen.EditValue = New Date(2007, 7, 30, 9, 0, 0, 0)
        Me.TimeEditOpen.Location = New System.Drawing.Point(63, 11)
        Me.TimeEditOpen.Name = "TimeEditOpen"
        Me.TimeEditOpen.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.TimeEditOpen.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.TimeEditOpen.Properties.DisplayFormat.FormatString = "d"
        Me.TimeEditOpen.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.TimeEditOpen.Properties.EditFormat.FormatString = "d"
        Me.TimeEditOpen.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.TimeEditOpen.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.TimeEditOpen.Properties.Mask.EditMask = "hh:mm tt"
        Me.TimeEditOpen.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTimeAdvancingCaret
        Me.TimeEditOpen.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.TimeEditOpen.Readonly = False
        Me.TimeEditOpen.Size = New System.Drawing.Size(84, 20)
        Me.TimeEditOpen.TabIndex = 1
        '
        'lbl5
        '
        Me.lbl5.AutoSize = True
        Me.lbl5.Location = New System.Drawing.Point(150, 15)
        Me.lbl5.Name = "lbl5"
        Me.extBase.SetNeverResize(Me.lbl5, False)
        Me.extBase.SetRequired(Me.lbl5, False)
        Me.lbl5.Size = New System.Drawing.Size(17, 13)
        Me.lbl5.TabIndex = 49
        Me.lbl5.Text = "to"
        Me.lbl5.UseMnemonic = False
        '
        'rdbHoliday
        '
        Me.rdbHoliday.AutoSize = True
        Me.rdbHoliday.Location = New System.Drawing.Point(411, 13)
        Me.rdbHoliday.Name = "rdbHoliday"
        Me.rdbHoliday.Size = New System.Drawing.Size(60, 17)
        Me.rdbHoliday.TabIndex = 5
        Me.rdbHoliday.Text = "Holiday"
        Me.extBase.SetToggle(Me.rdbHoliday, False)
        Me.rdbHoliday.UseVisualStyleBackColor = True
        '
        'rdbClosed
        '
        Me.rdbClosed.AutoSize = True
        Me.rdbClosed.Location = New System.Drawing.Point(256, 13)
        Me.rdbClosed.Name = "rdbClosed"
        Me.rdbClosed.Size = New System.Drawing.Size(57, 17)
        Me.rdbClosed.TabIndex = 3
        Me.rdbClosed.Text = "Closed"
        Me.extBase.SetToggle(Me.rdbClosed, False)
        Me.rdbClosed.UseVisualStyleBackColor = True
        '
        'rdbOpen
        '
        Me.rdbOpen.AutoSize = True
        Me.rdbOpen.Checked = True
        Me.rdbOpen.Location = New System.Drawing.Point(11, 13)
        Me.rdbOpen.Name = "rdbOpen"
        Me.rdbOpen.Size = New System.Drawing.Size(51, 17)
        Me.rdbOpen.TabIndex = 0
        Me.rdbOpen.TabStop = True
        Me.rdbOpen.Text = "Open"
        Me.extBase.SetToggle(Me.rdbOpen, False)
        Me.rdbOpen.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(8, 46)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(106, 23)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "C&lear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(7, 55)
        Me.lbl2.Name = "lbl2"
        Me.extBase.SetNeverResize(Me.lbl2, False)
        Me.extBase.SetRequired(Me.lbl2, False)
        Me.lbl2.Size = New System.Drawing.Size(47, 13)
        Me.lbl2.TabIndex = 1
        Me.lbl2.Text = "LA/Clinic"
        Me.lbl2.UseMnemonic = False
        '
        'DateNavigator1
        '
        Me.DateNavigator1.HotDate = Nothing
        Me.DateNavigator1.Location = New System.Drawing.Point(3, 75)
        Me.DateNavigator1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Style3D
        Me.DateNavigator1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.DateNavigator1.Name = "DateNavigator1"
        Me.DateNavigator1.SchedulerControl = Me.SchedulerControl
        Me.DateNavigator1.Size = New System.Drawing.Size(179, 140)
        Me.DateNavigator1.TabIndex = 3
        '
        'SchedulerControl
        '
        Me.SchedulerControl.GroupType = DevExpress.XtraScheduler.SchedulerGroupType.Resource
        Me.SchedulerControl.Location = New System.Drawing.Point(188, 75)
        Me.SchedulerControl.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Style3D
        Me.SchedulerControl.LookAndFeel.UseDefaultLookAndFeel = False
        Me.SchedulerControl.Name = "SchedulerControl"
        Me.SchedulerControl.OptionsBehavior.SelectOnRightClick = True
        Me.SchedulerControl.ResourceNavigator.Visibility = DevExpress.XtraScheduler.ResourceNavigatorVisibility.Always
        Me.SchedulerControl.Size = New System.Drawing.Size(585, 350)
        Me.SchedulerControl.Start = New Date(2007, 7, 30, 0, 0, 0, 0)
        Me.SchedulerControl.Storage = Me.SchedulerStorage1
        Me.SchedulerControl.TabIndex = 9
        Me.SchedulerControl.Text = "SchedulerControl"
        Me.SchedulerControl.Views.DayView.TimeRulers.Add(TimeRuler1)
        CType(Me.SchedulerControl.Views.WorkWeekView, DevExpress.XtraScheduler.DayView).TimeRulers.Add(TimeRuler2)
        '
        'grpCopyThisDay
        '
        Me.grpCopyThisDay.Controls.Add(Me.lblCopyStarting)
        Me.grpCopyThisDay.Controls.Add(Me.lblCopyEnding)
        Me.grpCopyThisDay.Controls.Add(Me.DateEditCopyEnd)
        Me.grpCopyThisDay.Controls.Add(Me.DateEditCopyStart)
        Me.grpCopyThisDay.Controls.Add(Me.rdoCopyStarttoEnd)
        Me.grpCopyThisDay.Controls.Add(Me.txtTheNextXDays)
        Me.grpCopyThisDay.Controls.Add(Me.btnCopy)
        Me.grpCopyThisDay.Controls.Add(Me.chkSaturdays)
        Me.grpCopyThisDay.Controls.Add(Me.chkFridays)
        Me.grpCopyThisDay.Controls.Add(Me.chkThursdays)
        Me.grpCopyThisDay.Controls.Add(Me.chkTuesdays)
        Me.grpCopyThisDay.Controls.Add(Me.chkWednesdays)
        Me.grpCopyThisDay.Controls.Add(Me.chkMondays)
        Me.grpCopyThisDay.Controls.Add(Me.chkSundays)
        Me.grpCopyThisDay.Controls.Add(Me.lbl9)
        Me.grpCopyThisDay.Controls.Add(Me.rdoCopyToTheNext)
        Me.grpCopyThisDay.Location = New System.Drawing.Point(3, 219)
        Me.grpCopyThisDay.Name = "grpCopyThisDay"
        Me.grpCopyThisDay.Size = New System.Drawing.Size(180, 232)
        Me.grpCopyThisDay.TabIndex = 4
        Me.grpCopyThisDay.TabStop = False
        Me.grpCopyThisDay.Text = "Copy this day"
        '
        'lblCopyStarting
        '
        Me.lblCopyStarting.AutoSize = True
        Me.lblCopyStarting.Location = New System.Drawing.Point(11, 69)
        Me.lblCopyStarting.Name = "lblCopyStarting"
        Me.extBase.SetNeverResize(Me.lblCopyStarting, False)
        Me.extBase.SetRequired(Me.lblCopyStarting, False)
        Me.lblCopyStarting.Size = New System.Drawing.Size(45, 13)
        Me.lblCopyStarting.TabIndex = 52
        Me.lblCopyStarting.Text = "Starting"
        Me.lblCopyStarting.UseMnemonic = False
        '
        'lblCopyEnding
        '
        Me.lblCopyEnding.AutoSize = True
        Me.lblCopyEnding.Location = New System.Drawing.Point(13, 93)
        Me.lblCopyEnding.Name = "lblCopyEnding"
        Me.extBase.SetNeverResize(Me.lblCopyEnding, False)
        Me.extBase.SetRequired(Me.lblCopyEnding, False)
        Me.lblCopyEnding.Size = New System.Drawing.Size(39, 13)
        Me.lblCopyEnding.TabIndex = 51
        Me.lblCopyEnding.Text = "Ending"
        Me.lblCopyEnding.UseMnemonic = False
        '
        'DateEditCopyEnd
        '
        Me.DateEditCopyEnd.EditValue = Nothing
        Me.DateEditCopyEnd.Location = New System.Drawing.Point(59, 90)
        Me.DateEditCopyEnd.Name = "DateEditCopyEnd"
        Me.DateEditCopyEnd.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.DateEditCopyEnd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditCopyEnd.Properties.DisplayFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditCopyEnd.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditCopyEnd.Properties.EditFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditCopyEnd.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditCopyEnd.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered
        Me.DateEditCopyEnd.Properties.Mask.BeepOnError = True
        Me.DateEditCopyEnd.Properties.Mask.EditMask = "MM/dd/yyyy"
        Me.DateEditCopyEnd.Properties.Mask.IgnoreMaskBlank = False
        Me.DateEditCopyEnd.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.DateEditCopyEnd.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.DateEditCopyEnd.Size = New System.Drawing.Size(113, 20)
        Me.DateEditCopyEnd.TabIndex = 4
        '
        'DateEditCopyStart
        '
        Me.DateEditCopyStart.EditValue = Nothing
        Me.DateEditCopyStart.Location = New System.Drawing.Point(59, 66)
        Me.DateEditCopyStart.Name = "DateEditCopyStart"
        Me.DateEditCopyStart.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.DateEditCopyStart.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditCopyStart.Properties.DisplayFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditCopyStart.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.DateEditCopyStart.Properties.EditFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditCopyStart.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditCopyStart.Properties.Mask.BeepOnError = True
        Me.DateEditCopyStart.Properties.Mask.EditMask = "MM/dd/yyyy"
        Me.DateEditCopyStart.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.DateEditCopyStart.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.DateEditCopyStart.Size = New System.Drawing.Size(114, 20)
        Me.DateEditCopyStart.TabIndex = 3
        '
        'rdoCopyStarttoEnd
        '
        Me.rdoCopyStarttoEnd.AutoSize = True
        Me.rdoCopyStarttoEnd.Location = New System.Drawing.Point(7, 44)
        Me.rdoCopyStarttoEnd.Name = "rdoCopyStarttoEnd"
        Me.rdoCopyStarttoEnd.Size = New System.Drawing.Size(130, 17)
        Me.rdoCopyStarttoEnd.TabIndex = 2
        Me.rdoCopyStarttoEnd.Text = "To every selected day"
        Me.extBase.SetToggle(Me.rdoCopyStarttoEnd, False)
        Me.rdoCopyStarttoEnd.UseVisualStyleBackColor = True
        '
        'lbl9
        '
        Me.lbl9.AutoSize = True
        Me.lbl9.Location = New System.Drawing.Point(105, 24)
        Me.lbl9.Name = "lbl9"
        Me.extBase.SetNeverResize(Me.lbl9, False)
        Me.extBase.SetRequired(Me.lbl9, False)
        Me.lbl9.Size = New System.Drawing.Size(73, 13)
        Me.lbl9.TabIndex = 1
        Me.lbl9.Text = "selected days"
        Me.lbl9.UseMnemonic = False
        '
        'rdoCopyToTheNext
        '
        Me.rdoCopyToTheNext.AutoSize = True
        Me.rdoCopyToTheNext.Checked = True
        Me.rdoCopyToTheNext.Location = New System.Drawing.Point(7, 22)
        Me.rdoCopyToTheNext.Name = "rdoCopyToTheNext"
        Me.rdoCopyToTheNext.Size = New System.Drawing.Size(79, 17)
        Me.rdoCopyToTheNext.TabIndex = 0
        Me.rdoCopyToTheNext.TabStop = True
        Me.rdoCopyToTheNext.Text = "To the next"
        Me.extBase.SetToggle(Me.rdoCopyToTheNext, False)
        Me.rdoCopyToTheNext.UseVisualStyleBackColor = True
        '
        'grpOpenCloseHolidy
        '
        Me.grpOpenCloseHolidy.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.grpOpenCloseHolidy.Controls.Add(Me.rdbOpen)
        Me.grpOpenCloseHolidy.Controls.Add(Me.TimeEditOpen)
        Me.grpOpenCloseHolidy.Controls.Add(Me.lbl5)
        Me.grpOpenCloseHolidy.Controls.Add(Me.rdbClosed)
        Me.grpOpenCloseHolidy.Controls.Add(Me.txtHolidayName)
        Me.grpOpenCloseHolidy.Controls.Add(Me.rdbHoliday)
        Me.grpOpenCloseHolidy.Controls.Add(Me.txtClosedReason)
        Me.grpOpenCloseHolidy.Controls.Add(Me.TimeEditClose)
        Me.grpOpenCloseHolidy.Location = New System.Drawing.Point(188, 28)
        Me.grpOpenCloseHolidy.Name = "grpOpenCloseHolidy"
        Me.grpOpenCloseHolidy.Size = New System.Drawing.Size(588, 37)
        Me.grpOpenCloseHolidy.TabIndex = 2
        Me.grpOpenCloseHolidy.TabStop = False
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(19, 31)
        Me.lbl1.Name = "lbl1"
        Me.extBase.SetNeverResize(Me.lbl1, False)
        Me.extBase.SetRequired(Me.lbl1, False)
        Me.lbl1.Size = New System.Drawing.Size(33, 13)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "Mode"
        Me.lbl1.UseMnemonic = False
        '
        'btnSaveAsTemplate
        '
        Me.btnSaveAsTemplate.Location = New System.Drawing.Point(8, 18)
        Me.btnSaveAsTemplate.Name = "btnSaveAsTemplate"
        Me.btnSaveAsTemplate.Size = New System.Drawing.Size(105, 23)
        Me.btnSaveAsTemplate.TabIndex = 0
        Me.btnSaveAsTemplate.Text = "Save As Template"
        Me.btnSaveAsTemplate.UseVisualStyleBackColor = True
        '
        'grpMasterSchedule
        '
        Me.grpMasterSchedule.Controls.Add(Me.lblMasterScheduleDate)
        Me.grpMasterSchedule.Controls.Add(Me.btnClear)
        Me.grpMasterSchedule.Controls.Add(Me.btnSaveAsTemplate)
        Me.grpMasterSchedule.Location = New System.Drawing.Point(3, 449)
        Me.grpMasterSchedule.Name = "grpMasterSchedule"
        Me.grpMasterSchedule.Size = New System.Drawing.Size(116, 78)
        Me.grpMasterSchedule.TabIndex = 5
        Me.grpMasterSchedule.TabStop = False
        Me.grpMasterSchedule.Text = "Master Schedule"
        '
        'lblMasterScheduleDate
        '
        Me.lblMasterScheduleDate.AutoSize = True
        Me.lblMasterScheduleDate.Location = New System.Drawing.Point(21, 18)
        Me.lblMasterScheduleDate.Name = "lblMasterScheduleDate"
        Me.extBase.SetNeverResize(Me.lblMasterScheduleDate, False)
        Me.extBase.SetRequired(Me.lblMasterScheduleDate, False)
        Me.lblMasterScheduleDate.Size = New System.Drawing.Size(0, 13)
        Me.lblMasterScheduleDate.TabIndex = 1
        Me.lblMasterScheduleDate.UseMnemonic = False
        Me.lblMasterScheduleDate.Visible = False
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(17, 87)
        Me.lblLanguage.Name = "lblLanguage"
        Me.extBase.SetNeverResize(Me.lblLanguage, False)
        Me.extBase.SetRequired(Me.lblLanguage, False)
        Me.lblLanguage.Size = New System.Drawing.Size(54, 13)
        Me.lblLanguage.TabIndex = 72
        Me.lblLanguage.Text = "Language"
        Me.lblLanguage.UseMnemonic = False
        '
        'lblStaffPerson
        '
        Me.lblStaffPerson.AutoSize = True
        Me.lblStaffPerson.Location = New System.Drawing.Point(17, 112)
        Me.lblStaffPerson.Name = "lblStaffPerson"
        Me.extBase.SetNeverResize(Me.lblStaffPerson, False)
        Me.extBase.SetRequired(Me.lblStaffPerson, False)
        Me.lblStaffPerson.Size = New System.Drawing.Size(67, 13)
        Me.lblStaffPerson.TabIndex = 71
        Me.lblStaffPerson.Text = "Staff Person"
        Me.lblStaffPerson.UseMnemonic = False
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(17, 62)
        Me.lblType.Name = "lblType"
        Me.extBase.SetNeverResize(Me.lblType, False)
        Me.extBase.SetRequired(Me.lblType, False)
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 70
        Me.lblType.Text = "Type"
        Me.lblType.UseMnemonic = False
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.ForeColor = System.Drawing.Color.Red
        Me.lblName.Location = New System.Drawing.Point(17, 38)
        Me.lblName.Name = "lblName"
        Me.extBase.SetNeverResize(Me.lblName, False)
        Me.extBase.SetRequired(Me.lblName, False)
        Me.lblName.Size = New System.Drawing.Size(40, 13)
        Me.lblName.TabIndex = 69
        Me.lblName.Text = "*Name"
        Me.lblName.UseMnemonic = False
        '
        'grpResources
        '
        Me.grpResources.Controls.Add(Me.PopupContainerEdit1)
        Me.grpResources.Location = New System.Drawing.Point(343, 450)
        Me.grpResources.Name = "grpResources"
        Me.grpResources.Size = New System.Drawing.Size(179, 48)
        Me.grpResources.TabIndex = 7
        Me.grpResources.TabStop = False
        Me.grpResources.Text = "Resources"
        '
        'PopupContainerEdit1
        '
        Me.PopupContainerEdit1.EditValue = "Maintain Resources"
        Me.PopupContainerEdit1.Location = New System.Drawing.Point(15, 19)
        Me.PopupContainerEdit1.Name = "PopupContainerEdit1"
        Me.PopupContainerEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.PopupContainerEdit1.Properties.CloseOnLostFocus = False
        Me.PopupContainerEdit1.Properties.CloseOnOuterMouseClick = False
        Me.PopupContainerEdit1.Properties.CloseUpKey = New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None)
        Me.PopupContainerEdit1.Properties.PopupControl = Me.PopupContainerControlResource
        Me.PopupContainerEdit1.Properties.PopupSizeable = False
        Me.PopupContainerEdit1.Properties.ShowPopupCloseButton = False
        Me.PopupContainerEdit1.Size = New System.Drawing.Size(150, 20)
        Me.PopupContainerEdit1.TabIndex = 0
        '
        'PopupContainerControlResource
        '
        Me.PopupContainerControlResource.Controls.Add(Me.btnDeleteResource)
        Me.PopupContainerControlResource.Controls.Add(Me.btnMaintainResourcesPopupClose)
        Me.PopupContainerControlResource.Controls.Add(Me.cboStaffPerson)
        Me.PopupContainerControlResource.Controls.Add(Me.cboResourceSelector)
        Me.PopupContainerControlResource.Controls.Add(Me.cboIntelligentType)
        Me.PopupContainerControlResource.Controls.Add(Me.cboLanguage)
        Me.PopupContainerControlResource.Controls.Add(Me.btnAddResource)
        Me.PopupContainerControlResource.Controls.Add(Me.txtResourceName)
        Me.PopupContainerControlResource.Controls.Add(Me.lblSelectAResource)
        Me.PopupContainerControlResource.Controls.Add(Me.lblType)
        Me.PopupContainerControlResource.Controls.Add(Me.lblStaffPerson)
        Me.PopupContainerControlResource.Controls.Add(Me.lblLanguage)
        Me.PopupContainerControlResource.Controls.Add(Me.lblName)
        Me.PopupContainerControlResource.Location = New System.Drawing.Point(786, 50)
        Me.PopupContainerControlResource.Name = "PopupContainerControlResource"
        Me.PopupContainerControlResource.Size = New System.Drawing.Size(248, 210)
        Me.PopupContainerControlResource.TabIndex = 0
        '
        'btnMaintainResourcesPopupClose
        '
        Me.btnMaintainResourcesPopupClose.Location = New System.Drawing.Point(168, 155)
        Me.btnMaintainResourcesPopupClose.Name = "btnMaintainResourcesPopupClose"
        Me.btnMaintainResourcesPopupClose.Size = New System.Drawing.Size(63, 23)
        Me.btnMaintainResourcesPopupClose.TabIndex = 76
        Me.btnMaintainResourcesPopupClose.Text = "&Close"
        Me.btnMaintainResourcesPopupClose.UseVisualStyleBackColor = True
        '
        'cboStaffPerson
        '
        Me.cboStaffPerson.AllowNull = False
        Me.cboStaffPerson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStaffPerson.FormattingEnabled = True
        Me.cboStaffPerson.Location = New System.Drawing.Point(93, 110)
        Me.cboStaffPerson.MyActiveList = Nothing
        Me.cboStaffPerson.MyList = Nothing
        Me.cboStaffPerson.Name = "cboStaffPerson"
        Me.cboStaffPerson.ReadOnly = False
        Me.cboStaffPerson.Size = New System.Drawing.Size(136, 21)
        Me.cboStaffPerson.TabIndex = 4
        Me.cboStaffPerson.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Custom_List
        '
        'cboResourceSelector
        '
        Me.cboResourceSelector.AllowNull = False
        Me.cboResourceSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboResourceSelector.FormattingEnabled = True
        Me.cboResourceSelector.Location = New System.Drawing.Point(93, 9)
        Me.cboResourceSelector.MyActiveList = Nothing
        Me.cboResourceSelector.MyList = Nothing
        Me.cboResourceSelector.Name = "cboResourceSelector"
        Me.cboResourceSelector.ReadOnly = False
        Me.cboResourceSelector.Size = New System.Drawing.Size(136, 21)
        Me.cboResourceSelector.TabIndex = 0
        Me.cboResourceSelector.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'cboIntelligentType
        '
        Me.cboIntelligentType.AllowNull = False
        Me.cboIntelligentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIntelligentType.FormattingEnabled = True
        Me.cboIntelligentType.Location = New System.Drawing.Point(93, 58)
        Me.cboIntelligentType.MyActiveList = Nothing
        Me.cboIntelligentType.MyList = Nothing
        Me.cboIntelligentType.Name = "cboIntelligentType"
        Me.cboIntelligentType.ReadOnly = False
        Me.cboIntelligentType.Size = New System.Drawing.Size(136, 21)
        Me.cboIntelligentType.TabIndex = 2
        Me.cboIntelligentType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'cboLanguage
        '
        Me.cboLanguage.AllowNull = False
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(93, 83)
        Me.cboLanguage.MyActiveList = Nothing
        Me.cboLanguage.MyList = Nothing
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.ReadOnly = False
        Me.cboLanguage.Size = New System.Drawing.Size(136, 21)
        Me.cboLanguage.TabIndex = 3
        Me.cboLanguage.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'btnAddResource
        '
        Me.btnAddResource.Location = New System.Drawing.Point(21, 155)
        Me.btnAddResource.Name = "btnAddResource"
        Me.btnAddResource.Size = New System.Drawing.Size(63, 23)
        Me.btnAddResource.TabIndex = 5
        Me.btnAddResource.Text = "&New"
        Me.btnAddResource.UseVisualStyleBackColor = True
        '
        'txtResourceName
        '
        Me.extBase.SetCanBeNegative(Me.txtResourceName, False)
        Me.extBase.SetIntegerLength(Me.txtResourceName, CType(0, Byte))
        Me.txtResourceName.Location = New System.Drawing.Point(93, 34)
        Me.txtResourceName.MaxLength = 50
        Me.txtResourceName.Name = "txtResourceName"
        Me.txtResourceName.Size = New System.Drawing.Size(136, 20)
        Me.txtResourceName.TabIndex = 1
        Me.extBase.SetValueType(Me.txtResourceName, TALMEBEX.Infrastructure.Control.AcceptedType.String)
        '
        'lblSelectAResource
        '
        Me.lblSelectAResource.AutoSize = True
        Me.lblSelectAResource.Location = New System.Drawing.Point(17, 13)
        Me.lblSelectAResource.Name = "lblSelectAResource"
        Me.extBase.SetNeverResize(Me.lblSelectAResource, False)
        Me.extBase.SetRequired(Me.lblSelectAResource, False)
        Me.lblSelectAResource.Size = New System.Drawing.Size(52, 13)
        Me.lblSelectAResource.TabIndex = 74
        Me.lblSelectAResource.Text = "Resource"
        Me.lblSelectAResource.UseMnemonic = False
        '
        'cboMode
        '
        Me.cboMode.AllowNull = False
        Me.cboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMode.FormattingEnabled = True
        Me.cboMode.Location = New System.Drawing.Point(58, 27)
        Me.cboMode.MyActiveList = Nothing
        Me.cboMode.MyList = Nothing
        Me.cboMode.Name = "cboMode"
        Me.cboMode.ReadOnly = False
        Me.cboMode.Size = New System.Drawing.Size(123, 21)
        Me.cboMode.TabIndex = 0
        Me.cboMode.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'cboLAClinic
        '
        Me.cboLAClinic.AllowNull = False
        Me.cboLAClinic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLAClinic.FormattingEnabled = True
        Me.cboLAClinic.Location = New System.Drawing.Point(58, 51)
        Me.cboLAClinic.MyActiveList = Nothing
        Me.cboLAClinic.MyList = Nothing
        Me.cboLAClinic.Name = "cboLAClinic"
        Me.cboLAClinic.ReadOnly = False
        Me.cboLAClinic.Size = New System.Drawing.Size(123, 21)
        Me.cboLAClinic.TabIndex = 1
        Me.cboLAClinic.Type = TALMEBEX.Infrastructure.Control.AcceptedType.String
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'ResourcesPopupCheckedListBoxControl1
        '
        Me.ResourcesPopupCheckedListBoxControl1.EditValue = "(None)"
        Me.ResourcesPopupCheckedListBoxControl1.Location = New System.Drawing.Point(188, 429)
        Me.ResourcesPopupCheckedListBoxControl1.Name = "ResourcesPopupCheckedListBoxControl1"
        Me.ResourcesPopupCheckedListBoxControl1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ResourcesPopupCheckedListBoxControl1.Properties.PopupSizeable = False
        Me.ResourcesPopupCheckedListBoxControl1.Properties.ShowPopupCloseButton = False
        Me.ResourcesPopupCheckedListBoxControl1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ResourcesPopupCheckedListBoxControl1.SchedulerControl = Me.SchedulerControl
        Me.ResourcesPopupCheckedListBoxControl1.Size = New System.Drawing.Size(586, 20)
        Me.ResourcesPopupCheckedListBoxControl1.TabIndex = 404
        '
        'btnDeleteResource
        '
        Me.btnDeleteResource.Location = New System.Drawing.Point(97, 155)
        Me.btnDeleteResource.Name = "btnDeleteResource"
        Me.btnDeleteResource.Size = New System.Drawing.Size(62, 23)
        Me.btnDeleteResource.TabIndex = 6
        Me.btnDeleteResource.Text = "&Delete"
        Me.btnDeleteResource.UseVisualStyleBackColor = True
        '
        'COSTemplateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(800, 550)
        Me.Controls.Add(Me.ResourcesPopupCheckedListBoxControl1)
        Me.Controls.Add(Me.cboLAClinic)
        Me.Controls.Add(Me.cboMode)
        Me.Controls.Add(Me.PopupContainerControlResource)
        Me.Controls.Add(Me.grpResources)
        Me.Controls.Add(Me.grpMasterSchedule)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lbl8)
        Me.Controls.Add(Me.ColorEdit1)
        Me.Controls.Add(Me.grpTemplate)
        Me.Controls.Add(Me.grpColumn)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.DateNavigator1)
        Me.Controls.Add(Me.SchedulerControl)
        Me.Controls.Add(Me.grpCopyThisDay)
        Me.Controls.Add(Me.grpOpenCloseHolidy)
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Scheduler_Panels/Master_Schedule_Template_Panel.ht" & _
                "m")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinimumSize = New System.Drawing.Size(800, 550)
        Me.Name = "COSTemplateForm"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Text = "5"
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.grpOpenCloseHolidy, 0)
        Me.Controls.SetChildIndex(Me.grpCopyThisDay, 0)
        Me.Controls.SetChildIndex(Me.SchedulerControl, 0)
        Me.Controls.SetChildIndex(Me.DateNavigator1, 0)
        Me.Controls.SetChildIndex(Me.lbl2, 0)
        Me.Controls.SetChildIndex(Me.grpColumn, 0)
        Me.Controls.SetChildIndex(Me.grpTemplate, 0)
        Me.Controls.SetChildIndex(Me.ColorEdit1, 0)
        Me.Controls.SetChildIndex(Me.lbl8, 0)
        Me.Controls.SetChildIndex(Me.lbl1, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.grpMasterSchedule, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.grpResources, 0)
        Me.Controls.SetChildIndex(Me.PopupContainerControlResource, 0)
        Me.Controls.SetChildIndex(Me.cboMode, 0)
        Me.Controls.SetChildIndex(Me.cboLAClinic, 0)
        Me.Controls.SetChildIndex(Me.ResourcesPopupCheckedListBoxControl1, 0)
        Me.grpTemplate.ResumeLayout(False)
        Me.grpTemplate.PerformLayout()
        CType(Me.TimeEditClose.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpColumn.ResumeLayout(False)
        Me.grpColumn.PerformLayout()
        CType(Me.ColorEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeEditOpen.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateNavigator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SchedulerControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SchedulerStorage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCopyThisDay.ResumeLayout(False)
        Me.grpCopyThisDay.PerformLayout()
        CType(Me.DateEditCopyEnd.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditCopyEnd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditCopyStart.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditCopyStart.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOpenCloseHolidy.ResumeLayout(False)
        Me.grpOpenCloseHolidy.PerformLayout()
        Me.grpMasterSchedule.ResumeLayout(False)
        Me.grpMasterSchedule.PerformLayout()
        Me.grpResources.ResumeLayout(False)
        CType(Me.PopupContainerEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupContainerControlResource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PopupContainerControlResource.ResumeLayout(False)
        Me.PopupContainerControlResource.PerformLayout()
        CType(Me.ResourcesPopupCheckedListBoxControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        MyBase.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
