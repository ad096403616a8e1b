' Event handlers for the onboarding staff form, followed by a set of shared helpers that read or
' replace the form's control fields. The handlers save the current employee's SFN declaration
' attachment to a user-chosen file. They also preview and send the payroll email and move the
' employee's onboarding status forward. Other handlers print the preview browser, clear a sender's
' value when another property is empty, and hand focus to the status combo. Every shared helper
' receives the form or control as Object and casts it back with DirectCast. Callers that hold only
' an Object reference can therefore set up or query the form's controls, and a wrong type raises
' InvalidCastException.
Imports WelroDex.BridaToService
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports ObsaTo
Imports C1.Win.C1Schedule
Imports C1.Win.C1Chart.Imaging
Imports System.Security.Permissions
Imports System.Security.Principal
Imports C1.C1Pdf
Imports WelroDex.Staff_OnBoarding
Imports WelroDex.Payroll_Email
Imports C1.Win.C1Report
Imports System.Drawing.Printing

Namespace WelroDex
Partial Public Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    ' Repeats dteDOB of frmOnboardingStaffManagement.2.designer.vb (line 16), the designer copy that is built.
#If False Then
    Friend WithEvents dteDOB As C1.Win.C1Input.C1DateEdit
#End If

    ''' <summary>
    ''' Writes the employee's SFN declaration attachment to a path the user picks, then offers to
    ''' open it. If the stored attachment has an empty file name, it shows a message and returns
    ''' before any dialog appears.
    ''' </summary>
    Private Sub DownloadSfnDeclaration(sender As Object, e As EventArgs) Handles btnSaveSFN.Click

        If CStr(GetFileStoreFileName(CurrentOnboardEmployee.SFNDeclarationAttachment)) = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(460856)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim sFileName As String = ""
        Dim sExtension As String = ""
        Dim sStoredName As Object = GetFileStoreFileName(GetSfnDeclarationAttachment(CurrentOnboardEmployee))
        ' The extension is the tail of the stored name, starting at the last occurrence of the
        ' separator text from message 17374, and it keeps that separator. If the separator does
        ' not occur, InStrRev returns 0 and Mid raises an ArgumentException, because its start
        ' must be at least 1.
        sExtension = CStr(Mid(CStr(sStoredName), InStrRev(CStr(sStoredName), StringTable.StringTable.GetMessageText(17374))))

        Dim dlgSave As SaveFileDialog = New SaveFileDialog()
        ' The suggested name is built as first name, resource text 4832, surname, resource text
        ' 460948 and then the extension. So the saved file keeps the stored file's type, while the
        ' employee's name determines the rest.
        sFileName = CStr(GetFirstName(CurrentOnboardEmployee)) & CStr(GetResourceString(4832)) & CurrentOnboardEmployee.Surname & CStr(GetResourceString(460948)) & sExtension
        dlgSave.FileName = sFileName

        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The write happens only after the dialog returns OK, so cancelling leaves the disk
            ' untouched. The attachment must be a SportalFileStore, or the CType conversion fails.
            CType(GetSfnDeclarationAttachment(CurrentOnboardEmployee), SportalFileStore).GetFileToDisk(dlgSave.FileName, "")
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(460796)), MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                ' The saved path goes to StartProcess only when the user answers Yes to the
                ' follow-up prompt.
                StartProcess(dlgSave.FileName)
            End If
        End If

    End Sub

    'Payroll Processing
    Private Sub FinaliseAndPreviewEmail(sender As Object, e As EventArgs)

        Dim sBody As String
        Dim sSubject As String
        Dim sFrom As String
        Dim sEmail As String
        Dim frmEmailPreview As Form

        ' The body and subject both depend on the site code, and the body also depends on the
        ' current employee. The sender comes from the access settings, and the recipient is the
        ' configured centralised payroll contact.
        sBody = MailServices.OnboardingEmailHelper.BuildPayrollEmail(Me, CStr(GetSportalSiteCode()), CurrentOnboardEmployee)
        sSubject = MailServices.OnboardingEmailHelper.BuildSiteNotice(CStr(GetSportalSiteCode()))
        sFrom = CStr(GetEmailForgot(_comodFiles.Access))
        sEmail = CStr(GetContactEmail(_onBoardingConfig.Centralised_Payroll_Contact))

        frmEmailPreview = New frmOnboardingEmailPreview(sEmail, sFrom, sSubject, sBody, Nothing)
        ' Skinning and fitting must happen before ShowFormDialog, so the preview opens already
        ' styled and sized to the screen.
        Helpers2.SkinModule.SkinFormAndFitScreen(frmEmailPreview, True)
        If ShowFormDialog(frmEmailPreview, Me) = Windows.Forms.DialogResult.OK Then
            ' The status is chosen as follows. If the employee is non-payroll staff and is not
            ' flagged as do-not-send, the status becomes Sent_To_Payroll. Every other combination
            ' becomes Finalised, for example a payroll employee, or a non-payroll employee who is
            ' flagged do-not-send. The operator is And, not AndAlso, so both checks always run.
            If IsNonPayrollStaff(CurrentOnboardEmployee) And Not IsDoNotSendToCentralisedPayroll(CurrentOnboardEmployee) Then
                ' Sent_To_Payroll goes through SetOnboardingStatus, while Finalised is assigned
                ' straight to the property. Any extra work inside SetOnboardingStatus therefore
                ' applies only to the Sent_To_Payroll case.
                SetOnboardingStatus(CurrentOnboardEmployee, Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Sent_To_Payroll)
            Else
                CurrentOnboardEmployee.OnBoardingStatus = Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Finalised
            End If
            ' The status is set before this call, so the employee passed with the Save action
            ' already carries the new status.
            OnBoardingSupport.SportalHelpers.SendStaffEmail(CurrentOnboardEmployee.PinCode, CurrentOnboardEmployee, Staff_OnBoarding.OnBoardingConfig.eUpdateactions.Save)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(425266)), MsgBoxStyle.OkOnly, Nothing)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(425378)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

    End Sub

    Private Sub PrintOnboardingPreview(sender As Object, e As EventArgs)
        ' Uses GetWb to reach PreviewBrowser and opens the WebBrowser print-preview dialog for
        ' whatever document the browser currently holds. If the field is not a WebBrowser, the
        ' DirectCast throws.
        DirectCast(GetWb(Me), WebBrowser).ShowPrintPreviewDialog()
    End Sub

    Private Sub ClearStoreSelection(sender As Object, e As EventArgs)
        ' Both property names come from the string table, and the get and set are resolved at run
        ' time against the sender. This only works with Option Strict Off. In VB string
        ' comparison, a result of Nothing also counts as equal to an empty string.
        If InvokeLateGet(sender, Nothing, GetResourceString(27414), New Object() {}, Nothing, Nothing, Nothing) = "" Then
            ' The one-element array holds the value for LateSet, and that element is Nothing. So
            ' the named property is set to Nothing only when the first property read as empty.
            Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(sender, Nothing, CStr(GetResourceString(26234)), New Object(0) {}, Nothing, Nothing)
        End If
    End Sub

    Private Sub LoadStatusOptions(sender As Object, e As EventArgs)
        ' The combo is enabled before Select is called because a disabled control cannot take
        ' focus. If the order were reversed, Select would do nothing.
        SetControlEnabled(GetCmbStatus(Me), True)
        cmbStatus.Select()
    End Sub

    ''' <summary>
    ''' The form argument must be a frmOnboardingStaffManagement. Any other type raises
    ''' InvalidCastException, while Nothing produces a NullReferenceException when the field is
    ''' read.
    ''' </summary>
    Friend Shared Function GetWb(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).PreviewBrowser
    End Function

    ''' <summary>
    ''' Each Set helper casts the form back to frmOnboardingStaffManagement and the value to the
    ''' field's declared control type, then assigns it. The value may be Nothing, which DirectCast
    ''' lets through. A value of the wrong type throws, and the field is left unchanged.
    ''' </summary>
    Friend Shared Sub SetLabel1(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label1 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetGeneralGroup(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).grpGeneral = DirectCast(value, System.Windows.Forms.GroupBox)
    End Sub

    Friend Shared Sub SetNonPayrollPanel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).pnlNonPayroll = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetNonPayrollCheckBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).chkNonPayrollStaff = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetDoNotSendCheckBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).chkDoNotSendToCentral = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetStatusCombo(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).cmbStatus = DirectCast(value, System.Windows.Forms.ComboBox)
    End Sub

    Friend Shared Sub SetStartDateEdit(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).dteStart = DirectCast(value, C1.Win.C1Input.C1DateEdit)
    End Sub

    Friend Shared Sub SetDobDateEdit(form As Object, value As Object)
        ' This sets the same dteDOB field that GetDobEdit returns, so a control set here is the
        ' one later reads receive.
        DirectCast(form, frmOnboardingStaffManagement).dteDOB = DirectCast(value, C1.Win.C1Input.C1DateEdit)
    End Sub

    Friend Shared Sub SetLabel15(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label15 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel14(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label14 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel7(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label7 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel6(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label6 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel4(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label4 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetGenderCombo(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).cmbgender = DirectCast(value, System.Windows.Forms.ComboBox)
    End Sub

    Friend Shared Sub SetEmailTextBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).txtEmail = DirectCast(value, System.Windows.Forms.TextBox)
    End Sub

    Friend Shared Sub SetStoreLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblStore = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetPayrollCodeTextBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).txtPayrollCode = DirectCast(value, System.Windows.Forms.TextBox)
    End Sub

    Friend Shared Sub SetPayrollCodeLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblPayrollCode = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetDisplayNameLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblDisplayName = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetDisplayNameTextBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).txtDisplayName = DirectCast(value, System.Windows.Forms.TextBox)
    End Sub

    Friend Shared Sub SetDobLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblDOB = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetSurnameLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblSurname = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetSurnameTextBox(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).txtSurname = DirectCast(value, System.Windows.Forms.TextBox)
    End Sub

    Friend Shared Sub SetStoreCombo(form As Object, value As Object)
        ' Unlike the other combo helpers, this one requires a uctSortedCombo rather than a plain
        ' ComboBox.
        DirectCast(form, frmOnboardingStaffManagement).cboStore = DirectCast(value, uctSortedCombo)
    End Sub

    Friend Shared Sub SetOptionalPayInfoGroup(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).gbOptionalPayInfo = DirectCast(value, System.Windows.Forms.GroupBox)
    End Sub

    Friend Shared Sub SetDeptPanel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).pnldept = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetLabel13(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label13 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetDepartmentLabel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).lblDepartment = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel3(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label3 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetPayGroupCombo(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).cboPayGroup = DirectCast(value, System.Windows.Forms.ComboBox)
    End Sub

    Friend Shared Sub SetNormalButtonsPanel(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).pnlNormalButtons = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetClearButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnClear = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetDeleteButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnDelete = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetPanel1(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Panel1 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetPanel2(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Panel2 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetSaveAndSendButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnSaveandSend = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetPanel3(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Panel3 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetCloseButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnClose = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetNewStaffTabPage(form As Object, value As Object)
        ' This tab page helper expects a C1DockingTabPage, not a standard WinForms TabPage.
        DirectCast(form, frmOnboardingStaffManagement).tpEnterNewStaff = DirectCast(value, C1.Win.C1Command.C1DockingTabPage)
    End Sub

    Friend Shared Sub SetChangeStatusButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnChangeStatus = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetSaveToStaffButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnSaveToStaff = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetPrintOnboardingButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnPrintCompletedOnboarding = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetSendEmailToPayrollButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnSendEmailtoPayroll = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetSaveSfnButton(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).btnSaveSFN = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetLabel16(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label16 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetLabel17(form As Object, value As Object)
        DirectCast(form, frmOnboardingStaffManagement).Label17 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    ''' <summary>
    ''' Each Get helper returns its field typed as Object. Callers must cast the result back before
    ''' using any member of the control.
    ''' </summary>
    Friend Shared Function GetGeneralGroup(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).grpGeneral
    End Function

    ''' <summary>
    ''' Layout stays suspended until a matching ResumeLayout call on the same control, so each call
    ''' here needs that partner.
    ''' </summary>
    Friend Shared Sub SuspendControlLayout(control As Object)
        DirectCast(control, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    Friend Shared Function GetNonPayrollPanel(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).pnlNonPayroll
    End Function

    ''' <summary>
    ''' Works for any component that implements ISupportInitialize, such as the C1DateEdit fields.
    ''' Initialization is only complete after a matching EndInit call.
    ''' </summary>
    Friend Shared Sub BeginInitialise(component As Object)
        DirectCast(component, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub

    Friend Shared Function GetDobEdit(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).dteDOB
    End Function

    Friend Shared Function GetDeptPanel(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).pnldept
    End Function

    Friend Shared Function GetPayGroupPanel(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).pnlPayGroup
    End Function

    Friend Shared Function GetStaffControl(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).c1tcStaff
    End Function

    Friend Shared Function GetNewEmployeeSubmittedTab(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).tpNewEmployeeSubmittedInfo
    End Function

    Friend Shared Function GetReviewPanel(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).pnlReview
    End Function

    Friend Shared Sub SetLabelAutoSize(label As Object, value As Boolean)
        DirectCast(label, System.Windows.Forms.Label).AutoSize = value
    End Sub

    ''' <summary>
    ''' Transparent is accepted as a BackColor only by controls that support transparent back
    ''' colours, such as Label. For other controls, the Control.BackColor setter raises an
    ''' ArgumentException.
    ''' </summary>
    Friend Shared Function GetTransparentColor() As System.Drawing.Color
        Return System.Drawing.Color.Transparent
    End Function

    Friend Shared Sub SetControlBackColor(control As Object, value As System.Drawing.Color)
        DirectCast(control, System.Windows.Forms.Control).BackColor = value
    End Sub

    Friend Shared Sub SetControlLocation(control As Object, value As System.Drawing.Point)
        DirectCast(control, System.Windows.Forms.Control).Location = value
    End Sub

    Friend Shared Function GetLabel1(form As Object) As Object
        Return DirectCast(form, frmOnboardingStaffManagement).Label1
    End Function

    ''' <summary>
    ''' Wraps the string-table lookup and returns it as Object. That is why callers throughout the
    ''' form wrap each result in CStr.
    ''' </summary>
    Friend Shared Function GetResourceString(id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetControlSize(control As Object, value As System.Drawing.Size)
        DirectCast(control, System.Windows.Forms.Control).Size = value
    End Sub

    Friend Shared Sub SetControlTabIndex(control As Object, value As Integer)
        DirectCast(control, System.Windows.Forms.Control).TabIndex = value
    End Sub

    ''' <summary>
    ''' The value must be a String or Nothing, because DirectCast does not convert other types into
    ''' text.
    ''' </summary>
    Friend Shared Sub SetLabelText(label As Object, value As Object)
        DirectCast(label, System.Windows.Forms.Label).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Returns the control's child collection typed as Object, so callers can add or remove
    ''' children without knowing the control's concrete type.
    ''' </summary>
    Friend Shared Function GetControlControls(control As Object) As Object
        Return DirectCast(control, System.Windows.Forms.Control).Controls
    End Function

End Class
End Namespace
