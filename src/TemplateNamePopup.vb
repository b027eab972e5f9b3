' Collects a template name in a popup owned by a COSTemplateForm and checks it through the owner's
' presenter before the popup may close with OK. ValidateInput runs when the popup is shown, when
' the text box loses focus, and on closing after OK. Each run updates both the local status label
' and the presenter's error display, and any other close clears both.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Public Class TemplateNamePopup
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup
    ''' <summary>
    ''' Set only by OK, from the untrimmed text box value; callers read it after the dialog returns
    ''' OK.
    ''' </summary>
    Public templateName As String = ""

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        templateName = txtTemplateName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub TemplateNamePopup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The owner must be a COSTemplateForm, or this cast throws.
        Dim owner As COSTemplateForm = CType(Me.Owner, COSTemplateForm)
        Dim errorList As ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage) = New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then
            ' A failed check cancels the close, so OK keeps the popup open until the name is
            ' valid.
            e.Cancel = Not ValidateInput()
        Else
            ' After a non-OK close, such as Cancel, no error stays shown here or on the owner.
            lblBaseStatus.Text = ""
            owner._presenter.DisplayErrors(Nothing)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        lblBaseStatus.AutoSize = True
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Function ValidateInput(Optional ByVal refocus As Boolean = True) As Boolean
        Dim owner As COSTemplateForm = CType(Me.Owner, COSTemplateForm)
        Dim errorList As ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage) = New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
        Dim isValid As Boolean = True
        Dim errMsg As ErrorMessageController.Interface.BusinessEntities.cErrorMessage
        ' TrimEnd makes a name of only spaces, such as "   ", count as empty, so it fails with
        ' error 9001.
        If String.IsNullOrEmpty(txtTemplateName.Text.TrimEnd) Then
            errMsg = owner._presenter.ErrService.GetErrorMessage(9001)
            errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, "Template Name")
            errorList.Add(errMsg)
            owner._presenter.DisplayErrors(errorList)
            lblBaseStatus.Text = ""
            lblBaseStatus.Text = (errMsg.PublicErrorCd.ToString + " " + errMsg.PublicErrorDc)
            isValid = False
        ElseIf owner._presenter.DoesTemplateNameExist(txtTemplateName.Text) Then
            errMsg = owner._presenter.ErrService.GetErrorMessage(9006)
            errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, "Template Name")
            errorList.Add(errMsg)
            owner._presenter.DisplayErrors(errorList)
            ' Unlike the empty case, the status shows only the description, without the code.
            lblBaseStatus.Text = errMsg.PublicErrorDc
            isValid = False
        Else
            lblBaseStatus.Text = ""
            owner._presenter.DisplayErrors(Nothing)
        End If
        If Not isValid AndAlso refocus Then
            ' Not from LostFocus, where setting focus would take it back from the control the
            ' user moved to, such as Cancel.
            txtTemplateName.Focus()
        End If
        Return isValid
    End Function

    Private Sub txtTemplateName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplateName.LostFocus
        ValidateInput(False)
    End Sub

    Private Sub TemplateNamePopup_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs as soon as the popup appears, so an empty name at once shows the 9001 error and
        ' takes focus.
        ValidateInput()
    End Sub
End Class
