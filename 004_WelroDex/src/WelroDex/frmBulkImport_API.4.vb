' Reads employees from a remote HTTP API into staff lists grouped by site, and maps roster columns
' onto each staff member's allowed employee mappings. LoadStaffBySite fetches the employee id
' list, then makes per-employee requests for location, contact and payroll details, showing
' progress on the form. Any request answered with "Too Many Requests" is retried after a pause
' from GetRateLimitWait. The finished site-to-staff table is passed to ShowPayGroupSelector and
' returned. MapRosterColumns flags entries in the caller's mappedEmployees list and then makes
' staff.NotAllowed match those flags.
Imports ObsaTo
Imports WelroDex.Xero

Imports WelroDex.MappingUtilsv2_0
Imports System.Windows.Forms.ListViewItem
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.ServiceReference

Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Callers must supply a mappedEmployees list already holding every mapping key with its
    ''' starting flag, because this method can only turn flags on, never off. fields(fieldIndex + 1)
    ''' must exist when a mapping matches.
    ''' </summary>
    Private Sub MapRosterColumns(ByRef staff As ObsaTo.Core.StaffListItem, siteIndex As Integer, fieldIndex As Integer, rowIndex As Integer, fields() As String, ByRef mappedEmployees As SortedList(Of String, Boolean))
        If fields(fieldIndex).Contains(StringTable.StringTable.GetMessageText(319360)) Then
            Exit Sub
        End If

        Dim mEmpCode As String = ""
        ' The employee code is the text before the separator message, trimmed; with no separator
        ' the whole field is used.
        If fields(fieldIndex).Contains(StringTable.StringTable.GetMessageText(321438)) Then
            mEmpCode = fields(fieldIndex).Substring(0, fields(fieldIndex).IndexOf(StringTable.StringTable.GetMessageText(321438)))
        Else
            mEmpCode = fields(fieldIndex)
        End If
        mEmpCode = Trim(mEmpCode)

        ' A siteIndex of -1 skips the mapping lookup, but the NotAllowed sync below still runs
        ' with the flags as passed in.
        If siteIndex <> -1 Then
            Dim mPayGroupBatch As String = GarviDex.Sites(siteIndex).PayGroupBatch
            ' A site with separate payroll takes its pay group batch from its main site, if that
            ' site can be found; otherwise its own batch stays.
            If GarviDex.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
                Dim mMainSite As Integer = FindSiteIndex(GarviDex.Sites, GarviDex.Sites(siteIndex).SeparatePayrollForMainSite)
                If mMainSite <> -1 Then
                    mPayGroupBatch = GarviDex.Sites(mMainSite).PayGroupBatch
                End If
            End If

            Dim mOptColumns As New List(Of String)
            ' Gathers the optional columns used by the staff member's pay group, taken from the
            ' award group in force now. The lookup is skipped when there is no pay group or no
            ' award details for the batch.
            If staff.PayGroup <> "" AndAlso mAwardDetails.ContainsKey(mPayGroupBatch) Then
                Dim mGroup As clGroups.clPayGroup = CType(GetGroupForDate(mAwardDetails(mPayGroupBatch), Now), clGroups.clPayGroup)
                For i = 0 To mGroup.Groups.Count - 1
                    If mGroup.Groups(i).Name = staff.PayGroup Then
                        For j = 0 To mGroup.Columns.Count - 1
                            If mGroup.GroupUsesColumn(mGroup.Groups(i).Name, mGroup.Columns(j).Name, False) Then
                                If mGroup.Columns(j).IsOpt Then
                                    If mOptColumns.Contains(mGroup.Columns(j).Name) = False Then
                                        mOptColumns.Add(mGroup.Columns(j).Name)
                                    End If
                                End If
                            End If
                        Next
                        ' Group names are taken as unique, so only the first group with a matching
                        ' name is scanned.
                        Exit For
                    End If
                Next
            End If

            ' A result of -1 means no employee mapping fits this code, batch and optional columns,
            ' and no flag changes.
            Dim mIndex As Integer = modAPIMappingsv2_0.IndexOfEmployeeMYOBMap(_altMappings, mEmpCode, mPayGroupBatch, mOptColumns)
            If mIndex <> -1 Then
                Dim mEmpMap As String = _altMappings.DBEmps.Keys(mIndex).EmployeeMap
                If mappedEmployees.ContainsKey(mEmpMap) Then
                    ' The flag is set only when the next field holds the expected marker text; any
                    ' other value leaves it as it was.
                    If fields(fieldIndex + 1) = StringTable.StringTable.GetMessageText(23304) Then
                        mappedEmployees(mEmpMap) = True
                    End If
                End If
            End If
        End If

        ' Keys flagged True are taken out of NotAllowed and keys flagged False are added, with no
        ' duplicates, so NotAllowed ends up matching the flags exactly.
        For i = 0 To mappedEmployees.Count - 1
            Dim mKey As String = mappedEmployees.Keys(i)
            If mappedEmployees(mKey) Then
                If staff.NotAllowed.Contains(mKey) Then
                    staff.NotAllowed.Remove(mKey)
                End If
            Else
                If staff.NotAllowed.Contains(mKey) = False Then
                    staff.NotAllowed.Add(mKey)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The outer key is the site name and the inner key is "ExternalPayrollCode-FirstName-Surname".
    ''' A later employee with the same key replaces the earlier one.
    ''' </summary>
    Private Function LoadStaffBySite() As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        Dim mStaffList As New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        Dim result As String = ""
        Dim token As String = ""
        Dim mRows As New SortedList(Of String, List(Of String))
        ' Only for this username at a payroll bureau: maps every site name to all department names
        ' in Depts, so location titles can be matched to a site and department below.
        If Username = "payrolldemo" AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            For i = 0 To GarviDex.Sites.Count - 1

                Dim mCrls As New ObsaTo.Core.UserSettings
                Dim mAllStaffList As New ObsaTo.Core.UserSettings
                Dim mCentralised As Boolean = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau
                ReadUserSettingsAPI2_0(Nothing, GarviDex.Sites(i).SiteName, mCrls, mAllStaffList, True, mCentralised)

                For j = 0 To Depts.Items.Count - 1
                    If mRows.ContainsKey(GarviDex.Sites(i).SiteName) = False Then
                        mRows.Add(GarviDex.Sites(i).SiteName, New List(Of String))
                    End If
                    If mRows(GarviDex.Sites(i).SiteName).Contains(Depts.Items(j).Name) = False Then
                        mRows(GarviDex.Sites(i).SiteName).Add(Depts.Items(j).Name)
                    End If
                Next
            Next
        End If
        While True
            If SendWebRequest(False, "https://api.flareapp.me/v1/employees", token, result) Then
                ' The employee list is turned into ids by removing the surrounding "[{" and "}]"
                ' and splitting on commas; each piece is used as-is in the later request URLs.
                token = token.Replace("[{", "").Replace("}]", "")
                Dim mEmps() As String = token.Split(","c)
                pbEmployees.Value = 0
                pbEmployees.Visible = True
                If AppSettings.ControlHelpers.CaptureInProgress = False Then
                    Me.lblStaff.Visible = True
                End If
                If mEmps.Count > 0 Then
                    pbEmployees.Maximum = mEmps.Count
                    lblStaffCount.Text = "Processing " & mEmps.Count
                    lblStaffCount.Visible = True
                End If

                For i = 0 To mEmps.Count - 1

                    ' DoEvents keeps the form responsive and lets the progress bar redraw during
                    ' the long run of blocking requests.
                    Application.DoEvents()
                    pbEmployees.Value = i + 1
                    lblStaffCount.Text = CStr(i + 1) & " of " & mEmps.Count
                    Dim mSiteName = ""
                    Dim mDept = ""

                    Dim tmpID As String = ""
                    While True
                        If SendWebRequest(False, "https://api.flareapp.me/v1/employments/" & mEmps(i) & "?include=location:trading_as", tmpID, result) Then
                            Dim details = JSON_Deserialise(Of EmploymentDetails)(tmpID)
                            ' An employment with no location title gets no site, so the employee
                            ' is skipped.
                            If details.location.title = "" Then
                                Exit While
                            End If

                            If Username = "payrolldemo" Then
                                ' A department matches when its name is contained in the location
                                ' title. Exit For leaves only the department loop, so a match in a
                                ' later site overwrites an earlier one.
                                For k = 0 To mRows.Count - 1
                                    Dim mBatch As String = mRows.Keys(k)
                                    For j = 0 To mRows(mBatch).Count - 1
                                        If details.location.title.Contains(mRows(mBatch)(j)) Then
                                            mSiteName = mBatch
                                            mDept = mRows(mBatch)(j)
                                            Exit For
                                        End If
                                    Next
                                Next
                                Exit While
                            Else
                                ' Otherwise the site is found by the upper-cased location title,
                                ' and the first site returned is used.
                                Dim mSites = GlobalSettings.GetAllSitesWithTABSEntity(details.location.title.ToUpper, True)
                                If mSites.Count > 0 Then
                                    mSiteName = mSites(0)
                                End If
                                Exit While
                            End If
                        ElseIf result.Contains("Too Many Requests") Then
                            Dim waitTime = GetRateLimitWait(result)
                            result = ""
                            System.Threading.Thread.Sleep(waitTime)
                        Else
                            Exit While
                        End If
                    End While


                    If mSiteName <> "" Then


                        If mStaffList.ContainsKey(mSiteName) = False Then
                            mStaffList.Add(mSiteName, New SortedList(Of String, ObsaTo.Core.StaffListItem))
                        End If
                        Dim tmpStaff As New ObsaTo.Core.StaffListItem
                        Dim tmpStaff2 As String = ""
                        ' This request is not retried on rate limiting. If it fails, the names are
                        ' not filled in here, and the check before storing decides whether the
                        ' entry is kept.
                        If SendWebRequest(False, "https://api.flareapp.me/v1/employments/" & mEmps(i) & "?include=employee", tmpStaff2, result) = True Then
                            Dim details = JSON_Deserialise(Of FlareEmployeeContactDetails)(tmpStaff2)
                            tmpStaff.FirstName = details.firstName
                            tmpStaff.Surname = details.lastName
                            ' DOB.Set and DOB.Value are filled only when dateOfBirth parses as a
                            ' date.
                            tmpStaff.DOB.Set = If(IsDate(details.dateOfBirth), True, False)
                            tmpStaff.DOB.Value = If(IsDate(details.dateOfBirth), details.dateOfBirth, Nothing)
                            tmpStaff.Email = details.email
                            tmpStaff.MobileNo = details.mobilePhone
                            ' Only "male"/"Male" and "female"/"Female" are recognised; any other
                            ' value, including an empty one, becomes "other".
                            Select Case details.gender
                                Case "male", "Male"
                                    tmpStaff.Gender = "male"
                                Case "female", "Female"
                                    tmpStaff.Gender = "female"
                                Case Else
                                    tmpStaff.Gender = "other"
                            End Select
                        End If
                        If Username = "payrolldemo" Then
                            tmpStaff.SiteInfo(mSiteName).Departments.Add(mDept)
                        End If


                        Dim tmpPayroll As String = ""
                        While True
                            If SendWebRequest(False, "https://api.flareapp.me/v1/employments/" & mEmps(i) & "/payroll_details", tmpPayroll, result) = True Then
                                Dim details = JSON_Deserialise(Of PayrollDetails)(tmpPayroll)
                                ' The first positive value wins, in this order: salary, then
                                ' salary including super, then average hourly rate. If none is
                                ' positive, BaseHourlyRate is left unchanged.
                                If details.salary > 0 Then
                                    tmpStaff.BaseHourlyRate = CSng(details.salary)
                                    Exit While
                                ElseIf details.salaryIncludingSuper > 0 Then
                                    tmpStaff.BaseHourlyRate = CSng(details.salaryIncludingSuper)
                                    Exit While
                                ElseIf details.averageHourlyRate > 0 Then
                                    tmpStaff.BaseHourlyRate = CSng(details.averageHourlyRate)
                                    Exit While
                                Else
                                    Exit While
                                End If
                            ElseIf result.Contains("Too Many Requests") Then
                                Dim waitTime = GetRateLimitWait(result)
                                result = ""
                                System.Threading.Thread.Sleep(waitTime)
                            Else
                                Exit While
                            End If
                        End While


                        ' Staff are stored only with both a first name and a surname.
                        If tmpStaff.FirstName <> "" AndAlso tmpStaff.Surname <> "" Then
                            mStaffList(mSiteName)(tmpStaff.ExternalPayrollCode & "-" & tmpStaff.FirstName & "-" & tmpStaff.Surname) = tmpStaff
                        End If



                    End If
                Next
                ' The whole employee list is processed once; the outer loop repeats only for a
                ' rate-limited list request.
                Exit While
            ElseIf result.Contains("Too Many Requests") Then
                Dim waitTime = GetRateLimitWait(result)
                result = ""
                System.Threading.Thread.Sleep(waitTime)
            Else
                Exit While
            End If

        End While
        ' The progress UI is hidden, and the pay group selector is shown even if no staff were
        ' loaded.
        pbEmployees.Value = 0
        pbEmployees.Visible = False
        Me.lblStaff.Visible = False
        ShowPayGroupSelector(mStaffList)


        Return mStaffList
    End Function

    ''' <summary>
    ''' Returns a sleep time in milliseconds: the number after the marker plus 1000. With no marker,
    ''' or text that does not parse, the result is 1000.
    ''' </summary>
    Private Function GetRateLimitWait(response As String) As Integer
        Dim mMarker As String = "available in about ("
        Dim mStart As Integer = response.IndexOf(mMarker)
        Dim mWait As Double = 0
        If mStart <> -1 Then
            mStart += mMarker.Length
            Dim mEnd As Integer = mStart
            ' Reads consecutive digits and dots after the marker. For "available in about (30
            ' seconds)" this gives "30", so the result is 1030.
            While mEnd < response.Length AndAlso (Char.IsDigit(response(mEnd)) OrElse response(mEnd) = "."c)
                mEnd += 1
            End While
            ' InvariantCulture makes "." the decimal separator whatever the machine's regional
            ' settings are.
            Double.TryParse(response.Substring(mStart, mEnd - mStart), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, mWait)
        End If
        Return CInt(mWait + 1000)
    End Function
End Class
End Namespace
