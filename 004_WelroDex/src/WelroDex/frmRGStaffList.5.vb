' Works out the base hourly rate shown for a staff member and builds the empty table of columns
' for the staff list report. GetBaseRate uses either the employee's own base rate or a rate looked
' up from the shared mPayLevels list, and blanks it to zero for hidden employees unless the user
' may see admin financials. MakeDataTable replaces StaffDataTable with a fresh table whose column
' set depends on the form's checkboxes, ReportType and _hasExtraColumns.
Imports WelroDex.clsGrids
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGStaffList
    Inherits frmRGBaseReport

#Region "Declarations"

    ' Repeats ReportType of frmRGStaffList.2.vb (line 8), the copy that is built.
#If False Then
    Public Property ReportType As eReportType
#End If

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns 0 whenever the user lacks SEE_ADMIN_FINANCIALS and the employee is hidden from
    ''' non-admin users, on both the no-pay-level and pay-level paths.
    ''' </summary>
    Public Function GetBaseRate(Employee As StaffListItem) As Single
        Dim strCode As String = ""
        Dim LevelIndex As Integer
        Dim dblRate As Single
        Dim Project As Boolean
        Dim sngResult As Single

        ' With no pay level, nothing is looked up and the employee's BaseHourlyRate is used
        ' directly.
        If Employee.PayLevel = "" Then
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse Employee.HideFromNonAdminUsers = False Then
                sngResult = Employee.BaseHourlyRate
            Else
                sngResult = 0
            End If
        Else
            ' Project starts True and is passed to GetHourlyRate; if it is still True afterwards,
            ' the employee's BaseHourlyRate wins over the level rate.
            Project = True
            dblRate = 0
            ' The pay level is first resolved from the adjustment, its date and the
            ' qualifications, then matched with the pay group; IndexOf gives -1 when no entry
            ' matches.
            LevelIndex = mPayLevels.IndexOf(FetchPayLevel(Employee.PayLevelAdjust, Employee.PayLevelAdjustDate, _qualifications, Employee.PayLevel), Employee.PayGroup, "")

            ' When no level is found, dblRate stays 0 and Project stays True, so the result falls
            ' back to BaseHourlyRate, e.g. 25.5 rather than 0.
            If LevelIndex <> -1 Then
                With mPayLevels(LevelIndex)
                    ' The employee's age is taken as of the current moment, so the rate can differ
                    ' between runs either side of a birthday.
                    dblRate = .GetHourlyRate(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAge(Employee, Now), "", False, Project, strCode)
                End With
            End If

            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse Employee.HideFromNonAdminUsers = False Then
                If Project Then
                    sngResult = Employee.BaseHourlyRate
                Else
                    sngResult = dblRate
                End If
            Else
                sngResult = 0
            End If
        End If

        Return sngResult
    End Function 'GetBaseRate


    ''' <summary>
    ''' The position of each column is not fixed; for example, the payroll code column shifts every
    ''' later column by one when chkShowPayrollCode is checked.
    ''' </summary>
    Public Overridable Sub MakeDataTable()

        StaffDataTable = New DataTable

        With StaffDataTable
            .Columns.Clear()

            If Me.chkShowPayrollCode.Checked Then
                .Columns.Add(GetLocalizedText(25382))
            End If

            ' Columns added without a type hold strings.
            .Columns.Add(StringResources2.StringTable.GetMessageText(272256))
            .Columns.Add(GetLocalizedText(585894))

            ' The qualification columns appear only for the Qualifications report, the last two
            ' holding integers.
            If ReportType = eReportType.Qualifications Then
                .Columns.Add(StringResources2.StringTable.GetMessageText(303272))
                .Columns.Add(StringResources2.StringTable.GetMessageText(420342), GetType(Integer))
                .Columns.Add(StringResources2.StringTable.GetMessageText(586366), GetType(Integer))
            End If

            .Columns.Add(GetLocalizedText(320662), GetType(Integer))
            .Columns.Add(GetLocalizedText(585964), GetType(Single))
            .Columns.Add(StringResources2.StringTable.GetMessageText(320722))
            .Columns.Add(GetLocalizedText(514438))

            If _hasExtraColumns Then
                .Columns.Add(StringResources2.StringTable.GetMessageText(586060))
            End If

            .Columns.Add(StringResources2.StringTable.GetMessageText(101256))
            .Columns.Add(StringResources2.StringTable.GetMessageText(586020))
            .Columns.Add(GetLocalizedText(319360))
            .Columns.Add(GetLocalizedText(320756))

            If Me.chkShowBaseRate.Checked Then
                .Columns.Add(GetLocalizedText(321076), GetType(Single))
            End If

            ' Contracted hours need both the StaffList report type and the custom setting to be
            ' on.
            If ReportType = eReportType.StaffList Then
                If _comodFiles.GarviDex.Custom.ShowContractedHours Then
                    .Columns.Add(GetLocalizedText(586202))
                End If
            End If

            .Columns.Add(GetLocalizedText(586384), GetType(Single))
            .Columns.Add(GetLocalizedText(513696), GetType(Integer))
            .Columns.Add(GetLocalizedText(354816), GetType(Date))
            .Columns.Add(StringResources2.StringTable.GetMessageText(320686), GetType(Integer))

            If Me.chkNonPayrollStaff.Checked Then
                .Columns.Add(GetLocalizedText(586090))
            End If

            .Columns.Add(StringResources2.StringTable.GetMessageText(586116))
            .Columns.Add(StringResources2.StringTable.GetMessageText(586156))
            .Columns.Add(GetLocalizedText(319492))

            ' The leave template column is added only for the WithLeaveTemplate report.
            If ReportType = eReportType.WithLeaveTemplate Then
                .Columns.Add(GetLocalizedText(417336))
            End If

            .Columns.Add(StringResources2.StringTable.GetMessageText(25410))
            .Columns.Add(GetLocalizedText(25432))
            .Columns.Add(GetLocalizedText(67442))

        End With 'StaffDataTable
    End Sub 'MakeDataTable

#End Region

End Class 'frmRGStaffList
End Namespace
