' Saves, loads and removes a single staff-to-site link row in the CloudStaffSiteLink table by
' building SQL text from this object's properties, escaping each value with Utils.EscapeSql and
' quoting it with Squote. DoAddUpdate checks whether a matching row exists and sends control to
' DoUpdate or DoAdd. Those two, like DoDelete, do nothing while DisableChangesToDataOnServer is
' set, and otherwise run their statement through Run_SportalSqlCmd. After an add or update, the
' object itself is handed to StaffLinkMirror.MirrorSiteStaffLink. DoRead copies the first row
' matching a LinkedSiteCode and StaffCodeForSite pair into the properties, and
' DoReadLinkedSiteCode returns only that row's LinkedSiteCode.
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports MemCompressor
Imports WelroDex.Cloud.Session
Imports Renci.SshNet
Imports BridaToStaffLinkSync


Namespace WelroDex
Partial Public Class cls_SiteStaffLink

    ''' <summary>
    ''' Runs an existence query built from two resource texts plus StaffSiteLinkID and StaffID. Any
    ''' returned row means the record is updated, and zero rows means it is inserted. Either branch
    ''' can still write nothing when DisableChangesToDataOnServer is set.
    ''' </summary>
    Public Sub DoAddUpdate()
        Dim SqlStmt As String = ""
        Dim u As New Utils

        If Get_SportalTable(SqlStmt & StringResources2.StringTable.GetMessageText(1000612) &
                            StringResources2.StringTable.GetMessageText(1000730) & u.Squote(CStr(StaffSiteLinkID)) &
                            StringResources2.StringTable.GetMessageText(1000784) & u.Squote(u.EscapeSql(StaffID))).Rows.Count <> 0 Then
            Call DoUpdate()
        Else

            Call DoAdd()

        End If

    End Sub
    Public Sub DoUpdate()

        ' Leaving here also skips the mirror call below, so the server table and the mirror stay
        ' in step.
        If DisableChangesToDataOnServer Then
            Exit Sub
        End If

        Dim SqlStmt As String = ""
        Dim u As New Utils


        ' Only the columns listed here are rewritten, so DisplayName, Department and the other
        ' insert-only columns keep their stored values. The row is found by LinkedSiteCode and
        ' StaffCodeForSite, which are also in the SET list with the same values, so the key never
        ' changes. Most values call Trim directly, so those properties must not be Nothing here,
        ' whereas DoAdd passes every value through CheckNull first.
        SqlStmt = SqlStmt & " Update [CloudStaffSiteLink] " &
                    " Set AllowAvailability = " & u.Squote(u.EscapeSql(AllowAvailability.ToString())) &
                    " ,AllowLeaveBooking = " & u.Squote(u.EscapeSql(AllowLeaveBooking.Trim)) &
                    " ,AllowRosterViewAll = " & u.Squote(u.EscapeSql(AllowRosterViewAll.Trim)) &
                    " ,AllowRostervIewSingle = " & u.Squote(u.EscapeSql(AllowRosterViewSingle)) &
                    " ,AllowViewSales = " & u.Squote(u.EscapeSql(AllowViewSales.Trim)) &
                    " ,CanApproveLeave = " & u.Squote(u.EscapeSql(CanApproveLeave.Trim)) &
                    " ,InvalidEmail = " & u.Squote(u.EscapeSql(InvalidEmail.Trim)) &
                    " ,IsAdmin = " & u.Squote(u.EscapeSql(IsAdmin.Trim)) &
                    " ,IsEnabled = " & u.Squote(u.EscapeSql(IsEnabled.Trim)) &
                    " ,IsStaff = " & u.Squote(u.EscapeSql(IsStaff.Trim)) &
                    " ,StaffID = " & u.Squote(u.EscapeSql(StaffID.ToString)) &
                    " ,LinkedSiteCode = " & u.Squote(u.EscapeSql(LinkedSiteCode.Trim)) &
                    " ,MainSitecode = " & u.Squote(u.EscapeSql(MainSiteCode.Trim)) &
                    " ,NonPayRollStaff = " & u.Squote(u.EscapeSql(NonPayRollStaff.Trim)) &
                    " ,PayGroup = " & u.Squote(u.EscapeSql(PayGroup.Trim)) &
                    " ,RecordStatus = " & u.Squote(u.EscapeSql(RecordStatus.Trim)) &
                    " ,StaffCodeForSite = " & u.Squote(u.EscapeSql(StaffCodeForSite.Trim)) &
                    " ,StaffEmailForSite = " & u.Squote(u.EscapeSql(StaffEmailForSite.Trim)) &
                    " ,StaffFIrstNameForSite = " & u.Squote(u.EscapeSql(StaffFirstNameForSite)) &
                    " ,StaffSurnameForSite = " & u.Squote(u.EscapeSql(StaffSurnameForSite.Trim)) &
                    " ,StaffTerminated = " & u.Squote(u.EscapeSql(StaffTerminated.Trim)) &
                    " ,WhenChanged = " & u.Squote(u.EscapeSql(WhenChanged)) &
                    " ,WhoChanged = " & u.Squote(u.EscapeSql(WhoChanged)) &
                    "  where LinkedSiteCode  = " & u.Squote(u.EscapeSql(LinkedSiteCode.Trim)) &
                    " and StaffCodeForSite = " & u.Squote(u.EscapeSql(StaffCodeForSite.Trim))

        ' Mirroring happens only after the update call has returned, so it sees the same property
        ' values that were just written.
        Run_SportalSqlCmd(SqlStmt)
        StaffLinkMirror.MirrorSiteStaffLink(Me, "")


    End Sub

    ''' <summary>
    ''' Turns Nothing into an empty string and returns any other value unchanged. For example,
    ''' CheckNull(Nothing) gives "", while CheckNull(" A ") gives " A " with no trimming. DoAdd uses
    ''' it so that an unset property becomes an empty value instead of Nothing.
    ''' </summary>
    Public Function CheckNull(Item As String) As String
        If String.IsNullOrEmpty(Item) Then
            Return ""
        Else
            Return Item
        End If
    End Function
    Public Sub DoAdd()

        If DisableChangesToDataOnServer Then
            Exit Sub
        End If

        Dim SqlStmt As String = ""
        Dim u As New Utils
        ' The column list and the values list are matched by position. A column added, removed or
        ' reordered in one list must be changed at the same place in the other, or values shift
        ' into the wrong columns. Values are not trimmed here, unlike in DoUpdate.
        SqlStmt = SqlStmt & " insert into [CloudStaffSiteLink] " &
                    "(StaffID" &
                    ",MainSiteCode" &
                    ",LinkedSiteCode" &
                    ",StaffCodeForSite" &
                    ",IsStaff" &
                    ",NonPayRollStaff" &
                    ",IsAdmin" &
                    ",IsEnabled" &
                    ",ExternalPayrollCode" &
                    ",Startdate" &
                    ",StaffEmailForSite" &
                    ",StaffFirstNameForSite" &
                    ",StaffSurnameForSite " &
                    ",DisplayName" &
                    ",StaffDOBforSite" &
                    ",EmployeePhNumber" &
                    ",EmployeeMobileNumber" &
                    ",PayGroup" &
                    ",Department" &
                    ",AllowRostervIewSingle" &
                    ",AllowRosterViewAll" &
                    ",AllowLeaveBooking" &
                    ",AllowAvailability" &
                    ",AllowStaffNotesToEmployer" &
                    ",AllowViewSales" &
                    ",AllowMobileClockin" &
                    ",MobileClockinWithApp" &
                    ",CanApproveLeave" &
                    ",StaffTerminated" &
                    ",TerminationDate" &
                    ",InvalidEmail" &
                    ",DoNotShowOnPrintedRoster" &
                    ",WhoCreated" &
                    ",WhenCreated" &
                    ",WhoChanged" &
                    ",WhenChanged" &
                    ",RecordStatus" &
                    ",LengthofWorkDayForLeave" &
                    ",SiteContractAdmin" &
                    ",RawStaffCodeForSite" &
                    ",NFUserNumber" &
                    ")  values (" & u.Squote(u.EscapeSql(StaffID.ToString)) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(MainSiteCode))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(LinkedSiteCode))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffCodeForSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(IsStaff))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(NonPayRollStaff))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(IsAdmin))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(IsEnabled))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(ExternalPayrollCode))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(Startdate))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffEmailForSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffFirstNameForSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffSurnameForSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(DisplayName))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffDOBforSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(EmployeePhNumber))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(EmployeeMobileNumber))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(PayGroup))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(Department))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowRosterViewSingle))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowRosterViewAll))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowLeaveBooking))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowAvailability))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowStaffNotesToEmployer))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowViewSales))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(AllowMobileClockin))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(MobileClockinWithApp))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(CanApproveLeave))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(StaffTerminated))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(TerminationDate))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(InvalidEmail))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(DoNotShowOnPrintedRoster))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(WhoCreated))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(WhenCreated))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(WhoChanged))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(WhenChanged))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(RecordStatus))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull((LengthofWorkDayForLeave)))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(SiteContractAdmin))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(RawStaffCodeForSite))) &
                    ", " & u.Squote(u.EscapeSql(CheckNull(NFUserNumber))) &
                    ")"

        ' Mirrors the inserted record in the same way that DoUpdate mirrors an updated one.
        Run_SportalSqlCmd(SqlStmt)
        StaffLinkMirror.MirrorSiteStaffLink(Me, "")
    End Sub

    ''' <summary>
    ''' Removes the row by the two parameters, not by this object's properties, because inside this
    ''' method the parameters hide the properties of the same name. No mirror call follows the
    ''' delete, and the values are escaped but not trimmed.
    ''' </summary>
    Public Sub DoDelete(LinkedSiteCode As String, StaffCodeForSite As String)
        If DisableChangesToDataOnServer Then
            Exit Sub
        End If

        Dim SqlStmt As String
        SqlStmt = ""
        Dim u As New Utils

        SqlStmt = SqlStmt & "delete from [CloudStaffSiteLink]"

        SqlStmt = SqlStmt & " where LinkedSiteCode = " & u.Squote(u.EscapeSql(LinkedSiteCode))

        SqlStmt = SqlStmt & " and StaffCodeForSite = " & u.Squote(u.EscapeSql(StaffCodeForSite))

        Run_SportalSqlCmd(SqlStmt)


    End Sub
    ''' <summary>
    ''' Fills this object from the first row matching the two keys and returns True. It returns
    ''' False when the table is Nothing, when no row matches, or when any exception is raised,
    ''' because the exception is caught and discarded.
    ''' </summary>
    Public Function DoRead(LinkedSiteCode As String, StaffCodeForSite As String) As Boolean
        Dim SqlStmt As String = ""
        Dim u As New Utils

        SqlStmt = SqlStmt & StringResources2.StringTable.GetMessageText(1000612)

        ' The resource text is joined directly to "where" with no space added, so that text must
        ' end in whitespace for the statement to parse.
        SqlStmt = SqlStmt & "where LinkedSiteCode = " & u.Squote(u.EscapeSql(LinkedSiteCode))

        SqlStmt = SqlStmt & " and StaffCodeForSite = " & u.Squote(u.EscapeSql(StaffCodeForSite))


        Try
            Dim dt As DataTable
            dt = Get_SportalTable(SqlStmt)
            If dt Is Nothing Then
            Else
                If (dt.Rows.Count > 0) Then

                    ' Only row 0 is used. ToString turns a DBNull column into an empty string, so
                    ' these plain assignments never fail on nulls.
                    StaffID = (dt.Rows(0).Item("StaffID")).ToString
                    MainSiteCode = (dt.Rows(0).Item("MainSiteCode")).ToString
                    ' Me is needed here because the parameters hide the properties with the same
                    ' names.
                    Me.LinkedSiteCode = (dt.Rows(0).Item("LinkedSiteCode")).ToString
                    Me.StaffCodeForSite = (dt.Rows(0).Item("StaffCodeForSite")).ToString
                    IsStaff = (dt.Rows(0).Item("IsStaff")).ToString
                    NonPayRollStaff = (dt.Rows(0).Item("NonPayRollStaff")).ToString
                    IsAdmin = (dt.Rows(0).Item("IsAdmin")).ToString
                    IsEnabled = (dt.Rows(0).Item("IsEnabled")).ToString
                    ExternalPayrollCode = (dt.Rows(0).Item("ExternalPayrollCode")).ToString
                    ' CStr would throw on DBNull, so date-like columns are guarded. A null column
                    ' leaves the property holding whatever value it had before, not an empty
                    ' string.
                    If Not (dt.Rows(0).IsNull("Startdate")) Then
                        Startdate = CStr(dt.Rows(0).Item("Startdate"))
                    End If
                    StaffEmailForSite = (dt.Rows(0).Item("StaffEmailForSite")).ToString
                    StaffFirstNameForSite = (dt.Rows(0).Item("StaffFirstNameForSite")).ToString
                    StaffSurnameForSite = (dt.Rows(0).Item("StaffSurnameForSite")).ToString
                    DisplayName = (dt.Rows(0).Item("DisplayName")).ToString
                    If Not (dt.Rows(0).IsNull("StaffDOBforSite")) Then
                        StaffDOBforSite = CStr(dt.Rows(0).Item("StaffDOBforSite"))
                    End If
                    EmployeePhNumber = (dt.Rows(0).Item("EmployeePhNumber")).ToString
                    EmployeeMobileNumber = (dt.Rows(0).Item("EmployeeMobileNumber")).ToString
                    PayGroup = (dt.Rows(0).Item("PayGroup")).ToString
                    Department = (dt.Rows(0).Item("Department")).ToString
                    AllowRosterViewSingle = (dt.Rows(0).Item("AllowRosterViewSingle")).ToString
                    AllowRosterViewAll = (dt.Rows(0).Item("AllowRosterViewAll")).ToString
                    AllowLeaveBooking = (dt.Rows(0).Item("AllowLeaveBooking")).ToString
                    AllowAvailability = (dt.Rows(0).Item("AllowAvailability")).ToString
                    AllowStaffNotesToEmployer = (dt.Rows(0).Item("AllowStaffNotesToEmployer")).ToString
                    AllowViewSales = (dt.Rows(0).Item("AllowViewSales")).ToString
                    AllowMobileClockin = (dt.Rows(0).Item("AllowMobileClockin")).ToString
                    MobileClockinWithApp = (dt.Rows(0).Item("MobileClockinWithApp")).ToString
                    CanApproveLeave = (dt.Rows(0).Item("CanApproveLeave")).ToString
                    StaffTerminated = (dt.Rows(0).Item("StaffTerminated")).ToString
                    ' A null TerminationDate likewise leaves the previous property value in place.
                    If (dt.Rows(0).IsNull("TerminationDate")) Then
                    Else
                        ' Assigned without ToString, so the value relies on VB's implicit
                        ' conversion to the property's type.
                        TerminationDate = (dt.Rows(0).Item("TerminationDate"))
                    End If

                    InvalidEmail = (dt.Rows(0).Item("InvalidEmail")).ToString
                    DoNotShowOnPrintedRoster = (dt.Rows(0).Item("DoNotShowOnPrintedRoster")).ToString
                    WhoCreated = (dt.Rows(0).Item("WhoCreated")).ToString
                    If Not (dt.Rows(0).IsNull("WhenCreated")) Then
                        WhenCreated = CStr(dt.Rows(0).Item("WhenCreated"))
                    End If
                    WhoChanged = dt.Rows(0).Item("WhoChanged").ToString
                    If Not (dt.Rows(0).IsNull("WhenChanged")) Then
                        WhenChanged = CStr(dt.Rows(0).Item("WhenChanged"))
                    End If
                    RecordStatus = (dt.Rows(0).Item("RecordStatus")).ToString
                    LengthofWorkDayForLeave = (dt.Rows(0).Item("LengthofWorkDayForLeave")).ToString
                    SiteContractAdmin = (dt.Rows(0).Item("SiteContractAdmin")).ToString
                    RawStaffCodeForSite = (dt.Rows(0).Item("RawStaffCodeForSite")).ToString
                    NFUserNumber = (dt.Rows(0).Item("NFUserNumber")).ToString

                    ' If an exception is raised partway through the assignments above, the
                    ' properties already set keep their new values and the method still returns
                    ' False.
                    Return (True)
                End If
            End If
        Catch ex As Exception

        End Try


        Return False

    End Function


    ''' <summary>
    ''' Runs the same keyed query as DoRead but changes no properties and returns the stored
    ''' LinkedSiteCode of a matching row. A non-empty result therefore means a matching row exists,
    ''' and "" means none was found or the query failed.
    ''' </summary>
    Public Function DoReadLinkedSiteCode(LinkedSiteCode As String, StaffCodeForSite As String) As String

        Dim SqlStmt As String = ""
        Dim u As New Utils
        Dim SiteID As String = ""

        SqlStmt = SqlStmt & StringResources2.StringTable.GetMessageText(1000612)

        SqlStmt = SqlStmt & "where LinkedSiteCode = " & u.Squote(u.EscapeSql(LinkedSiteCode))

        SqlStmt = SqlStmt & " and StaffCodeForSite = " & u.Squote(u.EscapeSql(StaffCodeForSite))


        Try
            Dim dt As DataTable
            dt = Get_SportalTable(SqlStmt)
            If dt Is Nothing Then
            Else
                If (dt.Rows.Count > 0) Then

                    Dim r As DataRow
                    ' Takes the first row whose LinkedSiteCode value is not Nothing and stops
                    ' there, so any later matching rows are ignored.
                    For Each r In dt.Rows

                        If (r("LinkedSiteCode") Is Nothing) Then
                            Continue For
                        End If

                        SiteID = CStr(r("LinkedSiteCode"))
                        Exit For
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        ' Still "" when the table is Nothing, when it has no rows, or when an exception was caught
        ' above.
        Return (SiteID)

    End Function


End Class
End Namespace
