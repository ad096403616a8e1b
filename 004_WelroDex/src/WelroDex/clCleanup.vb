' Trims leading and trailing spaces from department, role, allowance and qualification names
' across one site's stored data. It reports counts through events and writes back only when
' CheckOnly is False. A clCleanup instance is built per site with that site's API key and secret,
' and its constructor opens its own Core session and loads settings, holidays and pay groups that
' later steps pass on. DoCleanup runs the steps in a fixed order: user settings first, because
' they fill the settings that the staff, roster and clock-time steps read, then staff, whose
' listing the roster and timesheet calls reuse. SitesToProcess stands apart: it lists sites into a
' DataTable for selection using a session of its own. Several methods briefly swap the shared
' _comodMain.BridaToAPIv2_0 session and then put the previous one back.
Imports ObsaTo

Namespace WelroDex
    Public Module modDeptCleanup
        ''' <summary>
        ''' Shows frmCleanup as a modal dialog and returns only once the user closes it.
        ''' </summary>
        Public Sub DoCleanup()
            Dim dept As New frmCleanup
            dept.ShowDialog()
        End Sub

        ''' <summary>
        ''' Holds one site's session, loaded data and switches. Each step keeps what it reads in
        ''' fields so that later steps can reuse it, which is why the order in DoCleanup matters.
        ''' </summary>
        Public Class clCleanup
            ''' <summary>
            ''' Login pair used only by SitesToProcess to open a separate Core session for listing
            ''' sites; the cleanup steps use the API key session instead.
            ''' </summary>
            Private _LoginID As String = "<cleanup-login-id>"
            Private _Password As String = "<cleanup-password>"
            Private _GarviDexSettings As Core.GarviDexSettings
            Public SiteCode As String

            ''' <summary>
            ''' CleanupUserSettings sets FixDepts, FixRoles and FixEmpQualifications when a
            ''' department, allowance or pay details qualification name had extra spaces. Nothing
            ''' resets them, so once set they stay True for the life of this instance.
            ''' </summary>
            Public FixDepts As Boolean = False
            Public FixRoles As Boolean = False
            Public FixTSRoles As Boolean = False
            Public FixEmpQualifications As Boolean = False
            Public FixLeaveCodes As Boolean = False
            Public FixTSCols As Boolean = False

            ''' <summary>
            ''' mBridaToAPI is the site's own session, built in the constructor and passed
            ''' explicitly to every read and write. saveGlobCoreApi keeps the global session that
            ''' was current at construction.
            ''' </summary>
            Public mBridaToAPI As Core
            Public saveGlobCoreApi As Core
            ''' <summary>
            ''' These two objects are filled by the user settings read. Cleaned collections go into
            ''' DefaultUserSettings, and both objects go back to Write. They stay Nothing until
            ''' CleanupUserSettings has read them, yet later steps read from them.
            ''' </summary>
            Private UserSettings As Core.UserSettings = Nothing
            Private DefaultUserSettings As Core.UserSettings = Nothing
            ''' <summary>
            ''' Staff and Listing are the pair filled by the staff read. CleanUpStaff edits Listing
            ''' at the same index it reads from Staff, and the roster and timesheet steps pass
            ''' Listing on.
            ''' </summary>
            Private Staff As Core.StaffList = Nothing
            Private Listing As Core.StaffList = Nothing
            Private PayDetails As Core.PayDetails
            Private DefaultPayDetails As Core.PayDetails
            ''' <summary>
            ''' Holiday and pay group data are loaded once in the constructor and handed to the
            ''' template and roster reads and writes; checkPaygroups reads PayGroup.Current.Roles.
            ''' </summary>
            Private LocHols As Core.PubHols
            Private PubHols As Core.PubHols
            Private PayGroup As Core.PayGroups

            Public apiKey As String = ""
            Public apiSecret As String = ""
            Private GarviDex As Core.GarviDexSettings
            ''' <summary>
            ''' Maps a staff code to a comma-joined list of trimmed department names that are not
            ''' among the site's departments. CleanUpStaff fills it and never clears it, and the map
            ''' is sent out through DeptCheck.
            ''' </summary>
            Public MissingDepts As New SortedList(Of String, String)

            ''' <summary>
            ''' DeptCheck passes the missing-department map and the staff read after each successful
            ''' CleanUpStaff run. UpdateInfo reports progress as an area, a sub-area, two times,
            ''' items done, items to do and items changed.
            ''' </summary>
            Public Event DeptCheck(ByVal SiteCode As String, ByVal Item As SortedList(Of String, String), ByVal Staff As Core.StaffList)
            Public Event UpdateInfo(ByVal SiteCode As String, ByVal Base As cConst.enFiles, ByVal SubA As cConst.enFiles, ByVal StartTime As Object, ByVal EndTime As Object, ByVal Doing As Integer, ByVal ToDo As Integer, ByVal Changed As Integer)
            ''' <summary>
            ''' Steps check membership in Actions before running. TrimRolesInAward gates
            ''' checkPaygroups, TrimQualifications gates the per-staff qualification pass,
            ''' TrimRosters gates templates and rosters, TrimTimeSheets gates timesheets and
            ''' paysheets, and TrimClocktimes gates clock times.
            ''' </summary>
            Public Enum eFixThese
                MissingDeptsInStaff
                TrimClocktimes
                TrimQualifications
                TrimRosters
                TrimTimeSheets
                TrimRolesInAward
            End Enum
            Public Actions As New List(Of eFixThese)
            ''' <summary>
            ''' While this is True, every step only counts and reports, and each write call is
            ''' skipped.
            ''' </summary>
            Public CheckOnly As Boolean = True

            ''' <summary>
            ''' Leaves the session and loaded settings unset. SitesToProcess can run from such an
            ''' instance because it opens its own session, but the cleanup steps need the other
            ''' constructor.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Builds a session from the site's key and secret and loads settings, holidays and pay
            ''' groups before any step runs. The session is routed to the testing server first when
            ''' testing mode is on, then to the configured API server. Read errors from these loads
            ''' only land in ErrorStr.
            ''' </summary>
            Public Sub New(ByVal SiteCode As String, pApiKey As String, pApiSecret As String, ByVal CheckOnly As Boolean, pActions As List(Of eFixThese))
                Me.SiteCode = SiteCode
                apiKey = pApiKey
                apiSecret = pApiSecret
                Dim ErrorStr As String = ""
                Me.CheckOnly = CheckOnly
                Actions = pActions
                saveGlobCoreApi = _comodMain.BridaToAPIv2_0
                mBridaToAPI = New Core(False, apiKey, apiSecret, 0, True, "")
                If _comodMain.gbTestingMode Then mBridaToAPI.RouteToTestingServer()
                mBridaToAPI.SetRoutingServer(False, _comodMain.gsApiServer)
                ' These settings decide the template window length in CleanupRostersAndTimesheets
                ' and are passed to the pay details, staff, roster and timesheet calls.
                GarviDex = RosterSync2.RosterSyncHelpers.LoadSoftSettings(SiteCode)
                PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(mBridaToAPI, SiteCode, "", PubHols, Nothing, ErrorStr)
                LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(mBridaToAPI, SiteCode, LocHols, Nothing, ErrorStr)
                PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(mBridaToAPI, SiteCode, PayGroup, ErrorStr)
            End Sub

            ''' <summary>
            ''' Resets a step's counters: done and changed go to zero, and the to-do total becomes
            ''' SetTo.
            ''' </summary>
            Public Sub InitCounts(ByRef Done As Integer, ByRef Changed As Integer, ByRef Todo As Integer, ByVal SetTo As Integer)
                Done = 0
                Changed = 0
                Todo = SetTo
            End Sub

            ''' <summary>
            ''' Counts pay group roles whose names have surrounding spaces and reports the count; it
            ''' changes and writes nothing. Example: roles 'Chef', ' Cook ' and 'Bar ' report done
            ''' 3, to do 3, changed 2.
            ''' </summary>
            Public Sub checkPaygroups()
                Dim Done As Integer
                Dim Changed As Integer
                Dim ToDo As Integer
                Dim RoleCtr As Integer
                Dim Role As Core.Role
                If Actions.Contains(eFixThese.TrimRolesInAward) Then
                    With PayGroup
                        Changed = 0
                        Done = 0
                        ToDo = .Current.Roles.Count
                        For RoleCtr = 0 To .Current.Roles.Count - 1
                            Role = .Current.Roles(RoleCtr)
                            Done += 1
                            If Role.Name.Trim <> Role.Name Then
                                Changed += 1
                            End If
                        Next
                        ' Raised once after the loop, with both the area and the sub-area set to
                        ' TSRoles.
                        RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.TSRoles, cConst.enFiles.TSRoles, Now, Now, Done, ToDo, Changed)
                    End With
                End If
            End Sub

            ''' <summary>
            ''' Rebuilds departments and allowances under trimmed keys, then the colour maps when
            ''' either had a padded name, then the pay details qualifications. Each stage starts
            ''' from a clone of its source collection, empties it and refills it. UserSettings and
            ''' PayDetails themselves are only read here, never assigned to.
            ''' </summary>
            Public Sub CleanupUserSettings()
                Dim dt As DateTime = Now
                Dim dt2 As DateTime = Now
                Dim Changed As Integer = 0
                Dim Done As Integer = 0
                Dim ToDo As Integer = 0
                Dim UserError As String = ""
                Dim tmpDepartments As Core.Departments
                Dim DepartmentName As String
                Dim cpy As Core.Department
                Dim DeptCtr As Integer
                Dim Allowances As Core.APIDictionaryList(Of String, Core.Allowance)
                Dim AllowanceName As String
                Dim AllowanceCopy As Core.Allowance
                Dim AllowCtr As Integer
                Dim NewColours As Core.Colours
                Dim DeptColour As String
                Dim RoleColour As String
                Dim QualColour As String
                Dim DeptColourCtr As Integer
                Dim RoleColourCtr As Integer
                Dim QualColourCtr As Integer
                Dim Qualifications As Core.APIDictionaryList(Of String, Core.QualificationItem)
                Dim QualName As String
                Dim QualCtr As Integer

                ' Every stage down to the colour write depends on this read succeeding; the pay
                ' details stage below runs regardless of it.
                If UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(mBridaToAPI, SiteCode, UserSettings, DefaultUserSettings, UserError) Then
                    tmpDepartments = _comodMain.Clone(Of Core.Departments)(UserSettings.Departments)
                    tmpDepartments.Items.Clear()
                    InitCounts(Done, Changed, ToDo, UserSettings.Departments.Items.Count)
                    For DeptCtr = 0 To UserSettings.Departments.Items.Count - 1
                        DepartmentName = UserSettings.Departments.Items.Keys(DeptCtr)
                        cpy = _comodMain.Clone(Of Core.Department)(UserSettings.Departments.Items(DepartmentName))
                        Done += 1
                        ' Example: the key ' Kitchen ' differs from its trim, so FixDepts is set,
                        ' Changed becomes 1 and the copy is stored under 'Kitchen'. A key made
                        ' only of spaces trims to blank and is dropped.
                        If DepartmentName <> DepartmentName.Trim Then
                            FixDepts = True
                            Changed += 1
                        End If
                        DepartmentName = Trim(DepartmentName)
                        If DepartmentName <> "" Then
                            tmpDepartments.Items(DepartmentName) = cpy
                        End If
                    Next
                    RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.UserSettings, cConst.enFiles.Depts, Now, Now, ToDo, ToDo, Changed)
                    ' The trimmed departments replace the set in DefaultUserSettings, which
                    ' CleanUpStaff and the roster step read afterwards.
                    DefaultUserSettings.Departments = tmpDepartments

                    Allowances = _comodMain.Clone(Of Core.APIDictionaryList(Of String, Core.Allowance))(UserSettings.Allowances)
                    Allowances.Clear()
                    InitCounts(Done, Changed, ToDo, UserSettings.Allowances.Count)
                    For AllowCtr = 0 To UserSettings.Allowances.Count - 1
                        AllowanceName = UserSettings.Allowances.Keys(AllowCtr)
                        AllowanceCopy = _comodMain.Clone(Of Core.Allowance)(UserSettings.Allowances(AllowanceName))
                        Done += 1
                        ' A padded allowance name sets FixRoles, the same flag that triggers the
                        ' colour rebuild below.
                        If AllowanceName <> AllowanceName.Trim Then
                            FixRoles = True
                            Changed += 1
                        End If
                        AllowanceName = AllowanceName.Trim
                        If AllowanceName <> "" Then
                            Allowances(AllowanceName) = AllowanceCopy
                        End If
                    Next
                    RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.UserSettings, cConst.enFiles.Roles, Now, Now, ToDo, ToDo, Changed)
                    DefaultUserSettings.Allowances = Allowances

                    ' Colour maps are re-keyed, and the settings written, only when a department
                    ' or allowance name changed. A padded colour key on its own triggers neither
                    ' the rebuild nor the write.
                    If FixDepts OrElse FixRoles Then
                        NewColours = _comodMain.Clone(Of Core.Colours)(UserSettings.Colours)
                        NewColours.Dept.Clear()
                        NewColours.Role.Clear()
                        NewColours.Qual.Clear()
                        For DeptColourCtr = 0 To UserSettings.Colours.Dept.Count - 1
                            DeptColour = UserSettings.Colours.Dept.Keys(DeptColourCtr)
                            NewColours.Dept(DeptColour.Trim) = UserSettings.Colours.Dept(DeptColour)
                        Next
                        For RoleColourCtr = 0 To UserSettings.Colours.Role.Count - 1
                            RoleColour = UserSettings.Colours.Role.Keys(RoleColourCtr)
                            NewColours.Role(RoleColour.Trim) = UserSettings.Colours.Role(RoleColour)
                        Next
                        For QualColourCtr = 0 To UserSettings.Colours.Qual.Count - 1
                            QualColour = UserSettings.Colours.Qual.Keys(QualColourCtr)
                            NewColours.Qual(QualColour.Trim) = UserSettings.Colours.Qual(QualColour)
                        Next
                        DefaultUserSettings.Colours = NewColours
                        ' Write receives the first object from the read together with the edited
                        ' one.
                        If Not CheckOnly Then UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(mBridaToAPI, SiteCode, UserSettings, DefaultUserSettings, UserError)
                    End If
                End If

                ' Pay details are read with the site's GarviDex settings. The qualifications are
                ' rebuilt only when the list exists and has at least one entry.
                If PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(mBridaToAPI, GarviDex, SiteCode, PayDetails, DefaultPayDetails, UserError) Then
                    If PayDetails IsNot Nothing AndAlso PayDetails.Qualifications IsNot Nothing AndAlso PayDetails.Qualifications.Count > 0 Then
                        Qualifications = _comodMain.Clone(Of Core.APIDictionaryList(Of String, Core.QualificationItem))(PayDetails.Qualifications)
                        Qualifications.Clear()
                        InitCounts(Done, Changed, ToDo, PayDetails.Qualifications.Count)
                        For QualCtr = 0 To PayDetails.Qualifications.Count - 1
                            QualName = PayDetails.Qualifications.Keys(QualCtr)
                            Done += 1
                            If QualName <> QualName.Trim Then
                                FixEmpQualifications = True
                                Changed += 1
                            End If
                            ' Unlike departments, a qualification whose name trims to blank is
                            ' still stored, under the empty key.
                            Qualifications(QualName.Trim) = PayDetails.Qualifications(QualName)
                        Next
                        DefaultPayDetails.Qualifications = Qualifications
                        RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.PayDetails, cConst.enFiles.Qualifications, Now, Now, ToDo, ToDo, Changed)
                        ' Pay details are written only when at least one name was trimmed, and
                        ' then only outside CheckOnly.
                        If Changed > 0 Then
                            If Not CheckOnly Then PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Write(mBridaToAPI, SiteCode, PayDetails, DefaultPayDetails, UserError)
                        End If
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Builds a selection table of sites: a Boolean Select column defaulting to False plus
            ''' text columns, and one row per listed site with a non-blank RegLine1, sorted by
            ''' RegLine1. The global session is swapped for one logged in with the fixed login pair
            ''' during the list call and is restored on both the success path and the failure path.
            ''' </summary>
            Public Function SitesToProcess() As DataTable
                Dim MyDataTable As DataTable
                Dim SiteList As List(Of Core.GarviDexSettings) = Nothing
                Dim SoapSession As Core
                Dim Mydatarowlocsoft As DataRow
                Dim SaveCore As Core
                Dim Ctr As Integer

                MyDataTable = New DataTable
                With MyDataTable
                    With MyDataTable.Columns.Add("")
                        .ColumnName = "Select"
                        .DataType = GetType(Boolean)
                        .DefaultValue = False
                    End With
                    .Columns.Add("SiteCode")
                    .Columns.Add("Mongo_Id")
                    .Columns.Add("ParentSiteCode")
                    .Columns.Add("RegEnterprise")
                    .Columns.Add("Status")
                    .Columns.Add("Result")
                End With
                SaveCore = _comodMain.BridaToAPIv2_0
                ' This session is built from the login pair rather than an API key, and its
                ' routing follows the same testing-then-server order as the constructor.
                SoapSession = New Core(_LoginID, _Password, 1, False, "")
                If _comodMain.gbTestingMode Then
                    SoapSession.RouteToTestingServer()
                End If
                SoapSession.SetRoutingServer(False, _comodMain.gsApiServer)
                _comodMain.BridaToAPIv2_0 = SoapSession
                ' The list call receives Nothing as its first argument and asks only for the named
                ' fields; the global session is set to SoapSession only around this call.
                If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.List(Nothing, New List(Of String), (New String() {"SiteName", "ParentSiteCode", "Mongo_Id", "RegEnterprise"}).ToList(), SiteList, False, False) Then
                    _comodMain.BridaToAPIv2_0 = SaveCore
                    ' String.CompareTo is culture-sensitive, so the order follows the current
                    ' culture rather than raw character codes.
                    SiteList.Sort(Function(x, y) x.RegLine1.CompareTo(y.RegLine1))
                    For Ctr = 0 To SiteList.Count - 1
                        If SiteList(Ctr).RegLine1.Trim <> "" Then
                            Mydatarowlocsoft = MyDataTable.NewRow
                            ' The row is added before its fields are filled; the values still land
                            ' in the table because the added row is the same object being filled.
                            MyDataTable.Rows.Add(Mydatarowlocsoft)
                            Mydatarowlocsoft("Mongo_Id") = SiteList(Ctr).Mongo_Id
                            ' Example: RegLine1 'North', RegLine2 'Depot' and Mongo_Id 'a1' give
                            ' 'North - Depot (a1)'; with RegLine2 blank the result is 'North
                            ' (a1)'. ParentSiteCode and RegEnterprise are requested in the list
                            ' call but left blank here.
                            Mydatarowlocsoft("SiteCode") = SiteList(Ctr).RegLine1 & If(SiteList(Ctr).RegLine2 <> "", " - " & SiteList(Ctr).RegLine2, "") & " (" & SiteList(Ctr).Mongo_Id & ")"
                            Mydatarowlocsoft("ParentSiteCode") = ""
                            Mydatarowlocsoft("RegEnterprise") = ""
                            Mydatarowlocsoft("Status") = ""
                            Mydatarowlocsoft("Result") = ""
                        End If
                    Next
                    ' The global session has already been restored above, so this early return
                    ' leaves it as it was found.
                    Return MyDataTable
                End If
                _comodMain.BridaToAPIv2_0 = SaveCore
                Return MyDataTable
            End Function

            ''' <summary>
            ''' Trims each staff member's site departments and, when TrimQualifications is set,
            ''' their qualification keys, recording the edits in Listing. It also collects
            ''' departments that are not defined in user settings. It needs DefaultUserSettings from
            ''' CleanupUserSettings and returns True once the staff read succeeds, whatever the
            ''' write does.
            ''' </summary>
            Public Function CleanUpStaff() As Boolean
                Dim Controlled = DefaultUserSettings.Departments.ControlledBy
                CleanUpStaff = False
                Dim DoneCount As Integer = 0
                Dim ChangedCount As Integer = 0
                Dim ToDoCount As Integer = 0
                Dim QualChangedCount As Integer = 0
                Dim pDepartments As Core.Departments = Nothing
                Dim Error1 As String = ""
                Dim StaffList As New List(Of String)
                Dim Ctr As Integer
                Dim pCtr As Integer
                Dim jCtr As Integer
                Dim kCtr As Integer
                Dim SiteSettings As Core.SiteInfo
                Dim DeptsByName As Core.APIUnorderedUniqueList(Of String)
                Dim Qualification As Core.APIDictionaryList(Of String, Core.Qualification)
                Dim QualName As String

                ' StaffList holds the site's department names as rebuilt by CleanupUserSettings,
                ' so they are already trimmed; it serves as the reference list for missing
                ' departments.
                For Ctr = 0 To DefaultUserSettings.Departments.Items.Count - 1
                    StaffList.Add(DefaultUserSettings.Departments.Items.Keys(Ctr))
                Next
                If StaffUtilsv2_0.modAPIStaffv2_0.Read(mBridaToAPI, SiteCode, Staff, Listing, pDepartments, Error1, GarviDex, False, False, "", True, True) Then
                    CleanUpStaff = True
                    InitCounts(DoneCount, ChangedCount, ToDoCount, Staff.Items.Count)
                    For pCtr = 0 To Staff.Items.Count - 1
                        DoneCount += 1
                        ' Values are read from Staff, but the edits are stored on Listing at the
                        ' same index, so both lists must come back from the read in the same
                        ' order.
                        SiteSettings = Staff.Items(pCtr).SiteInfo(SiteCode)
                        DeptsByName = New Core.APIUnorderedUniqueList(Of String)
                        For jCtr = 0 To SiteSettings.Departments.Count - 1
                            If SiteSettings.Departments(jCtr) <> SiteSettings.Departments(jCtr).Trim Then
                                ChangedCount += 1
                            End If
                            DeptsByName.Add(SiteSettings.Departments(jCtr).Trim)
                            ' Example: staff code 'E1' with departments ' Bar' and 'Deli', neither
                            ' of them defined, ends with MissingDepts('E1') = 'Bar,Deli'. A later
                            ' call adds to that same entry.
                            If Not StaffList.Contains(SiteSettings.Departments(jCtr).Trim) Then
                                If MissingDepts.ContainsKey(Staff.Items(pCtr).Code) Then
                                    MissingDepts(Staff.Items(pCtr).Code) &= "," & SiteSettings.Departments(jCtr).Trim
                                Else
                                    MissingDepts.Add(Staff.Items(pCtr).Code, SiteSettings.Departments(jCtr).Trim)
                                End If
                            End If
                        Next
                        ' The trimmed list is assigned for every staff member, even when no name
                        ' changed.
                        Listing.Items(pCtr).SiteInfo(SiteCode).Departments = DeptsByName
                        If Actions.Contains(eFixThese.TrimQualifications) Then
                            ' Qualifications are rebuilt under trimmed keys from the Staff side,
                            ' like departments, and the rebuilt set goes onto Listing.
                            Qualification = _comodMain.Clone(Of Core.APIDictionaryList(Of String, Core.Qualification))(SiteSettings.Qualifications)
                            Qualification.Clear()
                            For kCtr = 0 To SiteSettings.Qualifications.Count - 1
                                QualName = SiteSettings.Qualifications.Keys(kCtr)
                                If QualName <> QualName.Trim Then
                                    QualChangedCount += 1
                                End If
                                Qualification(QualName.Trim) = SiteSettings.Qualifications(QualName)
                            Next
                            Listing.Items(pCtr).SiteInfo(SiteCode).Qualifications = Qualification
                        End If
                        ' Both progress events are raised once per staff member with running
                        ' totals; QualChangedCount stays zero when TrimQualifications is not
                        ' selected.
                        RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Staff, cConst.enFiles.Depts, Now, Now, DoneCount, ToDoCount, ChangedCount)
                        RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Staff, cConst.enFiles.Qualifications, Now, Now, DoneCount, ToDoCount, QualChangedCount)
                    Next
                    ' A single write covers all staff and happens when any department or
                    ' qualification name was trimmed.
                    If ChangedCount > 0 Or QualChangedCount > 0 Then
                        If Not CheckOnly Then StaffUtilsv2_0.modAPIStaffv2_0.Write(mBridaToAPI, SiteCode, Staff, Listing, Error1)
                    End If
                    ' DeptCheck fires after the write decision whether or not anything changed,
                    ' and it carries the accumulated map.
                    RaiseEvent DeptCheck(SiteCode, MissingDepts, Staff)
                End If
            End Function

            ''' <summary>
            ''' Only one object is handled per call, and a roster takes precedence over a timesheet.
            ''' Splits are trimmed in place on the passed object. The result is True when any
            ''' published department or split Department or Role changed, and callers write the
            ''' object back only in that case.
            ''' </summary>
            Public Function FixRosterObject(ByRef ChangeRoster As Core.Roster, ByRef ChangeTimeSheet As Core.Timesheet, ByRef ChangeCount As Integer) As Boolean
                Dim DeptID As Integer
                Dim RosterDayIndex As Integer
                Dim RosterShiftIndex As Integer
                Dim RosterSplitOffset As Integer
                Dim RosterDate As Date
                Dim TimesheetDayIndex As Integer
                Dim TimesheetShiftIndex As Integer
                Dim TimesheetSplitOffset As Integer
                Dim TimesheetDate As Date

                FixRosterObject = False

                ' Published department names are trimmed in place and set the result, but they
                ' never add to ChangeCount; only split changes are counted.
                If ChangeRoster IsNot Nothing Then
                    With ChangeRoster
                        For DeptID = 0 To .PublishedDepts.Count - 1
                            If .PublishedDepts(DeptID) <> .PublishedDepts(DeptID).Trim Then
                                .PublishedDepts(DeptID) = .PublishedDepts(DeptID).Trim
                                FixRosterObject = True
                            End If
                        Next
                        ' Days are walked by key position, and each split's Department and Role
                        ' are checked separately.
                        For RosterDayIndex = 0 To .Days.Count - 1
                            RosterDate = .Days.Keys(RosterDayIndex)
                            With .Days(RosterDate)
                                For RosterShiftIndex = 0 To .Shifts.Count - 1
                                    With .Shifts(RosterShiftIndex)
                                        For RosterSplitOffset = 0 To .Splits.Count - 1
                                            If .Splits(RosterSplitOffset).Department <> .Splits(RosterSplitOffset).Department.Trim Then
                                                .Splits(RosterSplitOffset).Department = .Splits(RosterSplitOffset).Department.Trim
                                                ChangeCount += 1
                                                FixRosterObject = True
                                            End If
                                            If .Splits(RosterSplitOffset).Role <> .Splits(RosterSplitOffset).Role.Trim Then
                                                .Splits(RosterSplitOffset).Role = .Splits(RosterSplitOffset).Role.Trim
                                                ' A role change adds to ChangeCount only while the
                                                ' result is still False, so a split whose department
                                                ' was just trimmed counts once rather than twice.
                                                ' Once any earlier change in the object has set the
                                                ' result, later role-only changes add nothing.
                                                If Not FixRosterObject Then
                                                    ChangeCount += 1
                                                End If
                                                FixRosterObject = True
                                            End If
                                        Next
                                    End With
                                Next
                            End With
                        Next
                    End With
                ElseIf ChangeTimeSheet IsNot Nothing Then
                    ' Timesheets have no published department list, so only their splits are
                    ' checked, using the same rules as roster splits.
                    With ChangeTimeSheet
                        For TimesheetDayIndex = 0 To .Days.Count - 1
                            TimesheetDate = .Days.Keys(TimesheetDayIndex)
                            With .Days(TimesheetDate)
                                For TimesheetShiftIndex = 0 To .Shifts.Count - 1
                                    With .Shifts(TimesheetShiftIndex)
                                        For TimesheetSplitOffset = 0 To .Splits.Count - 1
                                            If .Splits(TimesheetSplitOffset).Department <> .Splits(TimesheetSplitOffset).Department.Trim Then
                                                .Splits(TimesheetSplitOffset).Department = .Splits(TimesheetSplitOffset).Department.Trim
                                                FixRosterObject = True
                                                ChangeCount += 1
                                            End If
                                            If .Splits(TimesheetSplitOffset).Role <> .Splits(TimesheetSplitOffset).Role.Trim Then
                                                .Splits(TimesheetSplitOffset).Role = .Splits(TimesheetSplitOffset).Role.Trim
                                                If Not FixRosterObject Then
                                                    ChangeCount += 1
                                                End If
                                                FixRosterObject = True
                                            End If
                                        Next
                                    End With
                                Next
                            End With
                        Next
                    End With
                End If
            End Function

            ''' <summary>
            ''' Trims split departments and roles in templates and rosters when TrimRosters is set,
            ''' and in original and payroll timesheets when TrimTimeSheets is set, writing each
            ''' changed object back unless CheckOnly. It needs DefaultUserSettings from
            ''' CleanupUserSettings; the staff listing is read here if CleanUpStaff has not filled
            ''' it.
            ''' </summary>
            Public Sub CleanupRostersAndTimesheets()
                Dim OrigRoster As Core.Roster = Nothing
                Dim EditRoster As Core.Roster = Nothing
                Dim OrigTimesheet As Core.Timesheet = Nothing
                Dim EditTimesheet As Core.Timesheet = Nothing
                Dim Controlled = DefaultUserSettings.Departments.ControlledBy
                Dim ListData As Core.Lists = Nothing
                Dim TemplateCount As Integer = 0
                Dim RosterCount As Integer = 0
                Dim TSCount As Integer = 0
                Dim PayChangeCount As Integer = 0
                Dim pDepartments As Core.Departments = Nothing
                Dim ErrorStr As String = ""
                Dim pThis As Date
                Dim pThat As Date
                Dim pNow As Date
                Dim Templates As List(Of Core.TemplateListItem)
                Dim Rosters As List(Of Core.RosterListItem)
                Dim Timesheets As List(Of Core.TimesheetListItem)
                Dim Template As String
                Dim TempCtr As Integer
                Dim RosCtr As Integer
                Dim TSCtr As Integer
                Dim PayCtr As Integer
                Dim CopyCore As Core
                Dim SaveCore As Core

                ' Listing is Nothing when CleanUpStaff did not run or its read failed; this read
                ' fills Staff and Listing for the roster calls.
                If Listing Is Nothing Then
                    StaffUtilsv2_0.modAPIStaffv2_0.Read(mBridaToAPI, SiteCode, Staff, Listing, pDepartments, ErrorStr, GarviDex, False, False, "", True, True)
                End If
                ' This call supplies the templates, rosters, timesheets and paysheets that the
                ' loops walk; if it fails, no object is touched.
                If ListUtilsv2_0.modAPIListv2_0.Get(mBridaToAPI, SiteCode, True, True, True, True, True, ListData, ErrorStr) Then
                    pNow = Now
                    pThis = pNow.Date
                    ' Templates are read over a window starting today: 7 days inclusive, or 14
                    ' when the site rosters fortnightly. Example: today the 10th gives the 10th to
                    ' the 16th, or the 10th to the 23rd.
                    pThat = pThis.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))

                    If Actions.Contains(eFixThese.TrimRosters) Then
                        Templates = ListData.Templates
                        For TempCtr = 0 To Templates.Count - 1
                            Template = Templates(TempCtr).TemplateName
                            ' OrigRoster and EditRoster are shared by every template and roster;
                            ' each read fills them again before FixRosterObject edits EditRoster.
                            If RosterUtilsv2_0._Template.modAPITemplate.Read(mBridaToAPI, SiteCode, pThis, pThat, Template, GarviDex, DefaultUserSettings, Listing, PayGroup, PubHols, LocHols, OrigRoster, EditRoster, ErrorStr, True) Then
                                If FixRosterObject(EditRoster, Nothing, 0) Then
                                    TemplateCount += 1
                                    If Not CheckOnly Then RosterUtilsv2_0._Template.modAPITemplate.Write(mBridaToAPI, GarviDex, DefaultUserSettings, Listing, PayGroup, "Cleanup", SiteCode, Template, OrigRoster, EditRoster, ErrorStr)
                                End If
                                ' Progress uses zero-based positions, so with 5 templates the last
                                ' call reports 4 of 4. A failed read skips the progress call for
                                ' that item.
                                RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Rosters, cConst.enFiles.Templates, Now, Now, TempCtr, Templates.Count - 1, TemplateCount)
                            End If
                        Next

                        Rosters = ListData.Rosters
                        For RosCtr = 0 To Rosters.Count - 1
                            ' Each roster is read over its own list entry's start and end dates,
                            ' replacing the template window.
                            pThis = Rosters(RosCtr).StartDate
                            pThat = Rosters(RosCtr).EndDate
                            If RosterUtilsv2_0.modAPIRosterv2_0.Read(mBridaToAPI, SiteCode, pThis, pThat, GarviDex, DefaultUserSettings, Listing, PayGroup, PubHols, LocHols, OrigRoster, EditRoster, ErrorStr, False) Then
                                If FixRosterObject(EditRoster, Nothing, 0) Then
                                    RosterCount += 1
                                    If Not CheckOnly Then RosterUtilsv2_0.modAPIRosterv2_0.Write(mBridaToAPI, GarviDex, DefaultUserSettings, Listing, PayGroup, "Cleanup", SiteCode, pThis, OrigRoster, EditRoster, ErrorStr)
                                End If
                                RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Rosters, cConst.enFiles.Rosters, Now, Now, RosCtr, Rosters.Count - 1, RosterCount)
                            End If
                        Next
                    End If

                    If Actions.Contains(eFixThese.TrimTimeSheets) Then
                        Timesheets = ListData.Timesheets
                        For TSCtr = 0 To Timesheets.Count - 1
                            pThis = Timesheets(TSCtr).StartDate
                            pThat = Timesheets(TSCtr).EndDate
                            ' Original timesheets are read through the site's session; the
                            ' paysheets below use the PAYROLL type and a different session.
                            If TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(mBridaToAPI, SiteCode, Core.TimesheetType.ORIGINAL, pThis, pThat, OrigTimesheet, EditTimesheet, ErrorStr) Then
                                If FixRosterObject(Nothing, EditTimesheet, 0) Then
                                    TSCount += 1
                                    If Not CheckOnly Then TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(mBridaToAPI, GarviDex, SiteCode, Core.TimesheetType.ORIGINAL, pThis, OrigTimesheet, EditTimesheet, ErrorStr)
                                End If
                                RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Timesheets, cConst.enFiles.Timesheets, Now, Now, TSCtr, Timesheets.Count - 1, TSCount)
                            End If
                        Next

                        Timesheets = ListData.Paysheets
                        ' Paysheets use a separate session built from the application credentials,
                        ' not the site's key. That session is both passed to the calls and set as
                        ' the global session for the loop.
                        CopyCore = New Core(False, _comodFiles.AppCredentials.APIKey, _comodFiles.AppCredentials.APISecret, 0, Cloud.Session.modSession.DisableChangesToDataOnServer, "")
                        If _comodMain.gbTestingMode Then
                            CopyCore.RouteToTestingServer()
                        End If
                        CopyCore.SetRoutingServer(False, _comodMain.gsApiServer)
                        SaveCore = _comodMain.BridaToAPIv2_0
                        _comodMain.BridaToAPIv2_0 = CopyCore
                        ' Finally puts the previous global session back even if a read or write
                        ' throws, so later steps and callers see the session they had before.
                        Try
                            For PayCtr = 0 To Timesheets.Count - 1
                                pThis = Timesheets(PayCtr).StartDate
                                pThat = Timesheets(PayCtr).EndDate
                                If TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(CopyCore, SiteCode, Core.TimesheetType.PAYROLL, pThis, pThat, OrigTimesheet, EditTimesheet, ErrorStr) Then
                                    If FixRosterObject(Nothing, EditTimesheet, 0) Then
                                        PayChangeCount += 1
                                        If Not CheckOnly Then TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(CopyCore, GarviDex, SiteCode, Core.TimesheetType.PAYROLL, pThis, OrigTimesheet, EditTimesheet, ErrorStr)
                                    End If
                                    RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Timesheets, cConst.enFiles.Paysheets, Now, Now, PayCtr, Timesheets.Count - 1, PayChangeCount)
                                End If
                            Next
                        Finally
                            _comodMain.BridaToAPIv2_0 = SaveCore
                        End Try
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Trims Department and ClockedIntoRole on every clock time, week by week, from the
            ''' first timesheet date to a week past today. It runs only when TrimClocktimes is
            ''' selected and the site prompts for a department or a role at clock-on. It needs
            ''' UserSettings from CleanupUserSettings and always returns True.
            ''' </summary>
            Public Function CleanupClockTimes() As Boolean
                Dim OrigClockTimes As Core.ClockTimes = Nothing
                Dim EditClockTimes As Core.ClockTimes = Nothing
                Dim Weeks As New List(Of Date)
                Dim StartDate As Date
                Dim EndDate As Date
                Dim pDate As Date
                Dim ChangeCount As Integer
                Dim WeekCount As Integer
                Dim Done As Integer
                Dim Fixed As Boolean
                Dim ErrorStr As String
                Dim DayDate As Date
                Dim WeekCtr As Integer
                Dim DayCtr As Integer
                Dim EntryCtr As Integer
                Dim TimeCtr As Integer

                If Actions.Contains(eFixThese.TrimClocktimes) Then
                    pDate = UserSettings.StartDateOfFirstTS
                    ' Example: a first timesheet date of the 1st with now the 20th gives weeks
                    ' starting on the 1st, 8th, 15th and 22nd; the 29th is past the 27th and ends
                    ' the list.
                    While pDate <= Now.AddDays(7)
                        Weeks.Add(pDate)
                        pDate = pDate.AddDays(7)
                    End While
                    ChangeCount = 0
                    WeekCount = Weeks.Count
                    Done = 0
                    If UserSettings.PromptDeptAtClockon OrElse UserSettings.PromptRoleAtClockon Then
                        For WeekCtr = 0 To Weeks.Count - 1
                            StartDate = Weeks(WeekCtr)
                            ' Each week spans its start day and the six days after it.
                            EndDate = StartDate.AddDays(6)
                            Fixed = False
                            ErrorStr = ""
                            If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(mBridaToAPI, SiteCode, StartDate, EndDate, OrigClockTimes, EditClockTimes, ErrorStr) Then
                                ' Done counts only weeks read successfully, so it can fall short
                                ' of WeekCount when reads fail.
                                Done += 1
                                For DayCtr = 0 To EditClockTimes.Days.Count - 1
                                    DayDate = EditClockTimes.Days.Keys(DayCtr)
                                    For EntryCtr = 0 To EditClockTimes.Days(DayDate).Entries.Count - 1
                                        For TimeCtr = 0 To EditClockTimes.Days(DayDate).Entries(EntryCtr).Times.Count - 1
                                            ' If either field is padded, both are reassigned
                                            ' trimmed; trimming a value that is already trimmed
                                            ' leaves it unchanged.
                                            If EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).Department <> EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).Department.Trim OrElse EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).ClockedIntoRole <> EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).ClockedIntoRole.Trim Then
                                                EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).Department = EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).Department.Trim
                                                EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).ClockedIntoRole = EditClockTimes.Days(DayDate).Entries(EntryCtr).Times(TimeCtr).ClockedIntoRole.Trim
                                                Fixed = True
                                            End If
                                        Next
                                    Next
                                Next
                                ' Each week is written at most once, however many entries changed.
                                ' Progress is raised only for weeks that changed.
                                If Fixed Then
                                    ChangeCount += 1
                                    If Not CheckOnly Then ClockTimeUtilsv2_0.modAPIClockTimev2_0.Write(mBridaToAPI, SiteCode, StartDate, False, OrigClockTimes, EditClockTimes, ErrorStr)
                                    RaiseEvent UpdateInfo(SiteCode, cConst.enFiles.Clocktimes, cConst.enFiles.Clocktimes, Now, Now, Done, WeekCount, ChangeCount)
                                End If
                            End If
                        Next
                    End If
                End If
                Return True
            End Function

            ''' <summary>
            ''' Runs every step in dependency order: user settings fill the settings that later
            ''' steps read, and the staff step fills the listing that the roster step reuses. Any
            ''' exception stops the remaining steps and makes the result False; a step that fails
            ''' without throwing does not change the result.
            ''' </summary>
            Public Function DoCleanup() As Boolean
                DoCleanup = True
                Dim sw As New Stopwatch
                sw.Start()
                Try
                    CleanupUserSettings()
                    CleanUpStaff()
                    CleanupRostersAndTimesheets()
                    CleanupClockTimes()
                    checkPaygroups()
                Catch ex As Exception
                    DoCleanup = False
                End Try
                sw.Stop()
            End Function

            ''' <summary>
            ''' Display names for the progress areas listed in enFiles.
            ''' </summary>
            Public Class cConst
                ''' <summary>
                ''' Splits the fixed comma list and indexes it by the enum value, so the list order
                ''' must match enFiles. Example: Paysheets = 7 gives 'Paysheets', and MissingDepts =
                ''' 12 gives 'Missing Departments'.
                ''' </summary>
                Public Shared Function NameStr(ByVal Item As enFiles) As String
                    Return "Departments,Roles,Timesheet Roles,Qualifications,Staff,Rosters,Timesheets,Paysheets,User Settings,Pay Details,Templates,Clock Times,Missing Departments".Split(","c).ToList()(Item)
                End Function

                ''' <summary>
                ''' Values are explicit and contiguous from 0 because NameStr uses them as list
                ''' positions.
                ''' </summary>
                Public Enum enFiles
                    Depts = 0
                    Roles = 1
                    TSRoles = 2
                    Qualifications = 3
                    Staff = 4
                    Rosters = 5
                    Timesheets = 6
                    Paysheets = 7
                    UserSettings = 8
                    PayDetails = 9
                    Templates = 10
                    Clocktimes = 11
                    MissingDepts = 12
                End Enum
            End Class
        End Class
    End Module
End Namespace
