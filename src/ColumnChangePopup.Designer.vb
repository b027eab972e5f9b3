<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnChangePopup
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rdoToday = New System.Windows.Forms.RadioButton()
        Me.rdoChangeOnAllDatesFrom = New System.Windows.Forms.RadioButton()
        Me.rdoChangeOnAllFutureDates = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.DateEditFrom = New DevExpress.XtraEditors.DateEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.DateEditTo = New DevExpress.XtraEditors.DateEdit()
        Me.extPopupBase2 = New TALMEBEX.Infrastructure.Control.WICExtender()
        Me.hpHelp = New System.Windows.Forms.HelpProvider()
        CType(Me.DateEditFrom.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditTo.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEditTo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.Location = New System.Drawing.Point(288, 319)
        Me.extPopupBase2.SetRequired(Me.lblModifiedUser, False)
        '
        'lblModifiedDate
        '
        Me.lblModifiedDate.Location = New System.Drawing.Point(528, 319)
        Me.extPopupBase2.SetRequired(Me.lblModifiedDate, False)
        '
        'rdoToday
        '
        Me.rdoToday.AutoSize = True
        Me.rdoToday.Location = New System.Drawing.Point(37, 39)
        Me.rdoToday.Name = "rdoToday"
        Me.rdoToday.Size = New System.Drawing.Size(97, 17)
        Me.rdoToday.TabIndex = 0
        Me.rdoToday.TabStop = True
        Me.rdoToday.Text = "Just For Today"
        Me.extPopupBase2.SetToggle(Me.rdoToday, False)
        Me.rdoToday.UseVisualStyleBackColor = True
        '
        'rdoChangeOnAllDatesFrom
        '
        Me.rdoChangeOnAllDatesFrom.AutoSize = True
        Me.rdoChangeOnAllDatesFrom.Location = New System.Drawing.Point(37, 66)
        Me.rdoChangeOnAllDatesFrom.Name = "rdoChangeOnAllDatesFrom"
        Me.rdoChangeOnAllDatesFrom.Size = New System.Drawing.Size(151, 17)
        Me.rdoChangeOnAllDatesFrom.TabIndex = 1
        Me.rdoChangeOnAllDatesFrom.TabStop = True
        Me.rdoChangeOnAllDatesFrom.Text = "Change On All Dates From"
        Me.extPopupBase2.SetToggle(Me.rdoChangeOnAllDatesFrom, False)
        Me.rdoChangeOnAllDatesFrom.UseVisualStyleBackColor = True
        '
        'rdoChangeOnAllFutureDates
        '
        Me.rdoChangeOnAllFutureDates.AutoSize = True
        Me.rdoChangeOnAllFutureDates.Location = New System.Drawing.Point(37, 93)
        Me.rdoChangeOnAllFutureDates.Name = "rdoChangeOnAllFutureDates"
        Me.rdoChangeOnAllFutureDates.Size = New System.Drawing.Size(193, 17)
        Me.rdoChangeOnAllFutureDates.TabIndex = 4
        Me.rdoChangeOnAllFutureDates.TabStop = True
        Me.rdoChangeOnAllFutureDates.Text = "Change On All Dates In The Future"
        Me.extPopupBase2.SetToggle(Me.rdoChangeOnAllFutureDates, False)
        Me.rdoChangeOnAllFutureDates.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(127, 132)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(219, 132)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'DateEditFrom
        '
        Me.DateEditFrom.EditValue = Nothing
        Me.DateEditFrom.Location = New System.Drawing.Point(194, 65)
        Me.DateEditFrom.Name = "DateEditFrom"
        Me.DateEditFrom.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditFrom.Properties.DisplayFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditFrom.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFrom.Properties.EditFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditFrom.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditFrom.Properties.Mask.EditMask = "MM/dd/yyyy"
        Me.DateEditFrom.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEditFrom.Size = New System.Drawing.Size(81, 20)
        Me.DateEditFrom.TabIndex = 2
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(0, 0)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(0, 13)
        Me.LabelControl1.TabIndex = 0
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(285, 69)
        Me.lblTo.Name = "lblTo"
        Me.extPopupBase2.SetRequired(Me.lblTo, False)
        Me.lblTo.Size = New System.Drawing.Size(19, 13)
        Me.lblTo.TabIndex = 0
        Me.lblTo.Text = "To"
        '
        'DateEditTo
        '
        Me.DateEditTo.EditValue = Nothing
        Me.DateEditTo.Location = New System.Drawing.Point(311, 66)
        Me.DateEditTo.Name = "DateEditTo"
        Me.DateEditTo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEditTo.Properties.DisplayFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditTo.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.DateEditTo.Properties.EditFormat.FormatString = "MM/dd/yyyy"
        Me.DateEditTo.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.DateEditTo.Properties.Mask.EditMask = "MM/dd/yyyy"
        Me.DateEditTo.Properties.VistaTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEditTo.Size = New System.Drawing.Size(81, 20)
        Me.DateEditTo.TabIndex = 3
        '
        'extPopupBase2
        '
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'ColumnChangePopup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(423, 199)
        Me.Controls.Add(Me.DateEditTo)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.rdoChangeOnAllFutureDates)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.DateEditFrom)
        Me.Controls.Add(Me.rdoChangeOnAllDatesFrom)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.rdoToday)
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Scheduler_Panels/Column_Change_Pop-Up_Window.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ColumnChangePopup"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Column Change"
        Me.Controls.SetChildIndex(Me.rdoToday, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.rdoChangeOnAllDatesFrom, 0)
        Me.Controls.SetChildIndex(Me.DateEditFrom, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.rdoChangeOnAllFutureDates, 0)
        Me.Controls.SetChildIndex(Me.lblTo, 0)
        Me.Controls.SetChildIndex(Me.DateEditTo, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        CType(Me.DateEditFrom.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditTo.Properties.VistaTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEditTo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdoToday As System.Windows.Forms.RadioButton
    Friend WithEvents rdoChangeOnAllDatesFrom As System.Windows.Forms.RadioButton
    Friend WithEvents rdoChangeOnAllFutureDates As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents DateEditFrom As DevExpress.XtraEditors.DateEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents DateEditTo As DevExpress.XtraEditors.DateEdit
    Friend WithEvents extPopupBase2 As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider

End Class
