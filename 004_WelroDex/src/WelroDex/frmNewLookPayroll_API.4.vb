' Sets up the payroll export form's buttons and fills its warning list from the current payroll
' settings. InitialiseButtons decides which buttons show, and which caption they carry, from the
' main and parallel payroll formats and the staff-allocation options. It then calls
' BuildPayrollWarnings, which rebuilds the list in ncoPrint. HasActiveGroup supports the warnings
' by loading pay groups for a batch and checking the group in effect now.
Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    Protected Overrides Sub InitialiseButtons()

        ' Reallocation is hidden when unreallocated timesheets are created automatically, or when
        ' staff cannot be assigned to more than one store.
        If _comodFiles.GarviDex.CreateUnreallocTS OrElse Not _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then
            btnReallocate.Visible = False
        End If
        btnCompareMYOB.Visible = False

        If _comodMain.UsingXero(False) OrElse (_comodFiles.GarviDex.RunningParallelPayrolls AndAlso _comodFiles.GarviDex.PayrollFormat <> enmPayrollFormat.MYOB AndAlso Not _comodMain.UsingMYOBCloud(False) AndAlso _comodMain.UsingXero(True)) Then
            btnCompareMYOB.Text = "Export Payrolls to xero"
        End If

        Select Case _comodFiles.GarviDex.PayrollFormat
            Case enmPayrollFormat.RECKON, enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING, enmPayrollFormat.SYBIZ, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.ADP_PAYFORCE, enmPayrollFormat.DATAPAY, enmPayrollFormat.FLAREHR, enmPayrollFormat.SMOOTHPAY, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.ACCENTIS, enmPayrollFormat.PAY_FOCUS, enmPayrollFormat.COMPANION_SOFTWARE, enmPayrollFormat.INFINET_CLOUD, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.MYOB_IMS, enmPayrollFormat.MYOB_ADVANCED_CSV, enmPayrollFormat.CRYSTAL_PAYROLL_CSV, enmPayrollFormat.PAY_SAUCE_CSV, enmPayrollFormat.SYMPAC, enmPayrollFormat.ASCENDER, enmPayrollFormat.MICROPAY_DRALATOR, enmPayrollFormat.CLOCK_ON, enmPayrollFormat.HR3, enmPayrollFormat.NORVOTOR, enmPayrollFormat.MYOB_ACE, enmPayrollFormat.SMARTLY
                btnOutputPath.Visible = True
        End Select

        If Not btnOutputPath.Visible AndAlso _comodFiles.GarviDex.RunningParallelPayrolls Then
            Select Case _comodFiles.GarviDex.ParallelPayrollFormat
                Case enmPayrollFormat.RECKON, enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING, enmPayrollFormat.SYBIZ, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.ADP_PAYFORCE, enmPayrollFormat.DATAPAY, enmPayrollFormat.FLAREHR, enmPayrollFormat.SMOOTHPAY, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.ACCENTIS, enmPayrollFormat.PAY_FOCUS, enmPayrollFormat.COMPANION_SOFTWARE, enmPayrollFormat.INFINET_CLOUD, enmPayrollFormat.HR3_TEXT_FILE, enmPayrollFormat.MYOB_IMS, enmPayrollFormat.MYOB_ADVANCED_CSV, enmPayrollFormat.CRYSTAL_PAYROLL_CSV, enmPayrollFormat.PAY_SAUCE_CSV, enmPayrollFormat.SYMPAC, enmPayrollFormat.ASCENDER, enmPayrollFormat.MICROPAY_DRALATOR, enmPayrollFormat.CLOCK_ON, enmPayrollFormat.HR3, enmPayrollFormat.NORVOTOR, enmPayrollFormat.MYOB_ACE, enmPayrollFormat.SMARTLY
                    btnOutputPath.Visible = True
            End Select
        End If

        ' The final visibility comes from ShowOutputPathButton for the main format.
        btnOutputPath.Visible = ShowOutputPathButton(_comodFiles.GarviDex.PayrollFormat)

        ' If the main format shows no button, the parallel format gets a chance; when that
        ' parallel check runs, " / Start & End Dates" is added to the existing caption.
        If _comodFiles.GarviDex.RunningParallelPayrolls AndAlso Not btnOutputPath.Visible Then
            btnOutputPath.Visible = ShowOutputPathButton(_comodFiles.GarviDex.ParallelPayrollFormat)
            btnOutputPath.Text = btnOutputPath.Text & " / Start & End Dates"
        End If

        BuildPayrollWarnings()

    End Sub

    Private Sub BuildPayrollWarnings()

        ' The list is cleared first so that a repeated call does not add the warnings twice.
        ncoPrint.Items.Clear()

        Dim Warnings As List(Of String) = New List(Of String)

        Warnings.Add("Payroll message 1")

        If nssMain(False).StartsWith("PREFIX") Then

            ' Each batch's pay groups are checked in turn, and the loop stops at the first match,
            ' so the warning appears at most once; with no batches it never appears.
            If _comodFiles.Batches.Count > 0 Then
                For BatchLoop As Integer = 0 To _comodFiles.Batches.Count - 1
                    If HasActiveGroup(_comodFiles.Batches(BatchLoop).Batch) Then
                        Warnings.Add("There are unresolved timesheets which have authentication today")
                        Exit For
                    End If
                Next
            End If

        ElseIf HasActiveGroup("") Then
            Warnings.Add("There are unresolved timesheets which have authentication today")
        End If

        Warnings.Add("Payroll message 2")

        If _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then

            If Not _comodFiles.GarviDex.CreateUnreallocTS Then

                Warnings.Add("This payroll does not calculate hours for staff with no timesheets")
                Warnings.Add("Payroll message 3")

                ' The flag stays True only if no site qualifies. One qualifying site is enough:
                ' with sites A (override 0) and B (override 3), the loop exits at B and no warning
                ' is added.
                Dim NoStartingDay As Boolean = True

                For SiteLoop As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    ' Processing on alternate fortnights counts as a starting day only in
                    ' fortnightly timesheet mode.
                    If _comodFiles.GarviDex.FortnightlyTimesheet Then
                        If _comodFiles.GarviDex.Sites(SiteLoop).ProcessOnAlternateFortnights Then
                            NoStartingDay = False
                            Exit For
                        End If
                    End If
                    ' A value above zero counts as an overridden starting weekday.
                    If _comodFiles.GarviDex.Sites(SiteLoop).OverrideStartingWeekDayIndexPlusOne > 0 Then
                        NoStartingDay = False
                        Exit For
                    End If
                Next

                If NoStartingDay Then
                    Warnings.Add("Please select a starting day of week for each store.")
                End If

            End If

        End If

        ' Both branches add message 4; only accounts other than the two listed ones also get
        ' message 5.
        If Cloud.Session.modSession.Username = "supportuser1" OrElse Cloud.Session.modSession.Username = "supportuser2" Then
            Warnings.Add("Payroll message 4")
        Else
            Warnings.Add("Payroll message 4")
            Warnings.Add("Payroll message 5")
        End If

        Warnings.Add("Payroll message 6")

        ' The warnings are copied into ncoPrint in the order they were added.
        For WarningLoop As Integer = 0 To Warnings.Count - 1
            ncoPrint.Items.Add(Warnings(WarningLoop))
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the pay group in effect at the current time uses accruals. It depends on
    ''' ReadPayGroups(BatchCode) loading the groups that _comodFiles.Groups then answers from, so
    ''' the call order matters.
    ''' </summary>
    Private Function HasActiveGroup(ByVal BatchCode As String) As Boolean

        ReadPayGroups(BatchCode)

        If _comodFiles.Groups.GetPayGroupAt(Now).UsesAccruals Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
End Namespace
