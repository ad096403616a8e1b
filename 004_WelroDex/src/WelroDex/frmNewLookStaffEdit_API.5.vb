' Checks the payroll and HR fields on the staff edit form before it is saved: TFN or no-TFN
' details, the super fund ABN, the SMSF BSB or the fund USI, and the bank account rows with their
' splits. Each failed check assigns a message-table text to scrMain(True), shows a dialog, focuses
' the offending control and returns False. Checks run in order and stop at the first failure.
' Returns True when every check passes or when payroll checks do not apply.
Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    ''' <summary>
    ''' True means there is no payroll error to focus on, either because the checks were skipped or
    ''' because everything passed. False means a field failed and focus has already moved to that
    ''' field.
    ''' </summary>
    Protected Overrides Function PayrollOrHRErrorFocus() As Boolean

        'check access
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                Return True
            End If
        End If

        If Not _comodFiles.Access.AllowedPayrollOrHR() Then
            Return True
        End If

        ' Staff marked as non-payroll have no payroll details to validate.
        If mbIsNonPayroll = True Then
            Return True
        End If

        Dim dtmDateChecker As Date
        Dim strDateEntered As String

        ' When no TFN is supplied because an application has been lodged, the advised date must be
        ' present, must parse and must not be in the future. When a TFN is expected, the typed
        ' number must be valid.
        If chkNoTFN(False) AndAlso GetNewComboSelectedValue(cboNoTFNReason) = ObsaTo.Core.TFNStatus.Employee_has_advised_application_or_enquiry_is_lodged Then

            ' The picker value is converted to text so an empty value and unparseable text can
            ' each be reported separately.
            strDateEntered = dtpNoTFNAdvised.Value

            If strDateEntered = "" Then
                scrMain(True) = CStr(GetItemByIndex(40184))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970068)), MsgBoxStyle.OkOnly, Nothing)
                dtpNoTFNAdvised.Focus()
                Return False
            End If

            Try
                ' CDate throws on text it cannot parse, and the Catch reports that as an invalid
                ' date.
                dtmDateChecker = CDate(strDateEntered)
            Catch ex As Exception
                scrMain(True) = StringTable.GetMessageText(40184)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(310818), MsgBoxStyle.Exclamation, Nothing)
                dtpNoTFNAdvised.Focus()
                Return False
            End Try

            ' Both sides are compared as dates only, so a date of today passes whatever the time
            ' of day.
            If dtmDateChecker.Date > Now.Date Then
                scrMain(True) = CStr(GetItemByIndex(40184))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(970252), MsgBoxStyle.Exclamation, Nothing)
                dtpNoTFNAdvised.Focus()
                Return False
            End If

        ElseIf Not chkNoTFN(False) Then

            ' Spaces are removed first, so a TFN typed in groups is checked as a plain run of
            ' digits.
            If Not IsValidTfn(CType(GetTfnTextBox(Me), NewTextBox).Text.Replace(" ", "")) Then

                'txtTFN focus
                scrMain(True) = CStr(GetItemByIndex(40184))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970314)), MsgBoxStyle.OkOnly, Nothing)
                txtTFN.Focus()
                Return False

            End If

        End If

        'ABN
        Dim strABN As String = CType(ReadFundAbn(Me), NewTextBox).Text.Replace(" ", "")

        ' The fund ABN is optional, so an empty value is not validated. The stripped value is
        ' reused below for the USI check.
        If strABN <> "" Then
            If Not WelroDex.PayrollUtilsv2_0.modAPIPayrollv2_0.IsValidABN(strABN) Then

                scrMain(True) = CStr(GetItemByIndex(969226))
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970400)), MsgBoxStyle.OkOnly, Nothing)
                CType(ReadFundAbn(Me), NewTextBox).Focus()
                Return False

            End If
        End If

        ' A self-managed fund is identified by its BSB, while any other fund is identified by a
        ' USI that is validated against the ABN.
        If Me.chkSMSF.Checked Then

            Dim strBSB As String = Replace(CType(ReadFundBsb(Me), NewTextBox).Text, " ", "")

            If strBSB <> "" Then
                If Not IsValidBsb(strBSB) Then
                    scrMain(True) = StringTable.GetMessageText(743914)
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(970452), MsgBoxStyle.OkOnly, Nothing)
                    CType(ReadFundBsb(Me), NewTextBox).Focus()
                    Return False
                End If
            End If

        Else

            'USI
            Dim strUSINumber As String = Replace(CType(ReadFundUsIorEsaText(Me), NewTextBox).Text, " ", "")

            If strUSINumber <> "" Then

                If Not WelroDex.PayrollUtilsv2_0.modAPIPayrollv2_0.IsValidUSI(strUSINumber, strABN) Then

                    scrMain(True) = CStr(GetItemByIndex(969226))
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970504)), MsgBoxStyle.OkOnly, Nothing)
                    CType(ReadFundUsIorEsaText(Me), NewTextBox).Focus()
                    Return False

                End If

            End If

        End If

        ' The bank section is checked when splitting is on, or when any primary account field has
        ' text. Once entered, the name, BSB and account number of the primary row are all
        ' required.
        If chkSplit(False) OrElse CType(ReadAccountNameTextBox0(Me), NewTextBox).Text.Trim() <> "" OrElse Trim(CType(ReadBsbTextBox0(Me), NewTextBox).Text) <> "" OrElse Trim(CType(ReadAccountNoTextBox0(Me), NewTextBox).Text) <> "" Then

            Dim intTotal As Integer
            Dim intSplits As Integer
            Dim ctlBusiness As WelroDex.NewTextBox
            Dim nudSplit As NewNumericUpDown

            intTotal = 0
            ' Without splitting, intSplits is 0 and the loop checks only row 0. With a split count
            ' of N, rows 0 to N are checked, which is N+1 rows.
            intSplits = CInt(If(chkSplit(False), CType(ReadUpdSplit(Me), NumericUpDown).Value, 0D))

            'loop through all the grid values checking if a name has been entered
            For intCount As Integer = 0 To intSplits

                If intCount = 0 Then
                    ctlBusiness = CType(ReadAccountNameTextBox0(Me), NewTextBox)
                Else
                    ' Rows after 0 live in numbered containers inside nlpPayment, and their
                    ' controls are found by name with the row index appended.
                    ctlBusiness = CType(nlpPayment.Controls(CStr(GetItemByIndex(969278)) & CStr(intCount)).Controls(StringTable.GetMessageText(969300) & CStr(intCount)), NewTextBox)
                End If

                If Trim(ctlBusiness.Text) = "" Then
                    scrMain(True) = CStr(GetItemByIndex(743914))
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970556)), MsgBoxStyle.OkOnly, Nothing)
                    ctlBusiness.Focus()
                    Return False
                End If

                If intCount = 0 Then
                    ctlBusiness = CType(ReadBsbTextBox0(Me), NewTextBox)
                Else
                    ctlBusiness = CType(nlpPayment.Controls(StringTable.GetMessageText(969278) & CStr(intCount)).Controls(StringTable.GetMessageText(969334) & CStr(intCount)), NewTextBox)
                End If

                If Not IsValidBsb(Replace(ctlBusiness.Text, " ", "")) Then
                    scrMain(True) = CStr(GetItemByIndex(743914))
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(970452), MsgBoxStyle.OkOnly, Nothing)
                    ctlBusiness.Focus()
                    Return False
                End If

                If intCount = 0 Then
                    ctlBusiness = CType(ReadAccountNoTextBox0(Me), NewTextBox)
                Else
                    ctlBusiness = CType(nlpPayment.Controls(CStr(GetItemByIndex(969278)) & CStr(intCount)).Controls(StringTable.GetMessageText(969352) & CStr(intCount)), NewTextBox)
                End If

                If Trim(ctlBusiness.Text) = "" Then
                    scrMain(True) = CStr(GetItemByIndex(743914))
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(970616), MsgBoxStyle.OkOnly, Nothing)
                    ctlBusiness.Focus()
                    Return False
                End If

                If chkSplit(False) Then
                    ' Only rows whose index is below the split count have their amount checked and
                    ' totalled, so row N is excluded.
                    If intCount < CType(ReadUpdSplit(Me), NumericUpDown).Value Then

                        If intCount = 0 Then
                            nudSplit = updSplit_0
                        Else
                            nudSplit = CType(nlpPayment.Controls(StringTable.GetMessageText(969278) & CStr(intCount)).Controls(StringTable.GetMessageText(969382) & CStr(intCount)), NewNumericUpDown)
                        End If

                        If nudSplit.Value = 0 Then
                            scrMain(True) = StringTable.GetMessageText(743914)
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(441730)) & If(chkSplitByPercent.Checked, StringTable.GetMessageText(970710), CStr(GetItemByIndex(970680))), MsgBoxStyle.OkOnly, Nothing)
                            nudSplit.Focus()
                            Return False
                        End If

                        ' Amounts are summed in hundredths as an integer. For example, 25.5
                        ' becomes 2550.
                        intTotal = CInt(intTotal + nudSplit.Value * 100)

                    End If
                End If

            Next

            If chkSplit(False) Then
                If chkSplitByPercent.Checked Then
                    ' Under percentage splits, the checked rows must total less than 100 percent.
                    ' For example, 60 and 40 give 10000 and are rejected, while 60 and 39.99 give
                    ' 9999 and pass.
                    If intTotal >= 10000 Then
                        scrMain(True) = CStr(GetItemByIndex(743914))
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(970734)) & CStr(CInt(intTotal / 100)) & StringTable.GetMessageText(16844), MsgBoxStyle.OkOnly, Nothing)
                        Return False
                    End If
                End If
            End If

        End If

        ' Every applicable check passed.
        Return True

    End Function

End Class
End Namespace
