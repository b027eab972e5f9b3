<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateNamePopup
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
        Me.components = New System.ComponentModel.Container
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblTemplateName = New System.Windows.Forms.Label
        Me.txtTemplateName = New System.Windows.Forms.TextBox
        Me.extPopupBase2 = New TALMEBEX.Infrastructure.Control.WICExtender
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.Location = New System.Drawing.Point(288, 314)
        Me.extPopupBase2.SetRequired(Me.lblModifiedUser, False)
        '
        'lblModifiedDate
        '
        Me.lblModifiedDate.Location = New System.Drawing.Point(528, 314)
        Me.extPopupBase2.SetRequired(Me.lblModifiedDate, False)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(106, 55)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(199, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cance&l"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTemplateName
        '
        Me.lblTemplateName.AutoSize = True
        Me.lblTemplateName.ForeColor = System.Drawing.Color.Red
        Me.lblTemplateName.Location = New System.Drawing.Point(20, 22)
        Me.lblTemplateName.Name = "lblTemplateName"
        Me.extPopupBase2.SetRequired(Me.lblTemplateName, False)
        Me.lblTemplateName.Size = New System.Drawing.Size(87, 13)
        Me.lblTemplateName.TabIndex = 2
        Me.lblTemplateName.Text = "*Template Name"
        '
        'txtTemplateName
        '
        Me.extPopupBase2.SetCanBeNegative(Me.txtTemplateName, False)
        Me.extPopupBase2.SetIntegerLength(Me.txtTemplateName, CType(0, Byte))
        Me.txtTemplateName.Location = New System.Drawing.Point(108, 19)
        Me.txtTemplateName.MaxLength = 100
        Me.txtTemplateName.Name = "txtTemplateName"
        Me.txtTemplateName.Size = New System.Drawing.Size(241, 20)
        Me.txtTemplateName.TabIndex = 0
        Me.extPopupBase2.SetValueType(Me.txtTemplateName, TALMEBEX.Infrastructure.Control.AcceptedType.String)
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'TemplateNamePopup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(372, 112)
        Me.Controls.Add(Me.txtTemplateName)
        Me.Controls.Add(Me.lblTemplateName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Scheduler_Panels/Template_Name_Pop-Up_Window.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "TemplateNamePopup"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Template Name"
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblTemplateName, 0)
        Me.Controls.SetChildIndex(Me.txtTemplateName, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents txtTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents extPopupBase2 As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
End Class
