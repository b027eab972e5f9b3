' Shows a dialog that asks how a column change should apply: today only, all future dates, or a
' from/to date range. The choice is stored in the public method, startDate and endDate fields,
' which the caller reads once the dialog closes. Clicking a radio button enables the date editors
' only for the range option and revalidates. Leaving either date editor also revalidates. Closing
' with OK runs validation again and keeps the dialog open while the range is invalid, and calendar
' days are coloured by asking the parent form whether each date is open.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Public Class ColumnChangePopup
    Private _parent As COSTemplateForm

    ''' <summary>
    ''' These stay DateTime.MinValue unless the range option is checked when OK is clicked.
    ''' </summary>
    Public startDate As DateTime = DateTime.MinValue
    Public endDate As DateTime = DateTime.MinValue

    ''' <summary>
    ''' Set on OK to "JustForToday", "ChangeOnAllFutureDates" or "ChangeOnAllDatesFrom"; it stays
    ''' Nothing if no radio button is checked.
    ''' </summary>
    Public method As String

    Sub New(ByVal parent As COSTemplateForm)
        _parent = parent
        'This call is required by Windows Form Designer
        InitializeComponent()
        lblBaseStatus.AutoSize = True
        ' Both editors accept dates only from today up to the fixed upper bound.
        DateEditTo.Properties.MinValue = Now.Date
        DateEditTo.Properties.MaxValue = CDate("6/6/2079 11:59:59")
        DateEditFrom.Properties.MinValue = Now.Date
        DateEditFrom.Properties.MaxValue = CDate("6/6/2079 11:59:59")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the range option copies the editor dates, so for the other options startDate and
        ' endDate keep their earlier values.
        If rdoToday.Checked Then
            method = "JustForToday"
        ElseIf rdoChangeOnAllFutureDates.Checked Then
            method = "ChangeOnAllFutureDates"
        ElseIf rdoChangeOnAllDatesFrom.Checked Then
            method = "ChangeOnAllDatesFrom"
            startDate = DateEditFrom.DateTime
            endDate = DateEditTo.DateTime
        End If
    End Sub

    Private Sub rdoToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoToday.Click
        EnableDisableFromAndToDates()
        ValidateInput()
    End Sub

    Private Sub rdoChangeOnAllDatesFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoChangeOnAllDatesFrom.Click
        EnableDisableFromAndToDates()
        ValidateInput()
    End Sub

    Private Sub rdoChangeOnAllFutureDates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoChangeOnAllFutureDates.Click
        EnableDisableFromAndToDates()
        ValidateInput()
    End Sub

    Private Sub EnableDisableFromAndToDates()
        ' Both editors are usable only while the range option is checked.
        DateEditFrom.Enabled = rdoChangeOnAllDatesFrom.Checked
        DateEditTo.Enabled = rdoChangeOnAllDatesFrom.Checked
    End Sub

    ''' <summary>
    ''' Returns True when input is invalid, which FormClosing uses to cancel the close. Each check
    ''' runs only if no earlier one failed, so at most one message is collected. The dialog must be
    ''' owned by a COSTemplateForm, whose presenter supplies the message texts.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        ' The dialog must be shown with a COSTemplateForm as its owner. presenter is typed Object,
        ' so ErrService is found at run time.
        Dim presenter As Object = CType(MyBase.Owner, COSTemplateForm)._presenter
        Dim errors As New ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)()
        Dim blnHasErr As Boolean = False
        If rdoChangeOnAllDatesFrom.Checked Then
            'Change On All Dates From
            If DateEditFrom.DateTime = DateTime.MinValue Then
                Dim eError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = presenter.ErrService.GetErrorMessage(9001)
                eError.PublicErrorDc = String.Format(eError.PublicErrorDc, "Change on All Dates From")
                errors.Add(eError)
                blnHasErr = True
            End If
            'Change On All Dates To
            If Not blnHasErr And DateEditTo.DateTime = DateTime.MinValue Then
                Dim eError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = presenter.ErrService.GetErrorMessage(9001)
                eError.PublicErrorDc = String.Format(eError.PublicErrorDc, "Change on All Dates To")
                errors.Add(eError)
                blnHasErr = True
            End If
            'Range longer than 365 days
            If Not blnHasErr And DateEditTo.DateTime > DateEditFrom.DateTime.AddDays(365) Then
                Dim eError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = presenter.ErrService.GetErrorMessage(9090)
                eError.PublicErrorDc = String.Format(eError.PublicErrorDc, "Change on All Dates To", "365", "Changed on All Dates From")
                errors.Add(eError)
                blnHasErr = True
            End If
            'Change date
            If Not blnHasErr And DateEditFrom.DateTime > DateEditTo.DateTime Then
                Dim eError As TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage = presenter.ErrService.GetErrorMessage(9021)
                eError.PublicErrorDc = String.Format(eError.PublicErrorDc, "Change on All Dates To", "Changed on All Dates From")
                errors.Add(eError)
                blnHasErr = True
            End If

            If blnHasErr Then
                ' Only one error can be collected, so the label ends up with that one message and
                ' a trailing space.
                For Each item In errors
                    lblBaseStatus.Text = ""
                    lblBaseStatus.Text = item.PublicErrorDc & " "
                Next
                Return True
            End If
        End If
        ' Reached when the range option is unchecked or every check passes, so any old message is
        ' cleared.
        lblBaseStatus.Text = ""
        Return False
    End Function

    Private Sub ColumnChangePopup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing
        Dim shouldCancel As Boolean = False
        ' Only an OK close is validated; any other close goes through without checks.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            shouldCancel = ValidateInput()
        End If
        e.Cancel = shouldCancel

    End Sub

    Private Sub DateEditFrom_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Calendar.CustomDrawDayNumberCellEventArgs) Handles DateEditFrom.DrawItem
        ' Past days are marked handled and keep their style. Later days are black when the parent
        ' reports the date open and red otherwise.
        If e.Date < Now.Date Then
            e.Handled = True
            Return
        End If
        If _parent.IsOpenOn(e.Date) Then
            e.Style.ForeColor = Color.Black
        Else
            e.Style.ForeColor = Color.Red
        End If
    End Sub

    Private Sub DateEditTo_DrawItem(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Calendar.CustomDrawDayNumberCellEventArgs) Handles DateEditTo.DrawItem
        ' Uses the same colouring rule as the From calendar.
        If e.Date < Now.Date Then
            e.Handled = True
            Return
        End If
        If _parent.IsOpenOn(e.Date) Then
            e.Style.ForeColor = Color.Black
        Else
            e.Style.ForeColor = Color.Red
        End If
    End Sub

    Private Sub DateEditFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateEditFrom.LostFocus
        ' The return value is ignored here; this call only refreshes the status label.
        ValidateInput()
    End Sub

    Private Sub DateEditTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateEditTo.LostFocus
        ValidateInput()
    End Sub

End Class
