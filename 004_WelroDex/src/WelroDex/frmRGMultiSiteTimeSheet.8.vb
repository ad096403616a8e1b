' Supplies handlers for the staff and period options of the multi-site timesheet report, and works
' out an employee's hourly rate for it. The rate is the employee's base rate or a pay-level rate.
' It is zero when the user lacks admin financial permission and the employee is hidden from
' non-admin users.
Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' Shows the site-timesheet option and makes the two staff-filter boxes visible only while it
    ''' is checked; each call resets them to exclude non-payroll staff and include payroll staff.
    ''' </summary>
    Private Sub ApplyStaffOptions(sender As Object, e As System.EventArgs)
        chkUseSitetimeSheet.Visible = True
        chkNonPayrollStaff.Visible = chkUseSitetimeSheet.Checked
        chkNonPayrollStaff.Checked = False
        chkIncludePayrollStaff.Visible = chkUseSitetimeSheet.Checked
        chkIncludePayrollStaff.Checked = True
    End Sub

    Public Function GetBaseRate(ByVal Employee As ObsaTo.Core.StaffListItem, ByVal mpaylevels As clPayLevels, ByVal mQualifications As clQualifications, ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal ActualDate As DateTime) As Single
        Dim sngRate As Single
        Dim bUseBaseRate As Boolean
        Dim iLevel As Integer
        Dim dtAgeDate As DateTime
        Dim eRateChange As modEnums.enmActualRateChange
        Dim sngLevelRate As Single

        ' Staff with a pay level may get a level rate; staff without one get the base rate,
        ' subject to the same visibility rule.
        If Employee.PayLevel <> "" Then
            ' Starts True, so the base rate is returned unless the GetHourlyRate call leaves this
            ' False; if no level is found (-1), the level rate stays 0 and the base rate is used.
            bUseBaseRate = True
            sngLevelRate = 0
            iLevel = FindPayLevelIndex(mpaylevels, GetPayLevel(Employee.PayLevelAdjust, Employee.PayLevelAdjustDate, mQualifications, Employee.PayLevel), Employee.PayGroup, "")
            ' Age is measured at EndDate by default; a START_OF_NEXT_PAY_PERIOD level measures it
            ' at StartDate and an ACTUAL_DATE level at ActualDate.
            dtAgeDate = EndDate
            If iLevel <> -1 Then
                eRateChange = mpaylevels(iLevel).ActualRateChange
                If eRateChange = modEnums.enmActualRateChange.ACTUAL_DATE Then
                    dtAgeDate = ActualDate
                ElseIf eRateChange = modEnums.enmActualRateChange.START_OF_NEXT_PAY_PERIOD Then
                    dtAgeDate = StartDate
                End If
                sngLevelRate = mpaylevels(iLevel).GetHourlyRate(GetStaffAge(Employee, dtAgeDate), "", False, bUseBaseRate, "")
            End If
            If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse Not Employee.HideFromNonAdminUsers Then
                If bUseBaseRate Then
                    sngRate = Employee.BaseHourlyRate
                Else
                    sngRate = sngLevelRate
                End If
            Else
                sngRate = 0
            End If
        Else
            If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                sngRate = Employee.BaseHourlyRate
            ElseIf Not Employee.HideFromNonAdminUsers Then
                sngRate = Employee.BaseHourlyRate
            Else
                sngRate = 0
            End If
        End If
        Return sngRate
    End Function

    Private Sub ApplyPeriodSource(sender As Object, e As System.EventArgs)
        ' Including incomplete timesheets makes the period selection use the Submitted source
        ' instead of the Timesheet source.
        If chkIncludeIncompleteTS.Checked Then
            DateRangeOrPeriodSelection(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
        Else
            DateRangeOrPeriodSelection(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        End If
    End Sub
End Class
End Namespace
