' Copies the staff edit form's payroll fields into a staff detail record, overriding the base
' form's save step. The method returns early, changing nothing, when this location is not the
' payroll bureau under centralised payroll, when the user lacks payroll or HR access, or when the
' staff member is non-payroll. Otherwise it fills in three areas in turn: taxation settings, the
' first superannuation fund, and a rebuilt list of bank accounts. The bank account controls after
' the first are found by name inside numbered panels.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Protected Overrides Sub PersistStaffDetail(ByRef StaffDetailToChange As StaffDetailListItem)
        Dim CurrTax As TaxationDetails
        Dim Max As Integer
        Dim Counter As Integer
        Dim BankAcc As BankAccount
        Dim txtAcctNm As NewTextBox
        Dim numSplit As NewNumericUpDown

        Dim CurrPayDetail As PaymentDetails
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                Exit Sub
            End If
        End If

        If Not _comodFiles.Access.AllowedPayrollOrHR() Then
            Exit Sub
        End If

        If mbIsNonPayroll Then
            Exit Sub
        End If

        CurrTax = StaffDetailToChange.Taxation
        CurrTax.TFN = txtTFN.Text.Replace("-", "")
        ' The combo's position is cast straight to the enum, so the item order must match the
        ' enum's values.
        CurrTax.Basis = CType(cboEmploymentBasis.SelectedIndex, EmploymentBasis)

        If chkNoTFN.Checked Then
            CurrTax.TFNStatus = CType(CInt(cboNoTFNReason.SelectedValue), TFNStatus)
        Else
            CurrTax.TFNStatus = TFNStatus.Provided
        End If

        CurrTax.TFNStatusAdvisedOn = CDate(dtpNoTFNAdvised.Value)

        CurrTax.PAYGClass = CType(CInt(cboPaygClass.SelectedValue), PAYGClassification)

        CurrTax.TaxFreeThreshClaimed = chkTaxFreeThreshold.Checked

        CurrTax.ForeignResident = chkForeignResident.Checked

        CurrTax.HasLoan = chkATOLoan.Checked

        If chkWithholdExtra.Checked Then
            ' Dollars become whole cents, e.g. 12.50 gives 1250.
            CurrTax.ExtraWithholdingCentsPerPay = CInt(updWithholdExtra.Value * 100)
        Else
            CurrTax.ExtraWithholdingCentsPerPay = 0
        End If

        CurrTax.TaxOffset = If(chkTaxOffset.Checked, CInt(updOffset.Value), 0)

        ' Pensioner status is kept only when both the offset and pensioner boxes are ticked. Any
        ' other case resets it.
        If chkTaxOffset.Checked AndAlso chkPensioner.Checked Then
            CurrTax.PensionerStatus = CType(CInt(cboPensioner.SelectedValue), PensionerStatus)
        Else
            CurrTax.PensionerStatus = PensionerStatus.Not_a_pensioner
        End If

        If chkMedicare.Checked Then
            If chkMedicareIncrease.Checked Then
                ' Indexes 0, 1 and 2 map to 1.00%, 1.25% and 1.50% stored times 100. Any other
                ' index has no case, so the previous value stays.
                Select Case cboMedicareIncrease.SelectedIndex
                    Case 0
                        CurrTax.MedicarePcntTimes100 = 100
                    Case 1
                        CurrTax.MedicarePcntTimes100 = 125
                    Case 2
                        CurrTax.MedicarePcntTimes100 = 150
                End Select
            Else
                CurrTax.MedicarePcntTimes100 = 0
            End If

            ' Without a variation, the spouse, income and children fields are zeroed so that stale
            ' figures are not kept.
            If chkMedicareVariation.Checked Then
                CurrTax.MedicareVariation = CType(CInt(cboMedicareVariation.SelectedValue), MedicareLevyVariation)
                CurrTax.HasSpouse = chkHasSpouse.Checked
                CurrTax.WklyIncomeWithSpouseCents =
                    CInt(updWeeklyIncome.Value * 100)
                CurrTax.DependentChildren = CInt(updDependentChildren.Value)
            Else
                CurrTax.MedicareVariation = MedicareLevyVariation.None
                CurrTax.HasSpouse = False
                CurrTax.WklyIncomeWithSpouseCents = 0
                CurrTax.DependentChildren = 0
            End If
        Else
            ' With Medicare unticked, every Medicare field is reset, whatever the other Medicare
            ' controls show.
            CurrTax.MedicarePcntTimes100 = 0
            CurrTax.MedicareVariation = MedicareLevyVariation.None
            CurrTax.HasSpouse = False
            CurrTax.WklyIncomeWithSpouseCents = 0
            CurrTax.DependentChildren = 0
        End If

        CurrTax = Nothing

        ' Only the first fund is edited, so one is created when the list is empty. Any other funds
        ' are left as they are.
        If StaffDetailToChange.SuperFunds.Count = 0 Then
            StaffDetailToChange.SuperFunds.Add(New SuperFund())
        End If

        With StaffDetailToChange.SuperFunds(0)
            .ABN = txtFundABN.Text.Replace("-", "")
            .Name = txtFundName.Text.Trim()
            .Address.Line1 = txtFundAddressLine1.Text.Trim()
            .Address.Line2 = txtFundAddressLine2.Text.Trim()
            .Address.Suburb = txtFundSuburb.Text.Trim()
            .Address.State = CType(CInt(cboFundState.SelectedValue), State)
            .Address.Postcode = txtFundPostcode.Text.Trim()
            .Phone = txtFundPhone.Text.Trim()
            .IsSMSF = chkSMSF.Checked
            .USIorESA = txtFundUSIorESA.Text.Trim()
            .AccountName = txtFundAccountName.Text.Trim()
            .MemberNo = txtMemberNo.Text.Trim()
            ' The BSB and account number are saved with dashes removed, whatever the SMSF box
            ' shows.
            .SMSF_BSB = txtFundBSB.Text.Replace("-", "")
            .SMSF_AccountNo = txtFundAccountNo.Text.Replace("-", "")
        End With

        ' Bank Accounts
        CurrPayDetail = StaffDetailToChange.Payment
        CurrPayDetail.PortionIsPercent = chkSplitByPercent.Checked
        ' The list is replaced on every save, so accounts come only from what the controls show
        ' now.
        CurrPayDetail.BankAccounts = New List(Of BankAccount)

        ' The loop runs from 0 to Max inclusive. A split value of 2 gives three accounts, and no
        ' split gives only account 0.
        Max = CInt(If(chkSplit.Checked, updSplit.Value, 0))
        For Counter = 0 To Max
            ' add the bank accounts individually into the object over in core,
            ' having pulled them out of the user controls.
            BankAcc = New BankAccount()
            ' Account 0 uses fixed controls. Account N needs a panel named "pnlBankAccount_N"
            ' holding "txtAccountName_N", "txtBSB_N", "txtAccountNo_N" and "numSplit_N". If the
            ' panel is missing, the Controls lookup returns Nothing and the chained call fails.
            txtAcctNm = CType(If(Counter = 0, txtAccountName_0,
                                 nlpPayment.Controls("pnlBankAccount_" & CStr(Counter)).Controls(String.Concat("txtAccountName_",
                                                                                                                       CStr(Counter)))), NewTextBox)
            BankAcc.Name = txtAcctNm.Text.Trim()
            txtAcctNm = CType(If(Counter = 0, txtBSB_0,
                                 nlpPayment.Controls("pnlBankAccount_" & CStr(Counter)).Controls(String.Concat("txtBSB_",
                                                                                                                       CStr(Counter)))), NewTextBox)
            BankAcc.BSB = txtAcctNm.Text.Replace("-", "")
            txtAcctNm = CType(If(Counter = 0, txtAccountNo_0,
                                 nlpPayment.Controls("pnlBankAccount_" & CStr(Counter)).Controls(String.Concat("txtAccountNo_",
                                                                                                                       CStr(Counter)))), NewTextBox)
            BankAcc.Number = txtAcctNm.Text.Replace("-", "")
            ' A portion is set only for counters below the split value. With a split of 2,
            ' accounts 0 and 1 get portions, and account 2 keeps a new BankAccount's default.
            If chkSplit.Checked AndAlso updSplit.Value > Counter Then
                numSplit =
                    CType(If(Counter = 0, updSplit_0,
                             nlpPayment.Controls("pnlBankAccount_" & CStr(Counter)).Controls(String.Concat("numSplit_",
                                                                                                                   CStr(Counter)))), NewNumericUpDown)
                ' The portion is stored times 100, e.g. 33.33 becomes 3333. Whether it is a
                ' percentage depends on PortionIsPercent.
                BankAcc.PortionTimes100 =
                    CInt(numSplit.Value * 100)
            End If
            CurrPayDetail.BankAccounts.Add(BankAcc)
        Next

        CurrPayDetail = Nothing
    End Sub

End Class
End Namespace
