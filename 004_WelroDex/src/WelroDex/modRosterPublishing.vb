Imports System.Reflection
Imports RosterComparisons
Imports RemoteRequests

Namespace WelroDex
Public Module modRosterPublishing
    ''' <summary>The portal table that holds a site's publishing options (CustomerSitesList, as cls_v2_WlCustomerSitesList).</summary>
    Private Const SportalSiteExcludedSiteCode As String = "CustomerSitesList"
    ''' <summary>HasObject of a notification that carries no object.</summary>
    Private Const WINFALSE As String = "N"
    ' The language-table texts of the publish notification are hidden (the
    ' hidden-string layer): they stay empty.
    Private ReadOnly LANG0050 As String = String.Empty
    Private ReadOnly LANG0061 As String = String.Empty
    Private ReadOnly LANG0062 As String = String.Empty
    Private ReadOnly LANG0068 As String = String.Empty
    Private ReadOnly LANG0069 As String = String.Empty
    Private ReadOnly LANG0070 As String = String.Empty
    Private ReadOnly LANG0082 As String = String.Empty
    Private ReadOnly LANG0083 As String = String.Empty

    ''' <summary>This machine and the user signed in, for error reports.</summary>
    Private ReadOnly Property MachineAndUser As String
        Get
            ' Gives the computer name, a backslash, then the session user name, and is used as the
            ' second argument of every error email sent from this module.
            Return My.Computer.Name & "\" & Cloud.Session.modSession.Username
        End Get
    End Property

    ''' <summary>The sender of error reports, as the other reports of the program use it.</summary>
    Private NotInheritable Class Emails
        Public Shared ReadOnly Property SupportEmailAddress As String
            Get
                Return StringTable.StringTable.GetMessageText(6004)
            End Get
        End Property
    End Class

    Dim CalledBy As String = ""
    Dim ToLog As String = ""
    ''' <summary>
    ''' Gates whether BridaToAPIv2_0 is put back from its backup after each remote snapshot call;
    ''' its default is False.
    ''' </summary>
    Private UsingPublishedRosterSnapshot As Boolean = False
    Private TextWriterTrace As Boolean = False
    ''' <summary>
    ''' Nothing until RosterRepublishOptional first reads the portal or setRepublishOptional writes
    ''' it; from then on it holds one value for the whole module, whatever SiteCode later calls
    ''' pass.
    ''' </summary>
    Private RepublishOptionCache As Nullable(Of Boolean) = Nothing

    ''' <summary>
    ''' Chooses the kind of recipient group in SendPushNotificationRosterPublished: the whole site,
    ''' each listed department, or each listed staff code.
    ''' </summary>
    Public Enum RosterPushWhat
        Site
        Dept
        Staff
    End Enum
    ''' <summary>
    ''' As a module's Sub New, this runs once before any member is first used. It ORs TLS 1.2 into
    ''' the protocols ServicePointManager already allows, so those stay enabled, and any failure is
    ''' swallowed so the module still loads.
    ''' </summary>
    Sub New()
        Try
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls12
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds a 7- or 14-day ObsaTo.Core roster from CloudRoster.RosterStartDate. Each row becomes
    ''' a Shift, and each split keeps its department, role, end-shift type and times. Split times
    ''' are clock times turned into full dates against the day being copied.
    ''' </summary>
    Public Function ConvertCloudtoV2Roster(ByVal CloudRoster As clRoster) As ObsaTo.Core.Roster
        'right now both represents same
        Dim NewRoster As ObsaTo.Core.Roster
        Dim CloudStartDate As Date = CloudRoster.RosterStartDate
        Dim FirstDate As Date = CloudStartDate
        Dim CurDate As Date = CloudStartDate
        Dim CloudEndDate As Date

        Dim Row As clRoster.clRow
        Dim WL_SHIFT As ObsaTo.Core.Roster.Shift
        Dim newDeptInfo As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Roster.DeptInfo)
        Dim newRawDeptNotes As List(Of clRoster.clDeptNotes)

        Dim i, cR, k As Integer
        Dim WL_Split As ObsaTo.Core.Roster.Split

        If GarviDex.FortnightlyRoster Then
            CloudEndDate = CloudStartDate.AddDays(13)
        Else
            CloudEndDate = CloudStartDate.AddDays(6)
        End If

        NewRoster = New ObsaTo.Core.Roster(CloudStartDate, CloudEndDate)
        ' The day count comes from GarviDex.FortnightlyRoster and not from CloudRoster, so
        ' CloudRoster.Days needs at least 7 or 14 entries. With a start on the 1st, a fortnight
        ' ends on the 14th, because 1 + 13 = 14.
        For cR = 0 To If(GarviDex.FortnightlyRoster, 13, 6)
            CurDate = FirstDate.AddDays(cR)
            If CurDate <= CloudEndDate Then
                For i = 0 To CloudRoster.Days(cR).Rows.Count - 1
                    Row = CloudRoster.Days(cR).Rows(i)
                    WL_SHIFT = New ObsaTo.Core.Roster.Shift
                    WL_SHIFT.StaffCode = Row.StaffCode
                    For Each Split As clRoster.clSplit In Row.Splits
                        WL_Split = New ObsaTo.Core.Roster.Split
                        WL_Split.Department = Split.Department
                        WL_Split.EndShiftType = Split.EndShiftType
                        ' Both times are anchored to CurDate, the calendar date of day cR, so a
                        ' split in day index 2 of a roster starting on the 1st is dated from the
                        ' 3rd.
                        WL_Split.EndTime = Split.Span.EndTime.ToDate(CurDate, False)
                        WL_Split.StartTime = Split.Span.StartTime.ToDate(CurDate, False)
                        WL_Split.Role = Split.RoleType
                        WL_SHIFT.Splits.Add(WL_Split)
                    Next
                    ' Sorting by start time puts splits entered out of order earliest first in
                    ' every converted shift.
                    WL_SHIFT.Splits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
                    NewRoster.Days(CurDate).Shifts.Add(WL_SHIFT)
                Next

                'copy dept notes on per day basis
                newRawDeptNotes = CloudRoster.Days(cR).rawDeptNotes
                newDeptInfo = NewRoster.Days(CurDate).DepartmentInfo
                ' Department info and the Published flag are set once per day, after the row loop,
                ' so a day with no rows keeps them too.
                For k = 0 To newRawDeptNotes.Count - 1
                    Dim dept As String = newRawDeptNotes(k).Dept
                    ' The department name from the note keys both the V2 department info and the
                    ' cloud day's sales override and projection lookups.
                    newDeptInfo(dept).Notes = newRawDeptNotes(k).Notes
                    newDeptInfo(dept).OverrideActualSales = CloudRoster.Days(cR).OverrideActualSales(dept)
                    newDeptInfo(dept).ProjectedSales = CloudRoster.Days(cR).ProjectedSales(dept)
                Next
                NewRoster.Days(CurDate).DepartmentInfo = newDeptInfo
                NewRoster.Days(CurDate).Published = CloudRoster.Days(cR).Published
            End If
        Next

        ConvertCloudtoV2Roster = NewRoster
    End Function

    ''' <summary>
    ''' Same mapping as ConvertCloudtoV2Roster, but the loop runs over however many days V1Roster
    ''' holds and looks each one up by date. Split times are copied as they are because they are
    ''' already dates. Days past the 7- or 14-day end are skipped: in a weekly roster starting on
    ''' the 1st, index 7 falls on the 8th, after the end date of the 7th, and is dropped.
    ''' </summary>
    Public Function ConvertV1toV2Roster(ByVal V1Roster As SolriNia.Core.Roster) As ObsaTo.Core.Roster
        'right now both represents same
        Dim NewRoster As ObsaTo.Core.Roster
        Dim CloudStartDate As Date = V1Roster.StartDate
        Dim FirstDate As Date = CloudStartDate
        Dim CurDate As Date = CloudStartDate
        Dim CloudEndDate As Date

        Dim V1Shift As SolriNia.Core.Shift
        Dim WL_SHIFT As ObsaTo.Core.Roster.Shift
        Dim newDeptInfo1 As SolriNia.Core.APIDictionaryList(Of String, SolriNia.Core.DeptInfo)
        Dim newDeptInfoV2 As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Roster.DeptInfo)

        Dim i, cR, k As Integer
        Dim WL_SplitV2 As ObsaTo.Core.Roster.Split

        If GarviDex.FortnightlyRoster Then
            CloudEndDate = CloudStartDate.AddDays(13)
        Else
            CloudEndDate = CloudStartDate.AddDays(6)
        End If
        NewRoster = New ObsaTo.Core.Roster(CloudStartDate, CloudEndDate)
        For cR = 0 To V1Roster.Days.Count - 1
            CurDate = FirstDate.AddDays(cR)
            If CurDate <= CloudEndDate Then
                ' V1Roster.Days is looked up by date here, not by position as the loop counter
                ' might suggest.
                For i = 0 To V1Roster.Days(CurDate).Shifts.Count - 1
                    V1Shift = V1Roster.Days(CurDate).Shifts(i)
                    WL_SHIFT = New ObsaTo.Core.Roster.Shift
                    WL_SHIFT.StaffCode = V1Shift.StaffCode
                    For Each Split As SolriNia.Core.Split In V1Shift.Splits
                        WL_SplitV2 = New ObsaTo.Core.Roster.Split
                        WL_SplitV2.Department = Split.Department
                        WL_SplitV2.EndShiftType = Split.EndShiftType
                        WL_SplitV2.EndTime = Split.EndTime
                        WL_SplitV2.StartTime = Split.StartTime
                        WL_SplitV2.Role = Split.Role
                        WL_SHIFT.Splits.Add(WL_SplitV2)
                    Next
                    WL_SHIFT.Splits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
                    NewRoster.Days(CurDate).Shifts.Add(WL_SHIFT)
                Next

                ' Department info and the Published flag are set once per day, after the shift
                ' loop, so a day with no shifts keeps them too.
                newDeptInfo1 = V1Roster.Days(CurDate).DepartmentInfo
                newDeptInfoV2 = NewRoster.Days(CurDate).DepartmentInfo
                For k = 0 To newDeptInfo1.Count - 1
                    ' Keys are read by position and then used to index both dictionaries, so each
                    ' V1 department's notes and sales go under the same name in the V2 day.
                    Dim dept As Object = newDeptInfo1.Keys(k)
                    newDeptInfoV2(dept).Notes = newDeptInfo1(dept).Notes
                    newDeptInfoV2(dept).OverrideActualSales = newDeptInfo1(dept).OverrideActualSales
                    newDeptInfoV2(dept).ProjectedSales = newDeptInfo1(dept).ProjectedSales
                Next
                NewRoster.Days(CurDate).DepartmentInfo = newDeptInfoV2
                NewRoster.Days(CurDate).Published = V1Roster.Days(CurDate).Published
            End If
        Next

        ConvertV1toV2Roster = NewRoster
    End Function

    ''' <summary>
    ''' Deletes the published snapshot for SiteCode on the date part of ForRosterDate. Every path
    ''' returns True: bureau locations and a Nothing BridaToAPIv2_0 skip the call, and an exception
    ''' is emailed rather than returned, so callers cannot tell a failed delete from a successful
    ''' one.
    ''' </summary>
    Public Function DeletePublishedRosterSnapShot(ByVal SiteCode As String, ForRosterDate As Date) As Boolean
        Dim BackUpAPI As ObsaTo.Core

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Return True
        End If

        ' The clone is taken before the remote call so the connection can be restored to this
        ' state afterwards.
        BackUpAPI = If(BridaToAPIv2_0 IsNot Nothing, CloneWLOBJ(BridaToAPIv2_0), Nothing)

        Try
            If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                Return True
            End If
            If BridaToAPIv2_0 IsNot Nothing Then
                RosterUtilsv2_0.modAPIRosterv2_0.DeletePublishedRoster(Nothing, SiteCode, ForRosterDate.Date, True)
            End If
        Catch ex As Exception
            SendEmailViaCloud(Emails.SupportEmailAddress, MachineAndUser, "DeletePublishReporterSnapShot() : " & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
        End Try

        ' BridaToAPIv2_0 is put back from the backup only when UsingPublishedRosterSnapshot is set
        ' in this module.
        If UsingPublishedRosterSnapshot Then
            BridaToAPIv2_0 = BackUpAPI
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reduces the published roster list to distinct start dates with the time of day dropped, in
    ''' list order. For example, entries starting at 09:00 and at 00:00 on the 1st give a single
    ''' date. A bureau location gets an empty list.
    ''' </summary>
    Public Function PublishedDates(SiteCode As String) As List(Of Date)
        Dim ToReturn As New List(Of Date)
        Dim Dates As ObsaTo.Core.RosterList = GetPublishedRosterDates(Cloud.Session.modSession.Username)

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            PublishedDates = ToReturn
        Else
            For i As Integer = 0 To Dates.Count - 1
                If Not ToReturn.Contains(Dates(i).StartDate.Date) Then
                    ToReturn.Add(Dates(i).StartDate.Date)
                End If
            Next
            PublishedDates = ToReturn
        End If
    End Function

    Public Sub DoCatchUp(Sitecode As String, RosterDatesList As List(Of String), Staff As clStaff)
    End Sub

    Public Function GetAllDeptsInRoster(ForRoster As SolriNia.Core.Roster) As List(Of String)
        ' Converts to the printing clRoster form and delegates, so all three overloads collect
        ' departments the same way.
        Return GetAllDeptsInRoster(RosterUtilsv1_0.modAPIRosterv1_0.ConvertToclRosterForPrinting(ForRoster.StartDate, ForRoster))
    End Function

    Public Function GetAllDeptsInRoster(ForRoster As ObsaTo.Core.Roster) As List(Of String)
        Return GetAllDeptsInRoster(RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(ForRoster.StartDate, ForRoster))
    End Function

    ''' <summary>
    ''' Walks every split of every row of every raw day and keeps each non-empty department name
    ''' once, in first-seen order. Splits in Bar, Kitchen, Bar and one with no department give Bar,
    ''' Kitchen.
    ''' </summary>
    Public Function GetAllDeptsInRoster(ForRoster As clRoster) As List(Of String)
        Dim AllDepts As New List(Of String)
        For Day As Integer = 0 To ForRoster.rawDays.Count - 1
            For Row As Integer = 0 To ForRoster.rawDays(Day).Rows.Count - 1
                For Split As Integer = 0 To ForRoster.rawDays(Day).Rows(Row).Splits.Count - 1
                    If ForRoster.rawDays(Day).Rows(Row).Splits(Split).Department <> "" Then
                        If Not AllDepts.Contains(ForRoster.rawDays(Day).Rows(Row).Splits(Split).Department) Then
                            AllDepts.Add(ForRoster.rawDays(Day).Rows(Row).Splits(Split).Department)
                        End If
                    End If
                Next
            Next
        Next

        GetAllDeptsInRoster = AllDepts
    End Function

    ''' <summary>
    ''' Makes a new Core from the API key and secret it holds (its private msAPIKey and msAPISecret
    ''' fields), read by reflection. The callers keep the
    ''' result as a backup to put back into BridaToAPIv2_0 after a remote call.
    ''' </summary>
    Public Function CloneWLOBJ(Item As ObsaTo.Core) As ObsaTo.Core
        Dim BASEString As String
        Dim OBJString As String
        ' GetField finds the private fields by name, so if either field is renamed GetField
        ' returns Nothing and the GetValue call throws.
        BASEString = GetType(ObsaTo.Core).GetField("msAPIKey", _
            BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Item)

        OBJString = GetType(ObsaTo.Core).GetField("msAPISecret", _
            BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Item)

        ' The result is a new Core object. It shares only the key and secret with Item; everything
        ' else comes from the current session and routing settings.
        CloneWLOBJ = New ObsaTo.Core(BASEString, OBJString, 1, Cloud.Session.modSession.DisableChangesToDataOnServer, "")
        CloneWLOBJ.SetRoutingServer(gbTestingMode, gsApiServer)

    End Function

    ''' <summary>
    ''' Returns the published roster list for sitecode, filled in place by ListPublished. A bureau
    ''' location or a Nothing BridaToAPIv2_0 gives an empty list, and an exception is emailed, not
    ''' thrown.
    ''' </summary>
    Public Function GetPublishedRosterDates(sitecode As String) As ObsaTo.Core.RosterList
        Dim Dates As ObsaTo.Core.RosterList
        Dim BackUpAPI As ObsaTo.Core

        Dates = New ObsaTo.Core.RosterList
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Return Dates
        End If

        BackUpAPI = If(BridaToAPIv2_0 IsNot Nothing, CloneWLOBJ(BridaToAPIv2_0), Nothing)

        Try
            If BridaToAPIv2_0 IsNot Nothing Then
                RosterUtilsv2_0.modAPIRosterv2_0.ListPublished(Nothing, sitecode, Dates, True)
            End If
        Catch ex As Exception
            SendEmailViaCloud(Emails.SupportEmailAddress, MachineAndUser, "GetPublishedRoster() : " & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
        End Try

        'return passed object value from and reset BridaToAPIv2_0 so it points to where it should be
        If UsingPublishedRosterSnapshot Then
            BridaToAPIv2_0 = BackUpAPI
        End If
        Return Dates
    End Function

    Public Function GetPublishedRosterSnapShot(SiteCode As String, ForRosterDate As Date, SuppressErrors As Boolean) As ObsaTo.Core.Roster
        Dim StartDate As Date = ForRosterDate
        ' For a weekly roster starting on the 1st, EndDate is the 7th (1 + 6); for a fortnightly
        ' one, it is the 14th (1 + 13).
        Dim EndDate As Date = ForRosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))
        ' Made before any remote call, so callers always get a roster object: it stays empty when
        ' the read is skipped or throws.
        Dim ToReturnRoster As New ObsaTo.Core.Roster(StartDate, EndDate)
        Dim BackupAPI As ObsaTo.Core

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Return ToReturnRoster
        End If

        BackupAPI = If(BridaToAPIv2_0 IsNot Nothing, CloneWLOBJ(BridaToAPIv2_0), Nothing)

        Try
            If BridaToAPIv2_0 IsNot Nothing Then
                ' get published roster snapshot
                RosterUtilsv2_0.modAPIRosterv2_0.ReadPublishedCopy(Nothing, SiteCode, StartDate, EndDate, ToReturnRoster, SuppressErrors, False)
            End If
        Catch ex As Exception
            SendEmailViaCloud(Emails.SupportEmailAddress, MachineAndUser, "GetPublishedRosterSnapShot() : " & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
        End Try

        If UsingPublishedRosterSnapshot Then
            BridaToAPIv2_0 = BackupAPI
        End If
        Return ToReturnRoster
    End Function

    Public Function setRepublishOptional(SiteCode As String, RepublishOptional As Boolean) As Boolean
        Dim UT As New Utils

        ' The flag is written as the quoted text '1' or '0' against the row for SiteCode.
        Run_SportalSqlCmd("UPDATE " & SportalSiteExcludedSiteCode & " SET RepublishOptional = " & UT.Squote(If(RepublishOptional, "1", "0")) & " WHERE SiteCode = " & UT.Squote(SiteCode))

        ' Keeping the cache in step means RosterRepublishOptional returns the new value without
        ' querying the portal again.
        RepublishOptionCache = RepublishOptional
        Return True
    End Function

    ''' <summary>
    ''' The parameter has the same name as the module field, so it hides the field inside this
    ''' function. Only the portal row changes; the field that gates restoring BridaToAPIv2_0 keeps
    ''' its value.
    ''' </summary>
    Public Function setUsingPublishedRosterSnapshot(SiteCode As String, UsingPublishedRosterSnapshot As Boolean) As Boolean
        Dim UT As New Utils

        Run_SportalSqlCmd("UPDATE " & SportalSiteExcludedSiteCode & " SET UsingPublishedRosterSnapshot = " & UT.Squote(If(UsingPublishedRosterSnapshot, "1", "0")) & " WHERE SiteCode = " & UT.Squote(SiteCode))

        Return True
    End Function

    Public Function getUsingPublishedRosterSnapshot(SiteCode As String) As Boolean
        Dim UT As New Utils
        Dim Tbl As DataTable
        Dim UPRSnapshot As Boolean

        ' Nothing read here is cached, so each call queries the portal again.
        Tbl = Get_SportalTable("SELECT UsingPublishedRosterSnapshot FROM " & SportalSiteExcludedSiteCode & " WHERE SiteCode = " & UT.Squote(SiteCode))
        If Tbl IsNot Nothing Then
            If Tbl.Rows.Count > 0 Then
                ' True only when the first row's value, as upper-case text, equals TRUE; a missing
                ' table or no rows falls through to False.
                UPRSnapshot = UT.DBValue(Tbl.Rows(0)("UsingPublishedRosterSnapshot")).ToString.ToUpper = "TRUE"
                Return UPRSnapshot
            End If
        End If
        Return False
    End Function

    Public Function RosterRepublishOptional(SiteCode As String) As Boolean
        Dim UT As New Utils
        Dim Tbl As DataTable

        ' The portal is read only on the first call, or never if setRepublishOptional has already
        ' filled the cache.
        If Not RepublishOptionCache.HasValue Then
            ' False is stored before the query, so a missing table or row leaves False cached and
            ' later calls do not query again.
            RepublishOptionCache = False
            Tbl = modSportal.Get_SportalTable("SELECT RepublishOptional FROM " & SportalSiteExcludedSiteCode & " WHERE SiteCode = " & UT.Squote(SiteCode))
            If Tbl IsNot Nothing Then
                If Tbl.Rows.Count > 0 Then
                    RepublishOptionCache = Tbl.Rows(0)("RepublishOptional") = "TRUE"
                End If
            End If
        End If

        Return RepublishOptionCache.Value
    End Function

    ''' <summary>
    ''' Returns True only when all three checks pass. The published snapshot for the roster's start
    ''' date must count as published. When departments are in use, every department used in
    ''' ForRoster must be in its published list. HasDifferences must find no change within
    ''' AccessibleDepartments. A roster using Bar and Kitchen against a snapshot published for Bar
    ''' alone gives False even with identical shifts.
    ''' </summary>
    Public Function RosterCompletelyPublished(SiteCode As String, ForRoster As clRoster, AccessibleDepartments As List(Of String)) As Boolean
        Dim ToReturn As Boolean = False

        Dim AllDeptsInCheckRoster As List(Of String) = GetAllDeptsInRoster(ForRoster)
        Dim PublishedRoster As ObsaTo.Core.Roster = GetPublishedRosterSnapShot(SiteCode, ForRoster.RosterStartDate, False)

        Dim PublishedDepts As ObsaTo.Core.APIUnorderedUniqueList(Of String)
        Dim i As Integer

        ' The snapshot is converted to clRoster so it can be compared with ForRoster in the same
        ' form.
        Dim PubRostercLRoster As clRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(PublishedRoster.StartDate, PublishedRoster)

        If RosterComparison.IsPublished(PublishedRoster) Then
            ToReturn = True

            ' With departments off or none defined, a published snapshot passes this step whatever
            ' departments the roster uses.
            If Depts.Use And Depts.Items.Count > 0 Then
                PublishedDepts = PublishedRoster.PublishedDepts
                For i = 0 To AllDeptsInCheckRoster.Count - 1
                    If Not PublishedDepts.Contains(AllDeptsInCheckRoster(i)) Then
                        ToReturn = False
                    End If
                Next
            End If
        End If

        Dim ToReturn2 As Boolean = False

        'read the shifts and see if there is any difference
        ToReturn2 = RosterComparison.HasDifferences(PubRostercLRoster, ForRoster, AccessibleDepartments)
        RosterComparison.GetRosterDifferences(PubRostercLRoster, ForRoster, AccessibleDepartments)

        ' The result is True only when ToReturn is True and ToReturn2 is False, so any difference
        ' found makes it False.
        Return ToReturn And Not ToReturn2
    End Function

    Public Function RosterCompletelyPublished(SiteCode As String, CheckRoster As SolriNia.Core.Roster, AccessibleDepartments As List(Of String)) As Boolean
        ' Converts the SolriNia roster to clRoster and uses the clRoster overload, so every form
        ' is checked the same way.
        Dim ToCheckRoster As clRoster = RosterUtilsv1_0.modAPIRosterv1_0.ConvertToclRosterForPrinting(CheckRoster.StartDate, CheckRoster)
        Return RosterCompletelyPublished(SiteCode, ToCheckRoster, AccessibleDepartments)
    End Function

    Public Function RosterCompletelyPublished(SiteCode As String, CheckRoster As ObsaTo.Core.Roster, AccessibleDepartments As List(Of String)) As Boolean
        ' Converts the ObsaTo roster to clRoster and uses the clRoster overload.
        Dim ToCheckRoster As clRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(CheckRoster.StartDate, CheckRoster)
        Return RosterCompletelyPublished(SiteCode, ToCheckRoster, AccessibleDepartments)
    End Function

    ''' <summary>
    ''' Builds one notification for the roster and returns the result of its Update call. Sessions
    ''' with server changes disabled return True without sending anything, and so do sites where the
    ''' portal is not live and rosters are not enabled, and Dept or Staff pushes with no list. Any
    ''' other PushToListType value returns False.
    ''' </summary>
    Public Function SendPushNotificationRosterPublished(SiteCode As String, RosterStartDate As Date, Fortnightly As Boolean, Republished As Boolean, PushToListType As RosterPushWhat, ListOfStaffCodesorDepts As List(Of String)) As Boolean
        If Cloud.Session.modSession.DisableChangesToDataOnServer Then
            SendPushNotificationRosterPublished = True
        Else
            Dim PushNotificationItem As New WelroDex.PushNotifications.clPushNotifications
            ' This local Depts hides the module-level Depts in this function. It is True only when
            ' departments exist and are in use, and it adds the department text to the body.
            Dim Depts As Boolean = _comodFiles.Depts.Items.Count > 0 AndAlso _comodFiles.Depts.Use

            If SitePortalIsLive(Cloud.Session.modSession.Username) OrElse SportalSiteRec.RostersEnabled.ToUpper = "TRUE" Then

                With PushNotificationItem
                    .Action = WelroDex.PushNotifications.UpdateActions.Update
                    .Body = LANG0068
                    ' The title and body use one set of texts for a first publish and another for
                    ' a republish, each followed by the roster start date in the language date
                    ' format.
                    If Republished = False Then
                        .Title = LANG0061 & Format(RosterStartDate, GarviDex.Format_DateLanguage)
                    Else
                        .Title = LANG0083 & Format(RosterStartDate, GarviDex.Format_DateLanguage)
                    End If
                    If Fortnightly Then
                        .Body &= LANG0069 & Format(RosterStartDate, GarviDex.Format_DateLanguage)
                    Else
                        .Body &= LANG0070 & Format(RosterStartDate, GarviDex.Format_DateLanguage)
                    End If
                    If Republished = False Then
                        .Body &= LANG0062
                    Else
                        .Body &= LANG0082
                    End If
                    If Depts Then
                        .Body &= LANG0050
                    End If

                    .HasObject = WINFALSE
                    .ObjectAsJson = ""
                    ' The notice expires on the roster's last day: a weekly roster starting on the
                    ' 1st expires on the 7th, and a fortnightly one on the 14th.
                    .ExpiresOn = RosterStartDate.AddDays(If(Fortnightly = True, 13, 6))
                    ' A delay one day in the past, in UTC, means the notification is not held
                    ' back.
                    .DelayUntil_UTC = Now.AddDays(-1).ToUniversalTime
                    .SiteCode = SiteCode
                    .SiteCodeNoteId = .MakeSiteId

                    Select Case PushToListType
                        Case RosterPushWhat.Site
                            Dim NewListItem As New WelroDex.PushNotifications.clSendToGroups
                            .SendTo.Add(NewListItem)
                            NewListItem.SiteCode = SiteCode
                            NewListItem.SendToGroupType = WelroDex.PushNotifications.clPushNotifications.ePushWhat.Site
                            NewListItem.SendToGroupString = SiteCode
                            SendPushNotificationRosterPublished = PushNotificationItem.Update(RequestHelper.GetCurrentValue())
                        Case RosterPushWhat.Dept
                            If ListOfStaffCodesorDepts Is Nothing OrElse ListOfStaffCodesorDepts.Count = 0 Then
                                SendPushNotificationRosterPublished = True
                            Else
                                ' One group is added per department or staff code, all on the same
                                ' notification, so a single Update sends to every entry. Repeated
                                ' codes are added once per occurrence.
                                For i As Integer = 0 To ListOfStaffCodesorDepts.Count - 1
                                    Dim NewListItem As New WelroDex.PushNotifications.clSendToGroups
                                    .SendTo.Add(NewListItem)
                                    NewListItem.SiteCode = SiteCode
                                    NewListItem.SendToGroupType = WelroDex.PushNotifications.clPushNotifications.ePushWhat.Dept
                                    NewListItem.SendToGroupString = ListOfStaffCodesorDepts(i)
                                Next
                                SendPushNotificationRosterPublished = PushNotificationItem.Update(RequestHelper.GetCurrentValue())
                            End If
                        Case RosterPushWhat.Staff
                            If ListOfStaffCodesorDepts Is Nothing OrElse ListOfStaffCodesorDepts.Count = 0 Then
                                SendPushNotificationRosterPublished = True
                            Else
                                For i As Integer = 0 To ListOfStaffCodesorDepts.Count - 1
                                    Dim NewListItem As New WelroDex.PushNotifications.clSendToGroups
                                    .SendTo.Add(NewListItem)
                                    NewListItem.SiteCode = SiteCode
                                    NewListItem.SendToGroupType = WelroDex.PushNotifications.clPushNotifications.ePushWhat.Staff
                                    NewListItem.SendToGroupString = ListOfStaffCodesorDepts(i)
                                Next
                                SendPushNotificationRosterPublished = PushNotificationItem.Update(RequestHelper.GetCurrentValue())
                            End If
                        Case Else
                            SendPushNotificationRosterPublished = False
                    End Select
                End With
            Else
                'sportal not live for this site, then no push notifications
                SendPushNotificationRosterPublished = True
            End If

        End If
    End Function

    Public Function SetPublishedRoster(SiteCode As String, ForRosterObj As SolriNia.Core.Roster, PublishedDepartments As List(Of String)) As Boolean
        ' Converts with ConvertV1toV2Roster, so days past the 7- or 14-day end are dropped before
        ' publishing, and no parent form is passed on.
        Dim ForRosterObjV2 As ObsaTo.Core.Roster = ConvertV1toV2Roster(ForRosterObj)
        Return SetPublishedRoster(SiteCode, ForRosterObjV2, PublishedDepartments)
    End Function

    ''' <summary>
    ''' Converted with ConvertCloudtoV2Roster, so the roster length follows
    ''' GarviDex.FortnightlyRoster.
    ''' </summary>
    Public Function SetPublishedRoster(SiteCode As String, ForRosterObj As clRoster, PublishedDepartments As List(Of String)) As Boolean
        Dim ForRosterObjV2 As ObsaTo.Core.Roster
        ForRosterObjV2 = ConvertCloudtoV2Roster(ForRosterObj)
        Return SetPublishedRoster(SiteCode, ForRosterObjV2, PublishedDepartments)
    End Function

    ''' <summary>
    ''' Bureau locations and sessions with server changes disabled get True without any write. When
    ''' BridaToAPIv2_0 is Nothing, Successful stays True and nothing is written. A roster that is not
    ''' published gives False. Any exception is emailed to support and gives False.
    ''' </summary>
    Public Function SetPublishedRoster(SiteCode As String, ForRosterObj As ObsaTo.Core.Roster, PublishedDepartments As List(Of String), Optional ParentForm As Form = Nothing) As Boolean
        Dim Successful As Boolean
        Dim BackUpAPI As ObsaTo.Core
        Dim PubRoster As ObsaTo.Core.Roster

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Return True
        ElseIf Cloud.Session.modSession.DisableChangesToDataOnServer Then
            Return True
        End If

        BackUpAPI = Nothing
        ' The backup is taken only when there is a connection to clone.
        If BridaToAPIv2_0 IsNot Nothing Then BackUpAPI = CloneWLOBJ(BridaToAPIv2_0)

        Successful = True

        Try
            If BridaToAPIv2_0 IsNot Nothing Then
                ' The copy is made only after ForRosterObj itself passes the Published check, so
                ' the caller's roster is left unchanged and every change below goes to PubRoster.
                If RosterUtilsv2_0.modAPIRosterv2_0.Published(ForRosterObj) Then
                    PubRoster = Clone(Of ObsaTo.Core.Roster)(ForRosterObj)

                    Dim CurrentStart As Date = ForRosterObj.StartDate
                    Dim CurrentEnd As Date = ForRosterObj.EndDate

                    Dim PubRoster2 As ObsaTo.Core.Roster = Nothing
                    Dim OldRosterDepts As ObsaTo.Core.APIUnorderedUniqueList(Of String)
                    Dim NewPubDeptList As New ObsaTo.Core.APIUnorderedUniqueList(Of String)
                    ' Departments are merged into one list without repeats: the new ones first, in
                    ' the given order, then any from the earlier snapshot. New Bar, Bar, Kitchen
                    ' and earlier Kitchen, Floor give Bar, Kitchen, Floor, so a department
                    ' published before stays published.
                    For i As Integer = 0 To PublishedDepartments.Count - 1
                        If Not NewPubDeptList.Contains(PublishedDepartments(i)) Then
                            NewPubDeptList.Add(PublishedDepartments(i))
                        End If
                    Next

                    ' The earlier published departments are added only when an earlier published
                    ' copy can be read.
                    If RosterUtilsv2_0.modAPIRosterv2_0.ReadPublishedCopy(Nothing, Cloud.Session.modSession.Username, CurrentStart, CurrentEnd, PubRoster2, True, False) Then
                        'incorporate any depts already flagged as published
                        OldRosterDepts = PubRoster2.PublishedDepts
                        For j As Integer = 0 To OldRosterDepts.Count - 1
                            If Not NewPubDeptList.Contains(OldRosterDepts(j)) Then
                                NewPubDeptList.Add(OldRosterDepts(j))
                            End If
                        Next
                    End If

                    With PubRoster
                        .PublishedDepts = NewPubDeptList
                        ' Days are taken by position, 0 to 6 or 0 to 13 depending on
                        ' GarviDex.FortnightlyRoster, so the copy needs at least that many days.
                        ' Each day is marked published and its splits lose their TSColumns;
                        ' StaffDetail is cleared as well, so none of these are written with the
                        ' snapshot.
                        Dim MaxDays As Integer = If(GarviDex.FortnightlyRoster, 13, 6)
                        For i As Integer = 0 To MaxDays
                            Dim CurrentDay As Date = .Days.Keys(i)
                            .Days(CurrentDay).Published = True
                            For j As Integer = 0 To .Days(CurrentDay).Shifts.Count - 1
                                For k As Integer = 0 To .Days(CurrentDay).Shifts(j).Splits.Count - 1
                                    .Days(CurrentDay).Shifts(j).Splits(k).TSColumns = Nothing
                                Next
                            Next
                        Next

                        .StaffDetail = Nothing
                    End With

                    ' The snapshot is written under SiteCode at the roster's start date, and
                    ' Successful takes the write's result.
                    If RosterUtilsv2_0.modAPIRosterv2_0.WritePublishedCopy(ParentForm, SiteCode, CurrentStart, PubRoster, True) Then
                        Successful = True
                    Else
                        Successful = False
                    End If
                Else
                    Successful = False
                End If
            End If

        Catch ex As Exception
            SendEmailViaCloud(Emails.SupportEmailAddress, MachineAndUser, "Error: SetPublishedRoster() : " & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
            Successful = False
        End Try

        Return Successful
    End Function

    Public Function UsePubSnapShotFeature() As Boolean
        ' Returns True on every call; it takes no site or setting into account.
        Return True
    End Function

    ''' <summary>
    ''' Copies the unique list into a plain List(Of String) in index order; an empty list gives an
    ''' empty result.
    ''' </summary>
    Public Function _ToList(item As ObsaTo.Core.APIUnorderedUniqueList(Of String)) As List(Of String)
        Dim ToList As New List(Of String)

        For i As Integer = 0 To item.Count - 1
            ToList.Add(item(i))
        Next
        _ToList = ToList
    End Function

    ''' <summary>
    ''' Returns True as soon as any day, taken in key order, has at least one shift; a roster with
    ''' no days, or with only empty days, gives False.
    ''' </summary>
    Public Function HasShifts(item As ObsaTo.Core.Roster) As Boolean
        Dim CurrentDate As Date
        For DateCount As Integer = 0 To item.Days.Count - 1
            CurrentDate = item.Days.Keys(DateCount)
            If item.Days(CurrentDate).Shifts.Count > 0 Then
                Return True
            End If
        Next
        Return False
    End Function


End Module

End Namespace
