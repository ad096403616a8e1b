' Builds the rows of the staff report table for one staff member, filling each column from the
' staff record and from the form's option controls. ReportType decides how many rows a staff
' member yields: the Qualifications report gives one row per qualification held at the current
' site, and the other reports give a single row. The WithLeaveTemplate report keeps only staff
' whose shift template has at least one split, and stores a text layout of that template in the
' Template column. A finished row is added only if it passes the password-only filter, and every
' column named here must already exist in StaffDataTable.
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmRGStaffList
    Inherits frmRGBaseReport

    ' Repeats ReportType of frmRGStaffList.2.vb (line 8), the copy that is built.
#If False Then
    Public Property ReportType As eReportType
#End If

    ''' <summary>
    ''' siteCode1 is used for the display name and departments, and thisInfo.SiteCode for
    ''' qualifications and templates. siteCode1 is read from SiteInfo without a ContainsKey check,
    ''' so it must be a key there.
    ''' </summary>
    Public Overridable Sub AddRow(StaffItem As  ObsaTo.Core.StaffListItem, thisInfo As clsSiteFiles, siteCode1 As String, SavedGarviDex As clGarviDexSettings, SavedAccess As clAccess)

        'Used to addrows

        Dim Qualcnt As Integer
        Dim Nr As DataRow

        Dim StaffAge As Integer
        Dim deptName As String

        Dim otherSite As clsSiteFiles

        Dim currQual As String
        Dim OutputString As String

        Dim templateStart As Date
        Dim weekStartDay As Date

        Dim ShiftWeek As Integer
        Dim Days As Integer
        Dim WeekCount As Integer
        Dim ThisDay As Integer
        Dim SplitCnt As Integer

        Dim ShiftSplit As ObsaTo.Core.ShiftTemplate.Split

        Dim DayString As String
        Dim SplitString As String
        Dim textstr As String

        Dim HasShifts As Boolean

        ' Upper bound trace: a Qualifications report with three qualifications at the site runs 0
        ' to 2 and gives three rows. With the site present but no qualifications it runs 0 to -1
        ' and gives no row. Any other report, or a missing site entry, runs once.
        For Qualcnt = 0 To If(ReportType = eReportType.Qualifications AndAlso StaffItem.SiteInfo.ContainsKey(thisInfo.SiteCode), StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications.Count, 1) - 1

            ' Each pass builds a fresh row and refills every shared column, so rows for different
            ' qualifications differ only in the qualification fields.
            Nr = StaffDataTable.NewRow

            If chkShowPayrollCode.Checked Then
                Nr(StringTable.StringTable.GetMessageText(25382)) = StaffItem.ExternalPayrollCode
            End If

            If rdFirstSurname.Checked Then
                Nr("EmployeeName") = StaffItem.FirstName & " " & StaffItem.Surname
            Else
                Nr("EmployeeName") = StaffItem.Surname & ", " & StaffItem.FirstName
            End If

            Nr(StringTable.StringTable.GetMessageText(585894)) = StaffItem.SiteInfo(siteCode1).DispName

            ' The first entry in Sites is treated as the default site. The note is appended only
            ' when the staff member has more than one site, that site differs from siteCode1 and
            ' its name is not empty.
            If Not chkRestrictToMainSite.Checked Then
                If StaffItem.Sites.Count > 1 Then
                    If StaffItem.Sites(0) <> siteCode1 Then

                        otherSite = CompilerShims.RosterHelpers.GetSiteFiles(Me, CStr(StaffItem.Sites(0)), SavedGarviDex, SavedAccess)

                        If otherSite.SiteName() <> "" Then
                            Nr("EmployeeName") &= "   (Default Site: " & otherSite.SiteName() & ")"
                        End If
                    End If
                End If
            End If

            ' Setting 0 first keeps the column from ever being empty. A FixedHours of zero or less
            ' shows as 0.
            Nr(StringTable.StringTable.GetMessageText(585922)) = 0
            If StaffItem.FixedHours > 0 Then
                Nr(StringTable.StringTable.GetMessageText(585922)) = StaffItem.FixedHours
            End If

            Nr(StringTable.StringTable.GetMessageText(67442)) = StaffItem.Code

            Nr("Gender") = StaffItem.Gender

            If StaffItem.StartDate.Set Then
                Nr("CommencementDate") = StaffItem.StartDate.Value
                ' Service is given in months, using 30.436875 days, the average Gregorian month.
                ' Example: 365 days gives 365 / 30.436875 ≈ 11.99, which rounds to 12.0. The count
                ' runs to the termination date when it is set, otherwise to today.
                Nr("Service") = Math.Round(If(StaffItem.TerminationDate.Set, StaffItem.TerminationDate.Value, Now.Date).Subtract(StaffItem.StartDate.Value).Days / 30.436875, 1)
            End If

            Nr("EmailAddress") = StaffItem.Email

            Nr("MobileNo") = StaffItem.MobileNo

            If chkShowBaseRate.Checked Then
                Nr(StringTable.StringTable.GetMessageText(321076)) = Format(GetBaseRate(StaffItem), StringTable.StringTable.GetMessageText(185416))
            End If

            StaffAge = 0
            If StaffItem.DOB.Set Then
                If IsDate(StaffItem.DOB.Value.ToString) Then
                    ' Age is counted in whole calendar years, so the day before the 20th birthday
                    ' gives 19. It stays 0 when DOB is unset.
                    StaffAge = Now.Year - StaffItem.DOB.Value.Year
                    If StaffItem.DOB.Value.Date > Now.Date.AddYears(-StaffAge) Then StaffAge -= 1
                    Nr("DOB") = StaffItem.DOB.Value
                End If
            End If
            Nr("Age") = StaffAge

            If StaffItem.TerminationDate.Set Then
                Nr("TerminationDate") = StaffItem.TerminationDate.Value
            End If

            Nr("SiteName") = thisInfo.SiteName()

            Nr(StringTable.StringTable.GetMessageText(337080)) = StaffItem.FirstName
            Nr(StringTable.StringTable.GetMessageText(586042)) = StaffItem.Surname

            deptName = ""
            ' Only the first department is shown, and the column stays empty when there are none.
            If StaffItem.SiteInfo(siteCode1).Departments.Count > 0 Then
                deptName = CStr(StaffItem.SiteInfo(siteCode1).Departments(0))
            End If

            If _hasExtraColumns Then
                Nr(StringTable.StringTable.GetMessageText(586060)) = StaffItem.ExternalPayrollLoc
            End If

            Nr(StringTable.StringTable.GetMessageText(514438)) = deptName
            Nr(StringTable.StringTable.GetMessageText(319360)) = StaffItem.PayGroup
            Nr(StringTable.StringTable.GetMessageText(320756)) = StaffItem.PayLevel

            If chkNonPayrollStaff.Checked Then
                Nr(StringTable.StringTable.GetMessageText(586090)) = If(StaffItem.IsNonPayroll, "Y", "")
            End If

            Nr(StringTable.StringTable.GetMessageText(586116)) = If(StaffItem.AllowMobileClock, "Y", "N")

            Nr("PWDOnly") = If(StaffItem.ClockWithPassword, "Y", "N")

            ' Contracted hours appear only in the plain staff list, and only when the custom
            ' setting enables them.
            If ReportType = eReportType.StaffList AndAlso _comodFiles.GarviDex.Custom.ShowContractedHours Then
                Nr(StringTable.StringTable.GetMessageText(586202)) = StaffItem.ContractHrs.Value
            End If

            If ReportType = eReportType.Qualifications Then

                If StaffItem.SiteInfo.ContainsKey(thisInfo.SiteCode) Then

                    ' Qualcnt picks a key by its position in Keys, so the row order follows the
                    ' key order of the Qualifications collection.
                    currQual = StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications.Keys(Qualcnt)

                    Nr(StringTable.StringTable.GetMessageText(303272)) = currQual

                    If StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications(currQual).Attained.Set Then
                        Nr("Qualification Date Attained") = StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications(currQual).Attained.Value
                    End If

                    If StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications(currQual).Expiry.Set Then
                        Nr("Qualification Expiry Date") = StaffItem.SiteInfo(thisInfo.SiteCode).Qualifications(currQual).Expiry.Value
                    End If
                End If

            End If

            If ReportType = eReportType.WithLeaveTemplate Then

                ' Continue For skips the Rows.Add at the end, so a staff member with no entry for
                ' this site, no template weeks or no splits gets no row in this report.
                If Not StaffItem.SiteInfo.ContainsKey(thisInfo.SiteCode) Then
                    Continue For
                End If
                If StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates.Count = 0 Then
                    Continue For
                End If

                HasShifts = False

                ' The scan stops at the first day that has a split, since a single split is enough
                ' to include the staff member.
                If StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates.Count > 0 Then
                    For ShiftWeek = 0 To StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates.Count - 1

                        For Days = 0 To StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(ShiftWeek).Days.Count - 1

                            If StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(ShiftWeek).Days(Days).Splits.Count > 0 Then
                                HasShifts = True
                                Exit For
                            End If
                        Next

                        If HasShifts Then
                            Exit For
                        End If
                    Next
                End If

                If Not HasShifts Then
                    Continue For
                End If

                templateStart = StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplateStartDate
                OutputString = StringTable.StringTable.GetMessageText(586256) & templateStart.ToString(StringTable.StringTable.GetMessageText(88970))
                ' Moves back to the Monday of the template start's week, because Weekday with
                ' Monday first returns 1 for Monday through 7 for Sunday. Example: a Wednesday
                ' start gives 3, so AddDays(-2) lands on the Monday.
                weekStartDay = templateStart.AddDays(-Weekday(templateStart, FirstDayOfWeek.Monday) + 1)
                OutputString &= StringTable.StringTable.GetMessageText(12150)

                For WeekCount = 0 To StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates.Count - 1

                    ' The heading uses each template's own Week value, and only week 1 also shows
                    ' the week's starting date.
                    OutputString &= StringTable.StringTable.GetMessageText(586314) & StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Week.ToString

                    If StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Week = 1 Then
                        OutputString &= StringTable.StringTable.GetMessageText(125916) & weekStartDay.ToString(StringTable.StringTable.GetMessageText(17108))
                    End If

                    OutputString &= StringTable.StringTable.GetMessageText(12150)

                    For ThisDay = 0 To StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Days.Count - 1

                        ' Each day is labelled with the date weekStartDay plus the day index,
                        ' formatted with the message text pattern.
                        DayString = StringTable.StringTable.GetMessageText(586334) & Format(weekStartDay.AddDays(ThisDay), StringTable.StringTable.GetMessageText(586342))
                        DayString &= StringTable.StringTable.GetMessageText(12144)

                        SplitString = ""

                        For SplitCnt = 0 To StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Days(ThisDay).Splits.Count - 1

                            ShiftSplit = StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Days(ThisDay).Splits(SplitCnt)

                            ' Today's date is used only to form a Date that can be formatted. Only
                            ' the hour and minute of the span's start and end reach the text,
                            ' which is lower-cased.
                            textstr = New Date(Now.Year, Now.Month, Now.Day, ShiftSplit.Span.StartTime.Hour, ShiftSplit.Span.StartTime.Minute, 0).ToString(StringTable.StringTable.GetMessageText(571962)).ToLower & StringTable.StringTable.GetMessageText(25248) & New Date(Now.Year, Now.Month, Now.Day, ShiftSplit.Span.EndTime.Hour, ShiftSplit.Span.EndTime.Minute, 0).ToString(StringTable.StringTable.GetMessageText(571962)).ToLower

                            SplitString &= textstr

                            ' A comma goes between splits but not after the last one.
                            If SplitCnt < StaffItem.SiteInfo(thisInfo.SiteCode).ShiftTemplates(WeekCount).Days(ThisDay).Splits.Count - 1 Then
                                SplitString &= ", "
                            End If
                        Next

                        ' A day with no splits gets the placeholder message text instead of an
                        ' empty entry.
                        DayString &= If(SplitString = "", StringTable.StringTable.GetMessageText(247438), SplitString)

                        OutputString &= DayString & StringTable.StringTable.GetMessageText(12150)
                    Next
                Next

                Nr("Template") = OutputString

            End If

            ' With the password-only option checked, the finished row is dropped unless the staff
            ' member clocks in with a password.
            If chkPWDOnly.Checked Then
                If StaffItem.ClockWithPassword Then
                    StaffDataTable.Rows.Add(Nr)
                End If
            Else
                StaffDataTable.Rows.Add(Nr)
            End If

        Next

    End Sub
End Class
End Namespace
