' Backs the onboarding staff form. It can recursively lock the form's editable controls, send the
' welcome email through a preview dialog, fill the completed-info preview and its export buttons,
' export the stored TFN declaration, and clear unused pins when the form closes. Every path reads
' the shared CurrentOnboardEmployee and _onBoardingConfig. Sending requires SaveInfo to succeed
' first, and only a confirmed send writes status and sent details back through SendStaffEmail.
Imports ObsaTo.Core
Imports System.IO

Namespace WelroDex
Partial Public Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the control tree depth first. Any object reporting child controls is recursed into
    ''' rather than locked. Each other leaf, except buttons and labels, is made ReadOnly through
    ''' late binding. If that property is missing, it falls back to Enabled = False, and objects
    ''' supporting neither are left as they are.
    ''' </summary>
    Public Overloads Sub DisableEditableControls(FromObject As Object)
        Dim HasChildControls As Boolean = False
        Try
            ' An object without a Controls member throws here, and the exception is swallowed, so
            ' the object is treated as a leaf.
            HasChildControls = FromObject.Controls.Count > 0
        Catch ex As Exception

        End Try
        If HasChildControls Then
            For Each ctl As Object In FromObject.Controls
                ' Reset for each child so that a failed lookup does not reuse the previous child's
                ' True.
                HasChildControls = False
                Try
                    HasChildControls = ctl.Controls.Count > 0
                Catch ex As Exception

                End Try
                ' A container is never locked itself; only its leaves are.
                If HasChildControls Then
                    DisableEditableControls(ctl)
                ElseIf Not TypeOf ctl Is Button AndAlso Not TypeOf ctl Is Label Then
                    Try
                        ctl.ReadOnly = True
                    Catch ex As Exception
                        Try
                            ctl.Enabled = False
                        Catch ex2 As Exception

                        End Try
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stops unless SaveInfo returns True. Sent details are written only when the preview dialog
    ''' returns OK, but the fields are reset and InformationChanged is raised either way.
    ''' </summary>
    Private Sub SendOnboardingEmail(sender As Object, e As EventArgs)

        Dim ContactEmails As String
        Dim ContactEmail As String
        Dim FirstName As String
        Dim EndMessageText As String
        Dim Attachments_Standard As List(Of String)
        Dim Config As Staff_OnBoarding.OnBoardingConfig
        Dim SA As SportalFileStore
        Dim Dlg As frmOnboardingEmailPreview

        If Not SaveInfo() Then
            Return
        End If
        ContactEmails = ""
        If GetEmailForgot(_comodFiles.Access) <> "" Then
            ContactEmails = GetEmailForgot(_comodFiles.Access)
        End If
        Dim Listed As New HashSet(Of String) From {ContactEmails.ToUpper().Trim(), ""}
        For i As Integer = 0 To _onBoardingConfig.Site_Contacts.Count - 1
            ContactEmail = GetContactEmail(_onBoardingConfig.Site_Contacts(i))
            ' Skips a blank contact or one whose address is already in the list, ignoring case
            ' and surrounding spaces.
            If Listed.Add(ContactEmail.ToUpper().Trim()) Then
                If ContactEmails = "" Then
                    ContactEmails = ContactEmail
                Else
                    ContactEmails = ContactEmails & "" & ContactEmail
                End If
            End If
        Next
        EndMessageText = MailServices.OnboardingEmailHelper.BuildWelcomeEmail(CStr(GetSportalSiteCode()), CurrentOnboardEmployee)
        FirstName = MailServices.OnboardingEmailHelper.BuildSiteNotice(CStr(GetSportalSiteCode()))
        Attachments_Standard = New List(Of String)
        Config = _onBoardingConfig
        For i As Integer = 0 To Config.ListOfStandardEmailAttachments.Count - 1
            SA = Config.ListOfStandardEmailAttachments(i)
            ' Each standard attachment is written out, and the path that GetFileToDisk returns is
            ' handed to the preview dialog.
            Attachments_Standard.Add(SA.GetFileToDisk("", ""))
        Next
        Config = Nothing
        Dlg = New frmOnboardingEmailPreview(_txtEmail.Text, ContactEmails, FirstName, EndMessageText, Attachments_Standard)
        Helpers2.SkinModule.SkinFormAndFitScreen(Dlg, True)

        ' Any result other than OK, including Cancel, leaves the employee record unchanged.
        If Dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Failed to Send", MsgBoxStyle.OkOnly, Nothing)
        Else
            CurrentOnboardEmployee.OnboardingStatus = Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Sent_To_Employee
            CurrentOnboardEmployee.WelcomeEmailHTML = Dlg.EmailbodyUsed
            CurrentOnboardEmployee.WelcomeEmailSent = True
            CurrentOnboardEmployee.WelcomeEmailSentOn = Now
            ' The recipient is read back from the dialog's To box, so an address edited in the
            ' preview is what gets recorded.
            SetWelcomeEmailSentToEmail(CurrentOnboardEmployee, Dlg.txtEmailTo.Text)
            OnBoardingSupport.SportalHelpers.SendStaffEmail(CStr(GetStaffPinCode(CurrentOnboardEmployee)), CurrentOnboardEmployee, Staff_OnBoarding.OnBoardingConfig.eUpdateactions.Save)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sent", MsgBoxStyle.OkOnly, Nothing)
        End If
        ResetFields(Me)
        RaiseEvent InformationChanged()
        ' Closes only when the form was opened for a selected staff item or entry; otherwise it
        ' stays open with the fields reset.
        If _selectedStaffItem IsNot Nothing OrElse _selectedEntry IsNot Nothing Then
            Close()
        End If

    End Sub

    Private Sub HandleFormClosed(sender As Object, e As FormClosedEventArgs)
        ClearUnusedPins()
    End Sub

    ''' <summary>
    ''' An empty token-replaced email closes the form before any button or browser state is touched.
    ''' </summary>
    Public Sub LoadCompletedInfo()

        Dim EmailText As String
        EmailText = MailServices.OnboardingEmailHelper.ReplaceEmailTokens(Me, _onBoardingConfig, CurrentOnboardEmployee, False, "")
        If EmailText = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Close()
            Exit Sub
        End If
        Path.GetTempPath()
        With CurrentOnboardEmployee
            If .TFNDeclarationAttachment Is Nothing Then
                btnSaveTFN.Enabled = False
            ElseIf .TFNDeclarationAttachment.FileStoreFileName = "" Then
                btnSaveTFN.Enabled = False
            Else
                btnSaveTFN.Enabled = True
            End If
            btnSaveTFN.Enabled = True
            ' ANDing with the current Visible value means this can only hide the button, never
            ' reveal one already hidden. It stays visible only when the TFN action is
            ' UploadScannedForm.
            btnSaveTFN.Visible = btnSaveTFN.Visible AndAlso _onBoardingConfig.ATOTFNFormaction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm

            If .SFNDeclarationAttachment Is Nothing Then
                btnSaveSFN.Enabled = False
            ElseIf .SFNDeclarationAttachment.FileStoreFileName = "" Then
                btnSaveSFN.Enabled = False
            Else
                btnSaveSFN.Enabled = True
            End If
            btnSaveSFN.Enabled = True
            btnSaveSFN.Visible = btnSaveSFN.Visible AndAlso _onBoardingConfig.ATOSuperFormAction = Staff_OnBoarding.OnBoardingConfig.eATOFormActions.UploadScannedForm

            ' Relies on the enum's ordering, so every status declared after Completed_By_Employee
            ' also shows the payroll button.
            If CurrentOnboardEmployee.OnboardingStatus >= Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Completed_By_Employee Then
                btnSendEmailtoPayroll.Visible = True
            Else
                btnSendEmailtoPayroll.Visible = False
            End If
        End With

        ' Clearing the text and calling OpenNew gives a fresh document, so Write replaces the
        ' previous preview instead of appending to it.
        PreviewBrowser.DocumentText = ""
        PreviewBrowser.Document.OpenNew(True)
        PreviewBrowser.Document.Title = CurrentOnboardEmployee.FirstName & "_" & CurrentOnboardEmployee.SurName
        PreviewBrowser.Document.Write(EmailText)
        PreviewBrowser.Document.Title = CurrentOnboardEmployee.FirstName & "_" & CurrentOnboardEmployee.SurName
        PreviewBrowser.Refresh()
    End Sub

    Private Sub ExportTfnDeclaration(sender As Object, e As EventArgs)
        ' A missing attachment and an empty store file name are both treated as having nothing to
        ' export.
        If CurrentOnboardEmployee.TFNDeclarationAttachment Is Nothing OrElse CurrentOnboardEmployee.TFNDeclarationAttachment.FileStoreFileName = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There is no Online Form to Download", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim DefaultFileName As String = ""
        Dim SFNFilename As String = ""
        Dim FolderPath As String
        Dim SaveName As String
        Dim fd As SaveFileDialog
        Dim tempName As String = CurrentOnboardEmployee.TFNDeclarationAttachment.FileStoreFileName
        ' Keeps the text after the last backslash. InStrRev returns 0 when there is none, so Mid
        ' starts at 1 and keeps the whole name. For example, "store\forms\tfn.pdf" gives "tfn.pdf"
        ' and a default of FirstName_SurName_tfn.pdf.
        SFNFilename = Mid(tempName, InStrRev(tempName, "\") + 1)
        fd = New SaveFileDialog
        DefaultFileName = CurrentOnboardEmployee.FirstName & "_" & CurrentOnboardEmployee.SurName & "_" & SFNFilename
        fd.FileName = DefaultFileName
        If fd.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' GetFileToDisk takes the folder and the file name separately, so the chosen path is split
        ' here.
        FolderPath = My.Computer.FileSystem.GetParentPath(fd.FileName)
        SaveName = My.Computer.FileSystem.GetName(fd.FileName)
        CurrentOnboardEmployee.TFNDeclarationAttachment.GetFileToDisk(FolderPath, SaveName)
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo, Nothing) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If
        ' Runs only after Yes, and opens the saved file with its default shell handler.
        Process.Start(fd.FileName)

    End Sub
End Class
End Namespace
