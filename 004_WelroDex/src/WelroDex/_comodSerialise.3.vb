' Works out which payroll site an employee's accruals are read from or written to, and sends
' diagnostic clock-time data by email. When the centralised payroll bureau setting is on and this
' location is the bureau, the given site name is looked up in GarviDex.Sites. If that site names a
' main site that is also in the list, the main site is used; otherwise the site itself is used.
' The two prune helpers trim each staff entry's accruals against that staff member's pay group.
' GetLocalClockFileList builds time-and-date keys from the session's clock times, and the email
' routine attaches JSON before-and-after snapshots when a later snapshot has lost entries.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.IO

Namespace WelroDex
Partial Public Module _comodSerialise

#Region "Accruals"

    ''' <summary>
    ''' Returns the result of ReadForStaffMember, or False when a bureau site name is not found. In
    ''' that False case no read happens and the ByRef accrual outputs are left as they came in.
    ''' </summary>
    Public Function ReadAccrualsForEmployeeAPI2_0(ByVal Form As Form, ByVal SiteName As String, ByVal StaffId As Long, ByVal ForDisplay As Boolean, ByVal stfUse As ObsaTo.Core.StaffList, ByVal payUse As clGroups.clPayGroup, ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean
        Dim iSite As Integer
        Dim iSiteMain As Integer

        ' Outside bureau mode, and at a non-bureau location, iSite is -1, so the site-list lookup
        ' is skipped.
        If GarviDex.CentralisedPayrollBureau Then
            ' Site Name passed in is a location, get Site name
            If GarviDex.ThisLocationIsPayrollBureau Then
                ' IndexOf matches the whole site name. No match stops the read here instead of
                ' falling through to the username path below.
                iSite = GarviDex.Sites.IndexOf(SiteName)
                If iSite = -1 Then
                    Return False
                End If
            Else
                ' Why was its location allowed for selection on this screen !!!!!
                iSite = -1
            End If
        Else
            iSite = -1
        End If
        '************************************************
        ' Check for Main Site if Contractor / Outsource
        '************************************************
        Dim retVar_site As clGarviDexSettings.clSite = Nothing
        If iSite = -1 Then
            ' With no site resolved, the session Username is passed in the site-name position of
            ' the read.
            Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, WelroDex.Cloud.Session.modSession.Username, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
        End If
        ' An empty SeparatePayrollForMainSite means the site runs its own payroll, so its own name
        ' is used.
        If GarviDex.Sites(iSite).SeparatePayrollForMainSite = "" Then
            retVar_site = GarviDex.Sites(iSite)
        Else
            ' For example, site "North" naming main site "HQ" reads from HQ when HQ is in the
            ' list. If HQ is not in the list, it falls back to North.
            iSiteMain = GarviDex.Sites.IndexOf(GarviDex.Sites(iSite).SeparatePayrollForMainSite)
            If iSiteMain = -1 Then
                retVar_site = GarviDex.Sites(iSite)
            Else
                retVar_site = GarviDex.Sites(iSiteMain)
            End If
        End If
        Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, retVar_site.SiteName, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)

    End Function

    ''' <summary>
    ''' Same site resolution as the StaffList overload, but each branch returns directly instead of
    ''' going through a shared site variable.
    ''' </summary>
    Public Function ReadAccrualsForEmployeeAPI2_0(ByVal Form As Form, ByVal SiteName As String, ByVal StaffId As Long, ByVal ForDisplay As Boolean, ByVal stfUse As ObsaTo.Core.StaffListWithStates, ByVal payUse As clGroups.clPayGroup, ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean
        Dim iSite As Integer
        Dim iSiteMain As Integer

        If GarviDex.CentralisedPayrollBureau Then
            ' Site Name passed in is a location, get Site name
            If GarviDex.ThisLocationIsPayrollBureau Then
                iSite = GarviDex.Sites.IndexOf(SiteName)
                If iSite = -1 Then
                    Return False
                End If
            Else
                ' Why was its location allowed for selection on this screen !!!!!
                iSite = -1
            End If
        Else
            iSite = -1
        End If
        '************************************************
        ' Check for Main Site if Contractor / Outsource
        '************************************************
        If iSite = -1 Then
            Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, WelroDex.Cloud.Session.modSession.Username, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
        Else
            If GarviDex.Sites(iSite).SeparatePayrollForMainSite = "" Then
                Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, GarviDex.Sites(iSite).SiteName, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
            Else
                iSiteMain = GarviDex.Sites.IndexOf(GarviDex.Sites(iSite).SeparatePayrollForMainSite)
                If iSiteMain = -1 Then
                    Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, GarviDex.Sites(iSite).SiteName, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
                Else
                    Return AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Form, GarviDex.Sites(iSiteMain).SiteName, StaffId, ForDisplay, stfUse, payUse, outOrigAccruals, outAccrualsToChange, ReEnableControlsOnSuccess, False)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Write counterpart of the reads. An unknown bureau site exits without writing or reporting
    ''' anything. When no site is resolved, the caller's SiteName is passed through unchanged rather
    ''' than the session Username.
    ''' </summary>
    Public Sub WriteAccrualsForEmployeeAPI2_0(ByVal Form As Form, ByVal SiteName As String, ByVal StaffId As Long, ByRef OrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef ChangedAccruals As ObsaTo.Core.AccrualsListItem, ByVal ReEnableControlsOnSuccess As Boolean)
        Dim iSite As Integer
        Dim iSiteMain As Integer

        If GarviDex.CentralisedPayrollBureau Then
            ' Site Name passed in is a location, get Site name
            If GarviDex.ThisLocationIsPayrollBureau Then
                iSite = GarviDex.Sites.IndexOf(SiteName)
                If iSite = -1 Then
                    Exit Sub
                End If
            Else
                ' Why was its location allowed for selection on this screen !!!!!
                iSite = -1
            End If
        Else
            iSite = -1
        End If

        '************************************************
        ' Check for Main Site if Contractor / Outsource
        '************************************************
        If iSite = -1 Then
            Call AccrualUtilsv2_0.modAPIAccrualv2_0.WriteForStaffMember(Form, SiteName, StaffId, OrigAccruals, ChangedAccruals, ReEnableControlsOnSuccess, False)
        Else
            If GarviDex.Sites(iSite).SeparatePayrollForMainSite = "" Then
                Call AccrualUtilsv2_0.modAPIAccrualv2_0.WriteForStaffMember(Form, GarviDex.Sites(iSite).SiteName, StaffId, OrigAccruals, ChangedAccruals, ReEnableControlsOnSuccess, False)
            Else
                iSiteMain = GarviDex.Sites.IndexOf(GarviDex.Sites(iSite).SeparatePayrollForMainSite)
                If iSiteMain = -1 Then
                    Call AccrualUtilsv2_0.modAPIAccrualv2_0.WriteForStaffMember(Form, GarviDex.Sites(iSite).SiteName, StaffId, OrigAccruals, ChangedAccruals, ReEnableControlsOnSuccess, False)
                Else
                    Call AccrualUtilsv2_0.modAPIAccrualv2_0.WriteForStaffMember(Form, GarviDex.Sites(iSiteMain).SiteName, StaffId, OrigAccruals, ChangedAccruals, ReEnableControlsOnSuccess, False)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes an accrual only when three things hold: the staff member has a pay group, that group
    ''' does not list the accrual's name, and the accrual has no adjustments. Accruals that carry
    ''' adjustments survive even when they are off-group.
    ''' </summary>
    Private Sub PruneAccrualsNotInPayGroup(ByRef client As clAccruals, ByVal groups As ObsaTo.Core.StaffList, ByVal payUse As clGroups.clPayGroup)
        Dim s As Integer
        Dim group As clGroups.clGroup
        Dim a As Integer

        For s = 0 To client.Entries.Count - 1
            group = GetPayGroup(groups, client.Entries(s).StaffCode, payUse)
            ' Walks backwards so that RemoveAt only shifts items that have already been visited.
            For a = client.Entries(s).Accruals.Count - 1 To 0 Step -1
                ' Staff whose pay group lookup returns Nothing keep every accrual.
                If group IsNot Nothing Then
                    If group.IndexOfAccrual(client.Entries(s).Accruals(a).Name) = -1 AndAlso
                     client.Entries(s).Accruals(a).Adjustments.Count = 0 Then
                        client.Entries(s).Accruals.RemoveAt(a)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stricter than the pay-group prune. An accrual is removed if its name is not in the group,
    ''' and also if it is in the group but has zero adjustments. Only in-group accruals with at
    ''' least one adjustment remain for staff who have a group.
    ''' </summary>
    Private Sub PruneZeroAccrualsForStaff(ByRef client As clAccruals, ByVal groups As clStaff, ByVal payUse As clGroups.clPayGroup)
        Dim s As Integer
        Dim group As clGroups.clGroup
        Dim a As Integer

        For s = 0 To client.Entries.Count - 1
            ' GetPayGroup is called here with a clStaff collection rather than a StaffList.
            group = GetPayGroup(groups, client.Entries(s).StaffCode, payUse)
            For a = client.Entries(s).Accruals.Count - 1 To 0 Step -1
                If group IsNot Nothing Then
                    If group.IndexOfAccrual(client.Entries(s).Accruals(a).Name) = -1 Then
                        client.Entries(s).Accruals.RemoveAt(a)
                    ElseIf client.Entries(s).Accruals(a).Adjustments.Count = 0 Then
                        ' Probability that accruals group sent from another system else admin user please delete 
                        client.Entries(s).Accruals.RemoveAt(a)
                    End If
                End If
            Next
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Returns distinct time-and-date keys, one for each distinct start time in the clock-time list
    ''' held under the session username.
    ''' </summary>
    Public Function GetLocalClockFileList() As List(Of String)
        Dim DatesList As New List(Of String)
        Dim LocalClockFileList As ObsaTo.Core.ClockTimesList = Nothing

        ' Passes Nothing for the form. The list is only read when the call returns True, so a
        ' failed call yields an empty result.
        If ClockTimeUtilsv2_0.modAPIClockTimev2_0.List(Nothing, Cloud.Session.modSession.Username, LocalClockFileList, True) Then
            For i As Integer = 0 To LocalClockFileList.Count - 1
                ' The key is the hour and minute followed by day, month and two-digit year. For
                ' example, a start of 09:30 on 3 March 2024 gives "0930030324".
                Dim sDateTime As String = Format(LocalClockFileList(i).StartDate, "hhmm") & Format(LocalClockFileList(i).StartDate, "ddMMyy")
                ' Clock times sharing a start minute and date produce one key.
                If Not DatesList.Contains(sDateTime) Then
                    DatesList.Add(sDateTime)
                End If
            Next
        End If

        If GarviDex.ReadClockTimesFromExternalLocation Then
            Dim readFolders As ReadOnlyCollection(Of String) = Nothing

            Try
                ' Lists only the top-level folders under the clock root for the external username
                ' on the session host. Any error leaves readFolders as Nothing, and the loop is
                ' then skipped.
                readFolders = My.Computer.FileSystem.GetDirectories(Paths.ClockRoot(Cloud.Session.modSession.Host, GarviDex.ExternalClockFileUsername), FileIO.SearchOption.SearchTopLevelOnly)
            Catch

            End Try

            If readFolders IsNot Nothing Then
                For i As Integer = 0 To readFolders.Count - 1
                    ' Folder names are lower-cased before comparing, so "Mobile" and "MOBILE" are
                    ' both passed over.
                    If Not My.Computer.FileSystem.GetName(readFolders(i)).ToLower = "mobile" Then
                        Try
                            Dim id As Integer = CInt(My.Computer.FileSystem.GetName(readFolders(i)))
                        Catch

                        End Try
                    End If
                Next
            End If
        End If
        ' Only keys from the local clock-time list are added to DatesList.
        Return DatesList
    End Function

    ''' <summary>
    ''' Sends the email only when both snapshots exist and at least one day of clkAfter has fewer
    ''' entries than the same day of clkBefore. More entries in clkAfter never triggers it.
    ''' </summary>
    Public Sub SendEmailToMattWithBeforeAndAfterAsClockFilesAreDifferent(ByVal clkBefore As clClockTimes, ByVal clkAfter As clClockTimes, ByVal MobileClockFile As List(Of String), Optional ByVal ErrorMsg As String = "")
        ' Every exception, including a failed send, is swallowed, so the caller cannot tell
        ' whether the email went.
        Try
            If clkBefore Is Nothing Then
                'Nothing
            ElseIf clkAfter Is Nothing Then
                'Nothing
            Else
                Dim DifferentLengths As Boolean = False
                ' Uses clkBefore's day count as the index into clkAfter. A day missing from
                ' clkAfter counts as different.
                For d = clkBefore.Days.Count - 1 To 0 Step -1
                    ' Days are compared by index. For example, if before has 3 days and after has
                    ' 2, then d=2 is at least 2 and the snapshots count as different. If after's
                    ' day 1 has 4 entries against before's 5, that also counts as different.
                    If d >= clkAfter.Days.Count OrElse clkAfter.Days(d).Entries.Count < clkBefore.Days(d).Entries.Count Then
                        DifferentLengths = True
                        Exit For
                    End If
                Next
                If DifferentLengths Then
                    Dim EmailMsg As New ObsaTo.Core.EmailMessage("", "developer@mail.example", "BEFORE and AFTER ClockTimes Like Sam said with between them Mobile ClockFile" & Cloud.Session.modSession.Username & "", "", "", "", "", False)
                    #Region "BEFORE Version"
                    Dim beforedata As String = ObsaTo.Core.JSONSerialise(clkBefore)
                    ' ASCII encoding turns any non-ASCII character in the JSON into "?".
                    Using ms As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(beforedata), writable:=False)
                        EmailMsg.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment("BEFORE.ass.txt", ms))
                        ms.Close()
                    End Using
                    #End Region
                    ' ErrorMsg is placed in the HTML body; it defaults to an empty string when the
                    ' caller leaves it out.
                    EmailMsg.HTMLBody = "An Error In Procedure " & ErrorMsg & " has caused you a call<br />"
                    #Region "AFTER Version"
                    Dim afterdata As String = ObsaTo.Core.JSONSerialise(clkAfter)
                    Using ms As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(afterdata), writable:=False)
                        EmailMsg.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment("AFTER.ass.txt", ms))
                        ms.Close()
                    End Using
                    #End Region
                    #Region "MobileClockFileName version"
                    ' Joins the names with vbNewLine and no trailing newline. An empty list
                    ' produces an empty attachment.
                    Dim mobiledata As String = ""
                    For i As Integer = 0 To MobileClockFile.Count - 1
                        If Not mobiledata = "" Then
                            mobiledata &= vbNewLine
                        End If
                        mobiledata &= MobileClockFile(i)
                    Next
                    Using ms As New MemoryStream(System.Text.Encoding.ASCII.GetBytes(mobiledata), writable:=False)
                        EmailMsg.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment("MobileClockFile_FileName.ass.txt", ms))
                        ms.Close()
                    End Using
                    #End Region
                    ' The message goes out through the email API under the session username, after
                    ' all three attachments have been added.
                    EmailUtilsv2_0.modAPIEmailsv2_0.Send(BridaToAPIv2_0, Cloud.Session.modSession.Username, EmailMsg, "", 0)
                End If
            End If
        Catch ex As Exception
            ' Nothing do we care if it does not go, Prob is Email size after Render. Seems about 5MB ?
        End Try

    End Sub
End Module
End Namespace
