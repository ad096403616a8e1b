' Handles form events that reload periods, reset the grid layout and copy checked list box codes
' into CSV text boxes, and works out an employee's base hourly rate for the report. GetBaseRate
' finds the employee's pay level, picks the date at which to measure the employee's age, and asks
' the pay level for an hourly rate at that age. Users without the admin financials permission get
' zero for hidden employees.
Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

#Region " Member vars & their accessor funcs & properties. "

#End Region

#Region " Fixed Init Stuff "

    Private Sub LoadPeriodsWhenReady(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Skips reloading while the form is still loading, so the period lists are not rebuilt
        ' during initialisation.
        If Loading Then Return
        Loadperiods()
    End Sub

    Private Sub ResetReportLayout(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdSpreadsheet.CheckedChanged
        ' Choosing spreadsheet output drops any custom layout, restoring the default columns and
        ' clearing grouping.
        IsCustom = False
        GridActions.ResetCols()
        Me.ReportGroup.Groups = ""
    End Sub

    Private Sub CopyAnnualLeaveCodesToText()
        LBCheckToTB(lbAnnualLeaveCodes, txtAlCodesCSV)
    End Sub

    Private Sub CopySickLeaveCodesToText()
        LBCheckToTB(lbSickLeaveCodes, txtSLCodesCSV)
    End Sub

    Private Sub CopyToilBankedToText()
        LBCheckToTB(lbToilBanked, txtTBCCsv)
    End Sub

    Private Sub CopyToilPaidRolesToText()
        LBCheckToTB(lbToilPaidRoles, txtTPCCsv)
    End Sub

#End Region

#Region " Member vars & their accessor funcs & properties. "

    Public Function GetBaseRate(Employee As ObsaTo.Core.StaffListItem,
                                mpaylevels As clPayLevels,
                                mQualifications As clQualifications,
                                StartDate As Date,
                                EndDate As Date,
                                ActualDate As Date) As Single

        Dim Adjusted As Boolean
        Dim HLRate As Single
        Dim PLIndex As Integer
        Dim HLPayLevel As String = "" 'Same type as staff record's ABSENCERATE field.
        Dim ebrChange As enmActualRateChange
        Dim AbsenceDate As Date

        ' Employees without a pay level skip the pay level lookup and use their own base rate;
        ' hidden ones read 0 for users lacking the admin financials permission.
        If Employee.PayLevel = "" Then
            If Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                GetBaseRate = Employee.BaseHourlyRate
            ElseIf Employee.HideFromNonAdminUsers Then
                GetBaseRate = 0
            Else
                GetBaseRate = Employee.BaseHourlyRate
            End If
            Exit Function 'No point in doing more.
        End If

        Adjusted = True
        HLRate = 0

        ' When IndexOf finds no match it returns -1, HLRate stays 0 and AbsenceDate stays EndDate.
        PLIndex = mpaylevels.IndexOf(GetPayLevelAdjust(Employee.PayLevelAdjust,
                                                       Employee.PayLevelAdjustDate,
                                                       mQualifications,
                                                       Employee.PayLevel),
                                                       Employee.PayGroup, "")
        AbsenceDate = EndDate

        'Is there a TM Adjustment relevant at the time?   
        If PLIndex <> -1 Then
            'Get latest change date
            ebrChange = mpaylevels(PLIndex).ActualRateChange

            ' ACTUAL_DATE ages the employee at ActualDate and START_OF_NEXT_PAY_PERIOD at
            ' StartDate; any other setting keeps EndDate.
            If ebrChange = enmActualRateChange.ACTUAL_DATE Then
                AbsenceDate = ActualDate
            ElseIf ebrChange = enmActualRateChange.START_OF_NEXT_PAY_PERIOD Then
                AbsenceDate = StartDate
            End If

            'The Qualifications bit here is for pyaments that have qualifications, but
            'virtually no current payments are qual payments.
            HLRate = mpaylevels(PLIndex).GetHourlyRate(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAge(Employee, AbsenceDate), "", False, Adjusted, HLPayLevel)
        End If

        ' The hidden check runs after the lookup, so it also zeroes rates that came from a pay
        ' level.
        If Not Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            'Do the hiding here in a lazy way.
            'If the PL has been set to hidden, make sure that zero rates
            'are returned in all cases.
            If Employee.HideFromNonAdminUsers Then
                Return 0.0
            End If
        End If

        ' Adjusted starts True, so the base rate is returned unless the GetHourlyRate call clears
        ' it.
        If Adjusted Then
            Return Employee.BaseHourlyRate
        Else
            Return HLRate
        End If

    End Function
#End Region

End Class
End Namespace
