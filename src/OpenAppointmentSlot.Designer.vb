Partial Class OpenAppointmentSlot
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.SimpleButtonOK = New DevExpress.XtraEditors.SimpleButton
        Me.SimpleButtonCancel = New DevExpress.XtraEditors.SimpleButton
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtSubject = New DevExpress.XtraEditors.TextEdit
        Me.AppointmentLabelEditApptType = New DevExpress.XtraScheduler.UI.AppointmentLabelEdit
        Me.lblAppointmentType = New System.Windows.Forms.Label
        Me.dtStart = New DevExpress.XtraEditors.DateEdit
        Me.timeEnd = New TALMEBEX.Infrastructure.Control.WICTimeEditor
        Me.timeStart = New TALMEBEX.Infrastructure.Control.WICTimeEditor
        Me.lblDate = New System.Windows.Forms.Label
        Me.AppointmentResourcesEdit1 = New DevExpress.XtraScheduler.UI.AppointmentResourcesEdit
        Me.lblColumnNames = New System.Windows.Forms.Label
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.LookUpEditWICApptTypeCd = New DevExpress.XtraEditors.LookUpEdit
        Me.lblWICApptType = New System.Windows.Forms.Label
        Me.cbxAllowOverbooks = New System.Windows.Forms.CheckBox
        Me.LblControlApptDuration = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.lblEndTime = New System.Windows.Forms.Label
        Me.SimpleButtonDelete = New DevExpress.XtraEditors.SimpleButton
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        CType(Me.txtSubject.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AppointmentLabelEditApptType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStart.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStart.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timeEnd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timeStart.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AppointmentResourcesEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LookUpEditWICApptTypeCd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SimpleButtonOK
        '
        Me.SimpleButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SimpleButtonOK.Location = New System.Drawing.Point(55, 230)
        Me.SimpleButtonOK.Name = "SimpleButtonOK"
        Me.SimpleButtonOK.Size = New System.Drawing.Size(75, 27)
        Me.SimpleButtonOK.TabIndex = 0
        Me.SimpleButtonOK.Text = "&OK"
        '
        'SimpleButtonCancel
        '
        Me.SimpleButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SimpleButtonCancel.Location = New System.Drawing.Point(152, 230)
        Me.SimpleButtonCancel.Name = "SimpleButtonCancel"
        Me.SimpleButtonCancel.Size = New System.Drawing.Size(75, 27)
        Me.SimpleButtonCancel.TabIndex = 1
        Me.SimpleButtonCancel.Text = "Cance&l"
        '
        'lblSubject
        '
        Me.lblSubject.ForeColor = System.Drawing.Color.Red
        Me.lblSubject.Location = New System.Drawing.Point(56, 9)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(64, 18)
        Me.lblSubject.TabIndex = 4
        Me.lblSubject.Text = "*Subject"
        Me.lblSubject.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSubject
        '
        Me.txtSubject.EditValue = ""
        Me.txtSubject.Location = New System.Drawing.Point(128, 9)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Properties.MaxLength = 50
        Me.txtSubject.Size = New System.Drawing.Size(192, 20)
        Me.txtSubject.TabIndex = 0
        '
        'AppointmentLabelEditApptType
        '
        Me.AppointmentLabelEditApptType.Location = New System.Drawing.Point(128, 133)
        Me.AppointmentLabelEditApptType.Name = "AppointmentLabelEditApptType"
        Me.AppointmentLabelEditApptType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AppointmentLabelEditApptType.Size = New System.Drawing.Size(192, 20)
        Me.AppointmentLabelEditApptType.TabIndex = 6
        '
        'lblAppointmentType
        '
        Me.lblAppointmentType.ForeColor = System.Drawing.Color.Red
        Me.lblAppointmentType.Location = New System.Drawing.Point(14, 133)
        Me.lblAppointmentType.Name = "lblAppointmentType"
        Me.lblAppointmentType.Size = New System.Drawing.Size(106, 19)
        Me.lblAppointmentType.TabIndex = 11
        Me.lblAppointmentType.Text = "*Appointment Type"
        Me.lblAppointmentType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dtStart
        '
        Me.dtStart.EditValue = New Date(2005, 11, 25, 0, 0, 0, 0)
        Me.dtStart.Location = New System.Drawing.Point(128, 33)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.False
        Me.dtStart.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtStart.Properties.DisplayFormat.FormatString = "MM/dd/yyyy"
        Me.dtStart.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtStart.Properties.EditFormat.FormatString = "MM/dd/yyyy"
        Me.dtStart.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtStart.Properties.Mask.EditMask = "MM/dd/yyyy"
        Me.dtStart.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtStart.Size = New System.Drawing.Size(96, 20)
        Me.dtStart.TabIndex = 1
        '
        'timeEnd
        '
        Me.timeEnd.EditValue = New Date(2006, 3, 28, 0, 0, 0, 0)
        Me.timeEnd.Location = New System.Drawing.Point(128, 81)
        Me.timeEnd.Name = "timeEnd"
        Me.timeEnd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.timeEnd.Properties.DisplayFormat.FormatString = "d"
        Me.timeEnd.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.timeEnd.Properties.EditFormat.FormatString = "d"
        Me.timeEnd.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.timeEnd.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.timeEnd.Properties.Mask.EditMask = "hh:mm tt"
        Me.timeEnd.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTimeAdvancingCaret
        Me.timeEnd.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.timeEnd.Readonly = False
        Me.timeEnd.Size = New System.Drawing.Size(96, 20)
        Me.timeEnd.TabIndex = 3
        '
        'timeStart
        '
        Me.timeStart.EditValue = New Date(2006, 3, 28, 0, 0, 0, 0)
        Me.timeStart.Location = New System.Drawing.Point(128, 57)
        Me.timeStart.Name = "timeStart"
        Me.timeStart.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.timeStart.Properties.DisplayFormat.FormatString = "d"
        Me.timeStart.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.timeStart.Properties.EditFormat.FormatString = "d"
        Me.timeStart.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.timeStart.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
        Me.timeStart.Properties.Mask.EditMask = "hh:mm tt"
        Me.timeStart.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTimeAdvancingCaret
        Me.timeStart.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.timeStart.Readonly = False
        Me.timeStart.Size = New System.Drawing.Size(96, 20)
        Me.timeStart.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.ForeColor = System.Drawing.Color.Red
        Me.lblDate.Location = New System.Drawing.Point(64, 33)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(56, 18)
        Me.lblDate.TabIndex = 17
        Me.lblDate.Text = "*Date"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AppointmentResourcesEdit1
        '
        Me.AppointmentResourcesEdit1.EditValue = "AppointmentResourcesEdit1"
        Me.AppointmentResourcesEdit1.Location = New System.Drawing.Point(128, 107)
        Me.AppointmentResourcesEdit1.Name = "AppointmentResourcesEdit1"
        Me.AppointmentResourcesEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.AppointmentResourcesEdit1.Properties.HideSelection = False
        Me.AppointmentResourcesEdit1.Properties.PopupSizeable = False
        Me.AppointmentResourcesEdit1.Properties.ShowPopupCloseButton = False
        Me.AppointmentResourcesEdit1.Size = New System.Drawing.Size(192, 20)
        Me.AppointmentResourcesEdit1.TabIndex = 5
        '
        'lblColumnNames
        '
        Me.lblColumnNames.ForeColor = System.Drawing.Color.Red
        Me.lblColumnNames.Location = New System.Drawing.Point(22, 107)
        Me.lblColumnNames.Name = "lblColumnNames"
        Me.lblColumnNames.Size = New System.Drawing.Size(98, 18)
        Me.lblColumnNames.TabIndex = 19
        Me.lblColumnNames.Text = "*Column Name(s)"
        Me.lblColumnNames.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Controls.Add(Me.LookUpEditWICApptTypeCd)
        Me.PanelControl1.Controls.Add(Me.lblWICApptType)
        Me.PanelControl1.Controls.Add(Me.cbxAllowOverbooks)
        Me.PanelControl1.Controls.Add(Me.LblControlApptDuration)
        Me.PanelControl1.Controls.Add(Me.lblStartTime)
        Me.PanelControl1.Controls.Add(Me.lblEndTime)
        Me.PanelControl1.Controls.Add(Me.lblSubject)
        Me.PanelControl1.Controls.Add(Me.txtSubject)
        Me.PanelControl1.Controls.Add(Me.AppointmentLabelEditApptType)
        Me.PanelControl1.Controls.Add(Me.lblAppointmentType)
        Me.PanelControl1.Controls.Add(Me.lblColumnNames)
        Me.PanelControl1.Controls.Add(Me.dtStart)
        Me.PanelControl1.Controls.Add(Me.AppointmentResourcesEdit1)
        Me.PanelControl1.Controls.Add(Me.timeStart)
        Me.PanelControl1.Controls.Add(Me.lblDate)
        Me.PanelControl1.Controls.Add(Me.timeEnd)
        Me.PanelControl1.Location = New System.Drawing.Point(12, 8)
        Me.PanelControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Style3D
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(340, 216)
        Me.PanelControl1.TabIndex = 41
        '
        'LookUpEditWICApptTypeCd
        '
        Me.LookUpEditWICApptTypeCd.Location = New System.Drawing.Point(129, 161)
        Me.LookUpEditWICApptTypeCd.Name = "LookUpEditWICApptTypeCd"
        Me.LookUpEditWICApptTypeCd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEditWICApptTypeCd.Size = New System.Drawing.Size(191, 20)
        Me.LookUpEditWICApptTypeCd.TabIndex = 7
        '
        'lblWICApptType
        '
        Me.lblWICApptType.ForeColor = System.Drawing.Color.Red
        Me.lblWICApptType.Location = New System.Drawing.Point(14, 161)
        Me.lblWICApptType.Name = "lblWICApptType"
        Me.lblWICApptType.Size = New System.Drawing.Size(106, 19)
        Me.lblWICApptType.TabIndex = 49
        Me.lblWICApptType.Text = "*WIC Appt Type"
        Me.lblWICApptType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxAllowOverbooks
        '
        Me.cbxAllowOverbooks.AutoSize = True
        Me.cbxAllowOverbooks.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbxAllowOverbooks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbxAllowOverbooks.Location = New System.Drawing.Point(36, 187)
        Me.cbxAllowOverbooks.Name = "cbxAllowOverbooks"
        Me.cbxAllowOverbooks.Size = New System.Drawing.Size(106, 17)
        Me.cbxAllowOverbooks.TabIndex = 8
        Me.cbxAllowOverbooks.Text = "Allow Overbooks"
        Me.cbxAllowOverbooks.UseVisualStyleBackColor = True
        '
        'LblControlApptDuration
        '
        Me.LblControlApptDuration.AutoSize = True
        Me.LblControlApptDuration.Location = New System.Drawing.Point(229, 81)
        Me.LblControlApptDuration.Name = "LblControlApptDuration"
        Me.LblControlApptDuration.Size = New System.Drawing.Size(0, 13)
        Me.LblControlApptDuration.TabIndex = 4
        '
        'lblStartTime
        '
        Me.lblStartTime.ForeColor = System.Drawing.Color.Red
        Me.lblStartTime.Location = New System.Drawing.Point(48, 59)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(72, 18)
        Me.lblStartTime.TabIndex = 44
        Me.lblStartTime.Text = "*Start Time"
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEndTime
        '
        Me.lblEndTime.ForeColor = System.Drawing.Color.Red
        Me.lblEndTime.Location = New System.Drawing.Point(56, 84)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(64, 18)
        Me.lblEndTime.TabIndex = 45
        Me.lblEndTime.Text = "*End Time"
        Me.lblEndTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SimpleButtonDelete
        '
        Me.SimpleButtonDelete.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SimpleButtonDelete.Location = New System.Drawing.Point(251, 230)
        Me.SimpleButtonDelete.Name = "SimpleButtonDelete"
        Me.SimpleButtonDelete.Size = New System.Drawing.Size(75, 27)
        Me.SimpleButtonDelete.TabIndex = 2
        Me.SimpleButtonDelete.Text = "Delete"
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'OpenAppointmentSlot
        '
        Me.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(368, 272)
        Me.Controls.Add(Me.SimpleButtonDelete)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.SimpleButtonCancel)
        Me.Controls.Add(Me.SimpleButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Scheduler_Panels/Open_Appointment_Slot_Pop_Up_Win" & _
                 "dow.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenAppointmentSlot"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.txtSubject.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AppointmentLabelEditApptType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStart.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStart.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timeEnd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timeStart.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AppointmentResourcesEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.LookUpEditWICApptTypeCd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents SimpleButtonOK As DevExpress.XtraEditors.SimpleButton
    Private SimpleButtonCancel As DevExpress.XtraEditors.SimpleButton
    Private WithEvents txtSubject As DevExpress.XtraEditors.TextEdit
    Private WithEvents AppointmentLabelEditApptType As DevExpress.XtraScheduler.UI.AppointmentLabelEdit
    Private lblSubject As System.Windows.Forms.Label
    Private lblAppointmentType As System.Windows.Forms.Label
    Private WithEvents dtStart As DevExpress.XtraEditors.DateEdit
    Private WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents AppointmentResourcesEdit1 As DevExpress.XtraScheduler.UI.AppointmentResourcesEdit
    Private WithEvents lblColumnNames As System.Windows.Forms.Label
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Private WithEvents SimpleButtonDelete As DevExpress.XtraEditors.SimpleButton
    Private WithEvents lblStartTime As System.Windows.Forms.Label
    Private WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents LblControlApptDuration As System.Windows.Forms.Label
    Friend WithEvents cbxAllowOverbooks As System.Windows.Forms.CheckBox
    Private WithEvents lblWICApptType As System.Windows.Forms.Label
    Friend WithEvents LookUpEditWICApptTypeCd As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents timeEnd As TALMEBEX.Infrastructure.Control.WICTimeEditor
    Friend WithEvents timeStart As TALMEBEX.Infrastructure.Control.WICTimeEditor
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider

End Class
