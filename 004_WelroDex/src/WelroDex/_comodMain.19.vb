' Cleans a v2 roster against the current user's department access and the pay group's leave roles,
' computes the great-circle distance between two map positions, gathers the submitted timesheet
' reports needed for two-, four- and eight-week overtime cycles, and checks whether a downloaded
' installer is running. The roster and timesheet routines both read shared settings from
' _comodFiles, such as the dated pay groups, department list, access rights and roster length. The
' roster routine edits the v2 roster in place and may prompt the user once, so it needs a parent
' form.
Imports WelroDex.clsTimeSheetEntryScreen
Imports WelroDex.Confidential
Imports C1.C1Report
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports C1.C1Zip
Imports System.Xml.Xpath
Imports System.Web.HttpUtility
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.CompilerServices
Imports WelroDex.ServerControl
Imports WelroDex.LeaveTaken
Imports System.Data.SqlClient.SqlCommand
Imports System.Runtime.InteropServices
Imports WelroDex.clsGroups
Imports WelroDex.clsGarviDexAccess
Imports WelroDex.mSwipeClockCards
Imports System.Windows.Forms.ComboBox
Imports System.ServiceModel
Imports WelroDex.BridaToServiceV1_0
Imports WelroDex.BridaToServiceV2_1
Imports System.ServiceModel.Description
Imports System.Reflection
Imports System.Xml.Serialization
Imports WelroDex.clsSQLDataAccess

Namespace WelroDex
Partial Public Module _comodMain
    Public Sub FixRosterRestrictedDepartmentsAndRoles(ByVal Parent As Form, ByVal stfUse As clStaff, ByRef mRoster As clRoster, ByRef mRosterAPIv1 As SolriNia.Core.Roster, ByRef mRosterAPIv2 As ObsaTo.Core.Roster, ByVal RosterStartDate As Date)
        Dim PayGroupUse As clGroups.clPayGroup
        ' Picks the pay group in force on the roster's last day: start plus 13 days for a
        ' fortnightly roster, plus 6 for a weekly one. For example, a start on day 0 of a
        ' fortnight uses the group for day 13.
        PayGroupUse = _comodFiles.Groups(RosterStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
        'Rosters for Restricted Departments
        Dim RestrictedDepartments As New List(Of String)
        ' Stays an empty list unless departments exist and department restriction is switched on.
        If _comodFiles.Depts.Items.Count > 0 AndAlso _comodFiles.Access.RestrictDepartments Then
            RestrictedDepartments = GetRestrictedDepartmentsList()
        End If
        ' Pruning runs only when the user may see fewer departments than exist. If the department
        ' list is empty, 0 < 0 fails and nothing is pruned. The loop always covers 14 days,
        ' whatever the roster length.
        If _comodFiles.Access.RestrictDepartments AndAlso RestrictedDepartments.Count < _comodFiles.Depts.Items.Count Then
            For day As Integer = 0 To 13
                ' Shifts and splits are walked from last to first, so RemoveAt never shifts an
                ' index that has not yet been visited.
                For sftCtr As Integer = mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts.Count - 1 To 0 Step -1
                    For splCtr As Integer = mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits.Count - 1 To 0 Step -1
                        If Not RestrictedDepartments.Contains(mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits(splCtr).Department) Then
                            mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits.RemoveAt(splCtr)
                        End If
                    Next
                    ' A shift whose splits were all removed is dropped as well, so no empty shifts
                    ' remain.
                    If mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits.Count = 0 Then
                        mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts.RemoveAt(sftCtr)
                    End If
                Next
            Next
        End If
        'Roles Restrictions
        Dim RemoveLeaveRoles As Boolean = False
        ' The leave-role question is asked at most once per call. The first answer then applies to
        ' every later leave role in the roster.
        Dim AskedToRemoveLeaveRoles As Boolean = False
        For day As Integer = 0 To 13
            ' Forward loops are fine here because this pass only clears roles and never removes
            ' items.
            For sftCtr As Integer = 0 To mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts.Count - 1
                For splCtr As Integer = 0 To mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits.Count - 1
                    Dim pGroup As Integer = -1
                    If Not mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits(splCtr).Role = "" Then
                        Dim mStaffCode As String = mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).StaffCode
                        Dim mRoleCode As String = mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits(splCtr).Role
                        Dim stfIndex As Integer = IndexOfStaff(stfUse, mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).StaffCode, True)
                        ' The role is looked up only when the shift has a staff code that matches
                        ' someone in stfUse. Otherwise pGroup stays -1 and the split is left
                        ' untouched.
                        If Not String.IsNullOrEmpty(mStaffCode) AndAlso Not stfIndex < 0 Then
                            pGroup = FindPayGroupRoleIndex(PayGroupUse, mRoleCode, stfUse(stfIndex).PayGroup)
                        End If
                        If Not pGroup = -1 Then
                            If PayGroupUse.Roles(pGroup).IsLeave Then
                                If Not AskedToRemoveLeaveRoles Then
                                    AskedToRemoveLeaveRoles = True
                                    If MessageDialogs.MessageBoxCompat.ShowMessage(CType(GetParentForm(Parent), IWin32Window), CStr(LookupString(258604)), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                                        RemoveLeaveRoles = True
                                    End If
                                End If
                                If RemoveLeaveRoles Then
                                    ' Clearing the role keeps the split and its times. Only the
                                    ' leave role assignment is lost.
                                    mRosterAPIv2.Days(RosterStartDate.AddDays(day)).Shifts(sftCtr).Splits(splCtr).Role = ""
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Uses the haversine formula with an earth radius of 3960 for miles and 6371 for anything
    ''' else, so the result is in that unit. Example: positions 1 degree of latitude apart on the
    ''' same longitude give x1 ≈ 0.017453 rad, Value ≈ 7.615e-5 and X ≈ 0.017453, so the result is
    ''' about 111.2 km.
    ''' </summary>
    Public Function CalcDistance(ByVal Pos1 As MapPosition, ByVal Pos2 As MapPosition, Optional ByVal DistType As DistanceType = DistanceType.KiloMeters) As Double
        Dim EarthRadius As Integer
        Select Case DistType
            Case DistanceType.Miles
                EarthRadius = 3960

            Case Else
                EarthRadius = 6371
        End Select
        Dim Lat As Double = EarthRadius
        Dim x1 As Double = DegreesToRadians(Pos2.Latitude - Pos1.Latitude)
        Dim y1 As Double = DegreesToRadians(Pos2.Longitude - Pos1.Longitude)
        Dim Value As Double = Math.Sin(x1 / 2) * Math.Sin(x1 / 2) _
            + Math.Cos(DegreesToRadians(Pos1.Latitude)) * Math.Cos(DegreesToRadians(Pos2.Latitude)) _
            * Math.Sin(y1 / 2) * Math.Sin(y1 / 2)

        ' Min(1, …) clamps rounding error so Asin never receives a value above 1, which would
        ' return NaN.
        Dim X As Double = 2 * Math.Asin(Math.Min(1, Math.Sqrt(Value)))
        Return Lat * X
    End Function

    Private Function DegreesToRadians(ByVal a As Double) As Double
        ' Multiplies by π/180, so 180 degrees becomes π.
        Return (Math.PI / 180 * a)
    End Function

    ''' <summary>
    ''' Fills an EightFourTwoWeekBaseTS with up to four reports: the last four weeks, the two-week
    ''' cycle, the four-week cycle and the eight-week cycle. Each field is filled only when its
    ''' pay-group setting applies and the cycle start is not after WeekStartDate. Otherwise the
    ''' field keeps its default.
    ''' </summary>
    Public Function GetEightWeekOrFourWeekOr2WeekBaseTS(ByVal Form As Form, ByVal UseRosterIfTimesheetDoesntExist As Boolean, ByVal SiteName As String, ByVal IsWeekly As Boolean, ByVal WeekStartDate As Date, ByVal payUse As clGroups.clPayGroup, ByVal ReEnableControlsOnSuccess As Boolean, ByVal SwitchBack As Boolean) As modSubmitted.EightFourTwoWeekBaseTS
        Dim mEightFourTow As New modSubmitted.EightFourTwoWeekBaseTS
        Dim EightWeekOTWeekStart, FourWeekOTWeekStart, TwoWeekOTWeekStart As Date
        Dim LastFourWeekStartDate As Date
        Dim FourWeekStartDate As Date
        Dim tSpan As TimeSpan
        Dim numWeeksAgo As Integer
        Dim wksAgo As Integer
        Dim WeeksDiff As Integer

        If payUse Is Nothing Then
            payUse = _comodFiles.Groups(WeekStartDate)
        End If

        Dim OTExists As Boolean = False
        For GrpCtr As Integer = 0 To payUse.Groups.Count - 1
            ' Overtime counts as set up when a group has a weekly threshold (AftMinsWk above -1)
            ' and CalcOTFromDayIndex above 0. That case takes priority over UseTwoWkOT below.
            If payUse.Groups(GrpCtr).OT.AftMinsWk > -1 Then
                If payUse.Groups(GrpCtr).OT.CalcOTFromDayIndex > 0 Then
                    OTExists = True
                End If
            End If
        Next

        If UsesFourWeekException(payUse) Then
            ' Under the four-week exception the report starts 28 days back. The count argument is
            ' 4 in weekly mode and 2 otherwise.
            LastFourWeekStartDate = WeekStartDate.AddDays(-28)
            If IsWeekly Then
                mEightFourTow.LastFourWeekTS = ClockOn.Rules.ClockOnHelpers.BuildSubmittedReport(Form, UseRosterIfTimesheetDoesntExist, SiteName,
                                                              4, LastFourWeekStartDate, SwitchBack, False)
            Else
                mEightFourTow.LastFourWeekTS = ClockOn.Rules.ClockOnHelpers.BuildSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName,
                                                              2, LastFourWeekStartDate, SwitchBack, False)
            End If
        End If

        If OTExists Then
            ' The two-week report starts 14 days before WeekStartDate and is requested with a
            ' count of 1.
            FourWeekStartDate = WeekStartDate.AddDays(-14)
            mEightFourTow.TwoWeekTS = CType(GetSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, True, SiteName,
                                                             1, FourWeekStartDate, SwitchBack, False), clSubmitted)
        ElseIf payUse.UseTwoWkOT Then
            If IsWeekly Then
                ' The two-week report is built only in weekly mode. Its start setting is passed
                ' through the application date format before use.
                TwoWeekOTWeekStart = CDate(Strings.Format(payUse.TwoWkOTStart, _comodKeyDefinitions.DateFormat))
                If TwoWeekOTWeekStart <= WeekStartDate Then
                    ' Steps forward in 14-day cycles past WeekStartDate, then back one step, which
                    ' gives the latest cycle start on or before it. Example: cycle start on day 0
                    ' and week start on day 21 step to 14 then 28, back to 14. The span is 7 days,
                    ' so WeeksDiff is 2 and 1 is passed.
                    Do While TwoWeekOTWeekStart <= WeekStartDate
                        TwoWeekOTWeekStart = TwoWeekOTWeekStart.AddDays(14)
                    Loop
                    TwoWeekOTWeekStart = TwoWeekOTWeekStart.AddDays(-14)
                    tSpan = WeekStartDate - TwoWeekOTWeekStart
                    WeeksDiff = CInt(tSpan.Days / 7 + 1)
                    mEightFourTow.TwoWeekTS = ClockOn.Rules.ClockOnHelpers.BuildSubmittedReport(Form, UseRosterIfTimesheetDoesntExist, SiteName,
                                                                   WeeksDiff - 1, TwoWeekOTWeekStart, SwitchBack, False)
                End If
            End If
        End If

        If payUse.UseFourWkOT Then
            FourWeekOTWeekStart = CDate(Strings.Format(payUse.FourWkOTStart, _comodKeyDefinitions.DateFormat))
            If FourWeekOTWeekStart <= WeekStartDate Then
                Do While FourWeekOTWeekStart <= WeekStartDate
                    FourWeekOTWeekStart = FourWeekOTWeekStart.AddDays(28)
                Loop
                FourWeekOTWeekStart = FourWeekOTWeekStart.AddDays(-28)
                tSpan = WeekStartDate - FourWeekOTWeekStart
                ' Gives the week's position inside the current 28-day cycle, counting from 1. A
                ' 21-day span gives 4.
                wksAgo = CInt(tSpan.Days / 7 + 1)
                If IsWeekly Then
                    mEightFourTow.FourWeekTS = CType(GetSubmittedReport(Form, UseRosterIfTimesheetDoesntExist, SiteName, wksAgo - 1,
                                        FourWeekOTWeekStart, SwitchBack, False), clSubmitted)
                Else
                    ' In period mode the count is 1 for weeks 3–4 of the cycle and 0 for weeks
                    ' 1–2.
                    mEightFourTow.FourWeekTS = CType(GetSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName, If(wksAgo > 2, 1, 0),
                        FourWeekOTWeekStart, SwitchBack, False), clSubmitted)
                End If
            End If
        End If

        If payUse.UseEightWkOT Then
            EightWeekOTWeekStart = CDate(Strings.Format(payUse.EightWkOTStart, _comodKeyDefinitions.DateFormat))
            If EightWeekOTWeekStart <= WeekStartDate Then
                Do While EightWeekOTWeekStart <= WeekStartDate
                    EightWeekOTWeekStart = EightWeekOTWeekStart.AddDays(56)
                Loop
                EightWeekOTWeekStart = EightWeekOTWeekStart.AddDays(-56)
                tSpan = WeekStartDate - EightWeekOTWeekStart
                numWeeksAgo = CInt(tSpan.Days / 7 + 1)
                If IsWeekly Then
                    mEightFourTow.EightWeekTS = ClockOn.Rules.ClockOnHelpers.BuildSubmittedReport(Form, UseRosterIfTimesheetDoesntExist, SiteName,
                                                                     numWeeksAgo - 1, EightWeekOTWeekStart, SwitchBack, False)
                Else
                    ' Maps the week's position in the eight-week cycle to the number of periods
                    ' before it: weeks 1–2 give 0, 3–4 give 1, 5–6 give 2 and 7–8 give 3. Example:
                    ' a 35-day span gives week 6, so 2 is passed. Any other value leaves
                    ' EightWeekTS unset.
                    Select Case numWeeksAgo
                        Case 1, 2
                            mEightFourTow.EightWeekTS = CType(GetSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName,
                                                                  0, EightWeekOTWeekStart, SwitchBack, False), clSubmitted)
                        Case 3, 4
                            mEightFourTow.EightWeekTS = CType(GetSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName,
                                                                  1, EightWeekOTWeekStart, SwitchBack, False), clSubmitted)
                        Case 5, 6
                            mEightFourTow.EightWeekTS = CType(GetSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName,
                                                                  2, EightWeekOTWeekStart, SwitchBack, False), clSubmitted)
                        Case 7, 8
                            mEightFourTow.EightWeekTS = ClockOn.Rules.ClockOnHelpers.BuildSubmittedPeriodReport(Form, UseRosterIfTimesheetDoesntExist, False, SiteName,
                                                                  3, EightWeekOTWeekStart, SwitchBack, False)
                    End Select
                End If
            End If
        End If

        If ReEnableControlsOnSuccess Then
            ' Runs only when the caller asks for it, after all reports have been built.
            StartupHelpers.StartupTasks.RunStartupTask()
        End If

        Return mEightFourTow

    End Function

    Public Function UpgradeProcessIsRunning(AssemblyName As String) As Boolean
        ' The expected path is the roaming application-data folder plus "Downloaded Installers"
        ' and the assembly name with .exe. It is upper-cased so the comparison ignores case.
        Dim ProcessName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) &
                "\Downloaded Installers\" & AssemblyName & ".exe"
        ProcessName = ProcessName.ToUpper()

        Dim procs As Process() = Process.GetProcesses()
        Dim i, modCtr As Integer
        Try
            For i = procs.Length - 1 To 0 Step -1
                Try
                    ' Matches against every module path loaded in each process, not only the
                    ' process name.
                    For modCtr = 0 To procs(i).Modules.Count - 1
                        If procs(i).Modules(modCtr).FileName.ToUpper() = ProcessName Then
                            Return True
                        End If
                    Next

                Catch ex As Exception
                End Try
            Next
        Finally
            ' The Finally block disposes every Process object, including when True is returned
            ' early from inside the loop.
            For Each p As Process In procs
                p.Dispose()
            Next
        End Try
        Return False

    End Function

End Module

End Namespace
