Imports ObsaTo
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
Partial Public Class PayrollExporter
    Private pProgress As Integer

#Region "WriteTS Methods"

    Private Function ExportStaffRows(ByVal bCosting As Boolean, ByVal udtsLoc As clGarviDexSettings, ByVal udtGlSt As clGlobalSettings.MyobSettings, ByVal jobSplitType As enumJobSplitType, ByVal oSub As clSubmitted, ByVal udtGp As clGroups.clPayGroup, ByVal udtStSt As clGarviDexSettings, ByVal udtPayD As ObsaTo.Core.PayDetails, ByVal rsDB As IAppInfo, ByVal udtStaff As ObsaTo.Core.StaffListItem, ByVal udtCols As clSubmitted.clColumns, ByVal dtPayStart As Date, ByVal sFilePath As String, ByVal fHours() As Single, ByVal sSt As String, ByVal sFt As String, ByVal sUser As String, ByVal sSubTitle As String, ByVal sBatch As String, ByRef rptTitle As String, ByRef sTStaff As String, ByVal bRemOldEntries As Boolean, ByVal jiPayPer As Integer, ByVal sSite As String, ByVal bCombine As Boolean, ByVal bTSWeekly As Boolean, ByVal sSubCompSt As String, ByVal bLeavingDepartmenAsJob As Boolean, ByVal departments As List(Of clGarviDexSettings.clDepartment), ByVal bLeavingRoleAsJob As Boolean, ByVal allowances As clSiteSettings.clAllowances) As Boolean
        ' Staff are skipped (returning True, so the export goes on) if they start after the
        ' period's last day. That day is six days after the start for weekly timesheets and
        ' thirteen otherwise, so a period starting on the 1st ends on the 7th or the 14th.
        If WillStartAfter(udtStaff, dtPayStart.Date.AddDays(If(bTSWeekly, 6, 13))) Then Return True
        'Don't add anyone who wasn't working then
        If WasTerminatedBefore(udtStaff, dtPayStart) Then Return True
        'Or don't add if they are hidden from timesheets
        If udtStaff.HideOnTimesheet = True Then Return True
        If udtStaff.IsNonPayroll = True Then Return True         'Or don't add them if they are not on the payroll
        If udtStaff.IsContractor = True Then Return True             'Removing contractors from payroll/timesheets

        'UNLESS WE ARE VIEWING ONLY A GROUNP OF STAFF!
        If bCombine = False Then
            Dim sStaffSite As String = ""
            If udtStaff.Sites.Count > 0 Then sStaffSite = udtStaff.Sites.Item(0)

            If sUser <> "" AndAlso sStaffSite <> "" AndAlso sStaffSite <> sUser Then
                ' This is the only path that returns False. A staff member whose first site
                ' differs from sUser is rejected unless sUser is the session's username and that
                ' site is "Head Office". A staff member with no site always passes this check.
                If sUser <> Cloud.Session.modSession.Username OrElse sStaffSite <> "Head Office" Then Return False
            End If
        End If

        'Set the JobCodes spare sStorage
        Dim sDeptJob As String = ""
        Dim sRoleJob As String = ""

        'Set the jobCodes that will be use for the staff member - Only this one time to save time in this function
        Select Case jobSplitType
            ' The department comes from sSt and the role from sFt. The site is the fallback job
            ' code for both.
            Case enumJobSplitType.DEPARTMENT : sDeptJob = ResolveDeptJob(sSt, sSite, bCosting, bLeavingDepartmenAsJob, departments)
            Case enumJobSplitType.ROLE : sRoleJob = ResolveRoleJob(sFt, sSite, bCosting, bLeavingRoleAsJob, allowances)
            Case enumJobSplitType.DEPARTMENTANDROLE
                sDeptJob = ResolveDeptJob(sSt, sSite, bCosting, bLeavingDepartmenAsJob, departments)
                sRoleJob = ResolveRoleJob(sFt, sSite, bCosting, bLeavingRoleAsJob, allowances)
            ' With no job split, the site itself becomes the job code, and it stays empty when
            ' there is no site.
            Case enumJobSplitType.NONE : If sSite <> "" Then sDeptJob = sSite
        End Select

        Dim sLocJobCode As String = "" 'This will be the job code that will be written per column
        Dim sCLocJobCode As String = "" 'This will be the Class/Project job code that will be written per coilumn

        Select Case jobSplitType
            Case enumJobSplitType.DEPARTMENT : sLocJobCode = sDeptJob
            Case enumJobSplitType.ROLE : sLocJobCode = sRoleJob
            Case enumJobSplitType.DEPARTMENTANDROLE
                Select Case udtGlSt.JobMapping
                    ' A job mapping other than these two leaves both job codes empty for
                    ' department-and-role splits.
                    Case enmJobMapping.RoleAsLocation : sLocJobCode = sRoleJob : sCLocJobCode = sDeptJob
                    Case enmJobMapping.DeptAsClassOrProject : sLocJobCode = sDeptJob : sCLocJobCode = sRoleJob
                End Select
            Case enumJobSplitType.NONE : If sSite <> "" Then sLocJobCode = sDeptJob
        End Select

        Dim jiEndDate As Date = If(bTSWeekly = True, dtPayStart.AddDays(6), dtPayStart.AddDays(13))
        ' Without a matching pay group, nothing is written and the staff member still counts as
        ' handled.
        Dim udtGrp As clGroups.clGroup = GetPayGroup(udtStaff, udtGp)

        If udtGrp Is Nothing = False Then
            'Now match up this payslip daily cost generated against the columns in the timesheet and use the appropriate JobCodes
            For j As Integer = 0 To udtCols.Count - 1
                'First we need to adjust the sJobCode in case the columns replace it with their own JobCode
                Dim sCol_LocJobCode As String = sLocJobCode
                Dim sCol_CLocJobCode As String = sCLocJobCode
                ' Columns beyond the end of the hours array are skipped.
                If j < fHours.Length Then 'If the list has more entries than the column can hold they are work week hours so exclude them
                    If sSt <> "" OrElse sFt <> "" Then
                        ' Manual columns lose both job codes when default job costing is disabled.
                        ' This only happens when a department or role is set.
                        If udtCols(j).IsManual = True AndAlso udtsLoc.Custom.DisableDefaultJobCosting = True Then
                            sCol_LocJobCode = ""
                            sCol_CLocJobCode = ""
                        End If
                    End If

                    Dim aColumnIndex As Integer = udtGp.IndexOfColumn(udtCols(j).Name)
                    ' Columns not found in the pay group are skipped.
                    If aColumnIndex <> -1 Then
                        If udtCols(j).DoNotFeedToPayroll = False AndAlso udtCols(j).ShowOnTimesheet Then
                            ' sBatch must name an existing customised award batch, because both
                            ' the multiplier and the fixed rate come from it.
                            Dim nMultiplier As Single = modAPIAwardv2_0.GetMultiplier(udtGp.Columns(aColumnIndex), CustomisedAwardBatches.Items(sBatch).CustomisedAward)
                            Dim nFixDayRate As Single = modAPIAwardv2_0.GetFixedRate(udtGp.Columns(aColumnIndex), CustomisedAwardBatches.Items(sBatch).CustomisedAward)

                            'Add record to the file if they are required
                            If nMultiplier <> 0 AndAlso fHours(j) <> 0 Then
                                Dim bAltRate As Boolean = False

                                Dim nHourlyAmount As Single = 0.0 'This hourly rate has to go to the decimal places to give proper rate calc
                                'The hourly rate needs to come from the col if it is set up for an alternate hourly rate
                                'This is done this way so that we can do overtime on salaried staff incase we are charging a client for the overtime on a project

                                Dim sPayLevel As String = ""

                                ' A fixed rate of -1 means none is set. Any other value is used
                                ' directly as the hourly amount, ahead of any alternate or base
                                ' rate.
                                If nFixDayRate <> -1 Then
                                    nHourlyAmount = nFixDayRate
                                ElseIf udtGp.Columns(aColumnIndex).UseAltRate = True Then
                                    If udtsLoc.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN AndAlso GarviDex.MapPayLevelsToMeridianPayClasses = True Then
                                        nHourlyAmount = GetAltHourlyRate(udtStaff, udtGp.Columns(aColumnIndex).NameOrAltBaseRate, jiEndDate, udtPayD, udtStSt, False, sPayLevel)
                                    Else
                                        nHourlyAmount = oSub.GetAltWageRate(udtStaff.Code, udtGp.Columns(aColumnIndex).NameOrAltBaseRate)
                                        ' A stored alternate wage rate of zero falls back to the
                                        ' base hourly rate. For example, a zero alternate rate
                                        ' with a base rate of 30 gives 30.
                                        If nHourlyAmount = 0 Then nHourlyAmount = GetBaseHourlyRate(udtStaff, jiEndDate, udtPayD, udtStSt, False, sPayLevel)
                                    End If
                                Else
                                    If udtsLoc.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN AndAlso GarviDex.MapPayLevelsToMeridianPayClasses = True Then
                                        nHourlyAmount = GetBaseHourlyRate(udtStaff, jiEndDate, udtPayD, udtStSt, False, sPayLevel)
                                    Else
                                        nHourlyAmount = oSub.GetWageRate(udtStaff.Code)
                                        ' A stored wage rate of zero falls back to the base hourly
                                        ' rate in the same way.
                                        If nHourlyAmount = 0 Then nHourlyAmount = GetBaseHourlyRate(udtStaff, jiEndDate, udtPayD, udtStSt, False, sPayLevel)
                                    End If
                                End If

                                ' The pay level is kept only for Meridian with pay-level mapping
                                ' on. Other formats always get an empty level, even if a rate
                                ' lookup filled one in.
                                If udtsLoc.PayrollFormat <> enmPayrollFormat.MICROPAY_MERIDIAN OrElse GarviDex.MapPayLevelsToMeridianPayClasses = False Then sPayLevel = ""


                                ' With this setting on, the rate is sent without the column's
                                ' multiplier, but the original multiplier is still not used here
                                ' either.
                                If GarviDex.OverrideMeridianRates = True Then nMultiplier = 1

                                ' The rate is rounded to four decimal places, with midpoints going
                                ' away from zero, after loading and multiplying.
                                nHourlyAmount = Math.Round(GetHourlyRateLoadedAndMultiplied(nHourlyAmount, nMultiplier, udtGrp.CasLoad, udtCols(j).NoCasLoad), 4, MidpointRounding.AwayFromZero)

                                If udtGlSt.Mappings Is Nothing Then
                                    Dim sError As String = ""
                                    'Simple export without any iternal mappings required by the software
                                    If rsDB.Write_Timesheet(_registrationLine1, _registrationLine2, udtsLoc.PayrollFormat, udtGlSt, udtStaff, udtPayD, nHourlyAmount, nMultiplier, nFixDayRate, sFilePath, "", dtPayStart.AddDays(jiPayPer), fHours(j), udtCols(j).NameOrAlias, udtCols(j).Name, udtCols(j).PayrollCode, sSt, sFt, sCol_LocJobCode, sCol_CLocJobCode, sSubCompSt, sError) = True Then
                                        ' A written column moves on to the next one. A failed
                                        ' write puts the error text in rptTitle and stops this
                                        ' staff member, but still returns True, so callers must
                                        ' look at rptTitle to see the failure.
                                        Continue For
                                    Else
                                        rptTitle = sError
                                        Return True
                                    End If
                                Else
                                    'Exports that have internal mappings that need to be written to 
                                    Dim oGroupDB As String = GetDBMapping(udtGp, bCosting, sBatch, sUser, sSubTitle, udtStaff, udtGlSt, udtGrp.Name, udtCols(j).Name, bAltRate)

                                    'Instead of writing it out to the database we need to update the string that will be printed later
                                    If bRemOldEntries = True Then
                                        ' Entries that cannot be removed from the existing
                                        ' timesheet info are listed in the printable detail
                                        ' section instead.
                                        If _timeSheetInfo.RemoveEntry(udtStaff.Surname, udtStaff.FirstName, oGroupDB, fHours(j)) = False Then
                                            Dim oRowD As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                            oRowD.Cells.AddText(udtStaff.Surname)
                                            oRowD.Cells.AddText(udtStaff.FirstName)
                                            ' With no mapping, the row is labelled with the group
                                            ' and column names, plus the staff name when an
                                            ' alternate rate applies.
                                            If oGroupDB = "" Then oGroupDB = udtGrp.Name & " - " & udtCols(j).NameOrAlias & If(bAltRate = True, " (" & FullName(sUser, udtStaff, False, False, False, True, False, False, False, False) & ")", "")
                                            oRowD.Cells.AddText(oGroupDB)
                                            oRowD.Cells.AddText("")
                                            oRowD.Cells.AddText(CStr(fHours(j)))
                                            _detailSection.Rows.Add(oRowD)
                                        End If
                                    Else
                                        Select Case udtsLoc.PayrollFormat
                                            ' These formats may be written with an empty mapping.
                                            ' Every other format needs a mapping for each group
                                            ' and column, and an empty one stops the export with a
                                            ' message in rptTitle.
                                            Case enmPayrollFormat.XERO_PAYROLL, enmPayrollFormat.XERO_PAYROLL_UK, enmPayrollFormat.COMPANION_SOFTWARE, enmPayrollFormat.KEYPAY, enmPayrollFormat.MYOB_ACCOUNTRIGHT_LIVE, enmPayrollFormat.MYOB_ESSENTIALS
                                            Case Else
                                                If oGroupDB = "" Then
                                                    rptTitle = vbCrLf & IIf(bAltRate = True, ":ATMD:", "") & udtGrp.Name & " - " & udtCols(j).NameOrAlias &
                                                    IIf(bAltRate = True, " (" & FullName(sUser, udtStaff, False, False, False, True, False, False, False, False) & ")", "") &
                                                    " is required for the column name for this Time Sheet." & vbCr & vbCr
                                                    Return True
                                                End If
                                        End Select

                                        ' Each exported line is appended to sTStaff as
                                        ' tab-separated fields, with a line break before every
                                        ' line except the first.
                                        sTStaff = sTStaff & (IIf(sTStaff = "", "", vbCrLf) & udtStaff.Surname & vbTab & udtStaff.FirstName & vbTab & oGroupDB & vbTab & sCol_LocJobCode & vbTab)
                                        sTStaff = sTStaff & Format(Now, "") & My.Application.Info.AssemblyName & ReplaceSeparators(_registrationLine1) & If(_registrationLine2 = "", "", ReplaceSeparators(_registrationLine2))
                                        sTStaff = sTStaff & vbTab & Format(dtPayStart.AddDays(jiPayPer), "") & vbTab & fHours(j).ToString

                                        Dim sLine As String = ""
                                        Dim sWriteColLa As String = _registrationLine1
                                        'Meridian doesn't like other pay levels being exported to the same database unlike our other alt hourly rate exporting
                                        Select Case udtsLoc.PayrollFormat
                                            ' With Meridian pay-level mapping on, the pay level
                                            ' replaces the first registration line even when the
                                            ' level is empty. Crystal CSV swaps it in only when a
                                            ' level was found.
                                            Case enmPayrollFormat.MICROPAY_MERIDIAN : If GarviDex.MapPayLevelsToMeridianPayClasses = True Then sWriteColLa = sPayLevel
                                            Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV : If sPayLevel <> "" Then sWriteColLa = sPayLevel
                                        End Select

                                        ' On failure, whatever comes back in sLine is reported as
                                        ' the error in rptTitle.
                                        If rsDB.Write_Timesheet(sWriteColLa, _registrationLine2, udtsLoc.PayrollFormat, udtGlSt, udtStaff, udtPayD, nHourlyAmount, nMultiplier, nFixDayRate, sFilePath, oGroupDB, dtPayStart.AddDays(jiPayPer), fHours(j), udtCols(j).NameOrAlias, udtCols(j).Name, udtCols(j).PayrollCode, sSt, sFt, sCol_LocJobCode, sCol_CLocJobCode, sSubCompSt, sLine) = False Then
                                            rptTitle = sLine
                                            Return True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next j
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' The first department whose name matches decides the result. If its job code for the chosen
    ''' mode (normal or parallel costing) is empty, sDeptMYOB is returned instead. An empty
    ''' department also returns sDeptMYOB.
    ''' </summary>
    Private Function ResolveDeptJob(ByVal sDepartment As String, ByVal sDeptMYOB As String, ByVal bCosting As Boolean, ByVal bLeavingDepartmenAsJob As Boolean, ByVal departments As List(Of clGarviDexSettings.clDepartment)) As String
        'Check if the department exists
        If sDepartment <> "" Then
            If bLeavingDepartmenAsJob = True Then
                For i As Integer = 0 To departments.Count - 1
                    If sDepartment = departments.Item(i).Name Then 'An explicit match so nothing else matters
                        If bCosting = False Then
                            If departments.Item(i).MYOBJob = "" Then Exit For 'No job code so use the backup
                            Return departments.Item(i).MYOBJob
                        Else
                            If departments.Item(i).ParallelMYOBJob = "" Then Exit For
                            Return departments.Item(i).ParallelMYOBJob
                        End If
                    End If
                Next
            Else
                ' Without the leaving-department option, the shared Depts list is searched instead
                ' of the departments passed in.
                For i As Integer = 0 To Depts.Items.Count - 1
                    If sDepartment = Depts.Items(i).Name Then
                        'Finally Match the next part to the appropriate job code
                        If bCosting = False Then
                            If Depts.Items(i).MYOBJob = "" Then Exit For 'No job code so use the base
                            Return Depts.Items(i).MYOBJob
                        Else
                            If Depts.Items(i).ParallelMYOBJob = "" Then Exit For
                            Return Depts.Items(i).ParallelMYOBJob
                        End If
                    End If
                Next
            End If
        End If

        'Default to just the department
        Return sDeptMYOB
    End Function

    ''' <summary>
    ''' The role is matched by name against the passed allowances, or else looked up by key in
    ''' UserSettings.Allowances. An empty code or no match returns sRoleMYOB.
    ''' </summary>
    Private Function ResolveRoleJob(ByVal sRole As String, ByVal sRoleMYOB As String, ByVal bCosting As Boolean, ByVal bLeavingRoleAsJob As Boolean, ByVal allowances As clSiteSettings.clAllowances) As String
        If sRole <> "" Then
            If bLeavingRoleAsJob = True Then
                'Loop through each of the role/allowance associations
                For iIndex As Integer = 0 To allowances.Count - 1
                    If sRole = allowances.Item(iIndex).Name Then
                        If bCosting = False Then
                            If allowances.Item(iIndex).JobCode = "" Then Exit For
                            Return allowances.Item(iIndex).JobCode
                        Else
                            If allowances.Item(iIndex).ParallelJobCode = "" Then Exit For
                            Return allowances.Item(iIndex).ParallelJobCode
                        End If
                    End If
                Next
            ElseIf UserSettings.Allowances.ContainsKey(sRole) Then
                If bCosting = False Then
                    If UserSettings.Allowances.Item(sRole).JobCode <> "" Then Return UserSettings.Allowances.Item(sRole).JobCode
                Else
                    If UserSettings.Allowances.Item(sRole).ParallelJobCode <> "" Then Return UserSettings.Allowances.Item(sRole).ParallelJobCode
                End If
            End If
        End If

        'The default job code will be that from the settings page
        Return sRoleMYOB
    End Function

    Private Function ReplaceSeparators(ByVal sValue As String) As String
        Return Replace(sValue, "", "", 1, -1, CompareMethod.Binary)
    End Function

    ''' <summary>
    ''' Progress values above 100 are capped at 100. A value equal to the last one reported raises
    ''' no event, so repeated calls with the same value stay quiet. Negative values are passed on
    ''' unchanged.
    ''' </summary>
    Private Sub ReportProgress(ByVal sMessage As String, ByVal iProgress As Integer)
        If iProgress > 100 Then iProgress = 100
        If iProgress = pProgress Then Return
        pProgress = iProgress
        RaiseEvent Progress_Changed(sMessage, iProgress)
    End Sub
End Class
End Namespace
