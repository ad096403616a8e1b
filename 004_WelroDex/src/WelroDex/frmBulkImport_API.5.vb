' Supports a bulk staff import form by reading staff rows from a CSV file, fetching data from a
' remote table API and preparing the pay groups a modal selector needs. ReadStaffListFile yields a
' site-keyed list of staff-keyed items, and that nested list is the shape ShowPayGroupSelector
' expects. ShowPayGroupSelector pairs each site with the pay group batch that owns its payroll and
' gathers the fixed-hours groups from the form's award details. It opens the selector only when
' some staff item still has an empty pay group. BuildHeadingsTable makes the grid table: three
' fixed columns followed by one column for each entry in mHeadings.
Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on a non-empty import list, and passes the same list object to the dialog so it
    ''' can fill in missing pay groups.
    ''' </summary>
    Private Sub ShowPayGroupSelector(ByRef BulkImportInfo As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem)))
        If BulkImportInfo.Count > 0 Then
            Dim SBASitePayGroups As New SortedList(Of String, String) ' Site name -> PayGroup
            ' The form's award details, one set of pay groups a batch, as the selector below gets them.
            Dim Groups As SortedList(Of String, clGroups) = mAwardDetails

            Dim StfGroups As List(Of String) = New List(Of String)

            ' A site whose SeparatePayrollForMainSite is set takes its main site's PayGroupBatch.
            ' For example, if site B names site A, B maps to A's batch. A site whose named main
            ' site is not in the list is left out of the map.
            For RowIndex As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                Dim SBASiteGroupID As Integer = RowIndex
                If _comodFiles.GarviDex.Sites(RowIndex).SeparatePayrollForMainSite <> "" Then
                    SBASiteGroupID = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(RowIndex).SeparatePayrollForMainSite)
                End If

                If SBASiteGroupID <> -1 Then
                    Dim sSiteName As String = _comodFiles.GarviDex.Sites(RowIndex).SiteName
                    ' A site whose name matches this string-table text is keyed by the session
                    ' user name instead, so all such sites share one key.
                    If sSiteName = StringTable.StringTable.GetMessageText(25274) Then sSiteName = WelroDex.Cloud.Session.modSession.Username

                    ' The first site to reach a given name sets its pay group, and later
                    ' duplicates are ignored.
                    If Not SBASitePayGroups.ContainsKey(sSiteName) Then SBASitePayGroups.Add(sSiteName, _comodFiles.GarviDex.Sites(SBASiteGroupID).PayGroupBatch)
                End If
            Next

            ' Collect the groups that use fixed hours by employee
            For GrpIndex As Integer = 0 To Groups.Count - 1
                ' Walks every group in every award's Current set and keeps each fixed-hours group
                ' name once, whichever award it comes from.
                For Grp As Integer = 0 To Groups.Values(GrpIndex).Current.Groups.Count - 1
                    If Groups.Values(GrpIndex).Current.Groups(Grp).UsesFixedHoursByEmployee() Then
                        If Not StfGroups.Contains(Groups.Values(GrpIndex).Current.Groups(Grp).Name) Then
                            StfGroups.Add(Groups.Values(GrpIndex).Current.Groups(Grp).Name)
                        End If
                    End If
                Next
            Next

            ' check for staff without a pay group
            Dim bMissingPayGroup As Boolean = False
            ' Stops at the first staff item with an empty pay group, because a single such item is
            ' enough to need the selector.
            For SiteIndex As Integer = 0 To BulkImportInfo.Count - 1
                Dim sSiteKey As String = BulkImportInfo.Keys(SiteIndex)
                For StaffIndex As Integer = 0 To BulkImportInfo(sSiteKey).Count - 1
                    Dim sStaffKey As String = BulkImportInfo(sSiteKey).Keys(StaffIndex)
                    If BulkImportInfo(sSiteKey)(sStaffKey).PayGroup = "" Then
                        bMissingPayGroup = True
                        Exit For
                    End If
                Next
                If bMissingPayGroup Then Exit For
            Next

            If bMissingPayGroup Then
                ' Both selector forms get the same arguments, and the capture-in-progress flag
                ' decides which one is shown.
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    ShowDialogForOwner(New frmNewLookBulkImportPayGroupSelect(True, BulkImportInfo, mAwardDetails, SBASitePayGroups, StfGroups), Me)
                Else
                    ShowDialogForOwner(New frmBulkImportPayGroupSelect(True, BulkImportInfo, mAwardDetails, SBASitePayGroups, StfGroups), Me)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True and sets Data to the response body on success. On failure it returns False and
    ''' sets Errors, leaving Data untouched. The eur flag picks the regional host, and airtable is
    ''' appended as the query string.
    ''' </summary>
    Private Function SendWebRequest(ByVal eur As Boolean, ByVal airtable As String, ByRef Data As String, ByRef Errors As String) As Boolean

        Try
            ' Adds TLS 1.2 to the protocols already allowed rather than replacing them, and any
            ' failure to change the setting is ignored.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or System.Net.SecurityProtocolType.Tls12
        Catch
        End Try

        Dim Request As System.Net.HttpWebRequest
        Dim sAPIKey As String = _comodFiles.GarviDex.Flare.APIKey
        Dim bSuccess As Boolean

        If eur = True Then
            Request = System.Net.WebRequest.Create("https://api.eu.airtable.com/v0/YOUR_BASE_ID/Table%201?" & airtable)
        Else
            Request = System.Net.WebRequest.Create("https://api.airtable.com/v0/YOUR_BASE_ID/Table%201?" & airtable)
        End If

        ' The stored API key is sent unchanged as the Authorization header value.
        Request.Headers.Add("Authorization", sAPIKey)

        Dim Reader As System.IO.StreamReader

        Try
            Dim Response As System.Net.HttpWebResponse = Request.GetResponse
            Dim sRet As String

            Reader = New System.IO.StreamReader(Response.GetResponseStream)

            sRet = Reader.ReadToEnd
            Data = sRet

            Reader.Close()
            Response.Close()
            bSuccess = True

        Catch wx As System.Net.WebException
            ' An HTTP error status arrives as a WebException that carries the server's response,
            ' so its body becomes the error text.
            Dim Response As System.Net.HttpWebResponse = wx.Response
            If Response IsNot Nothing Then
                Reader = New System.IO.StreamReader(Response.GetResponseStream)

                Errors = Reader.ReadToEnd

                Reader.Close()
                Response.Close()
            End If
            ' Errors falls back to the exception message when there was no response or the body
            ' was empty, since Nothing also compares equal to "" here.
            If Errors = "" Then Errors = wx.Message
            bSuccess = False
        Catch ex As Exception
            Errors = ex.Message
            bSuccess = False
        End Try

        Return bSuccess

    End Function

    ''' <summary>
    ''' Returns an empty list after showing a message if the file cannot be read or any row has
    ''' fewer than eight comma-separated fields, because indexing the missing fields throws into the
    ''' outer Catch.
    ''' </summary>
    Private Function ReadStaffListFile(a_sCSVFile As String) As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        ' 0: First name
        ' 1: Surname
        ' 2: Department
        ' 3: Site name
        ' 4: Pay level and pay group
        ' 5: DOB
        ' 6: Email
        ' 7: Mobile

        Dim NewImportInfo As New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        Dim EmployeePayDetails As New ObsaTo.Core.PayDetails
        Dim GroupPayDetails As New ObsaTo.Core.PayDetails

        ' Loads the session user's employee and group pay details before any rows are parsed.
        _comodSerialise.ReadPayDetailsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, EmployeePayDetails, GroupPayDetails, True)

        ' Read in CSV details
        Try

            ' Blank entries are removed, so CRLF line endings and empty lines do not produce empty
            ' rows.
            Dim SplitTiles() As String = My.Computer.FileSystem.ReadAllText(a_sCSVFile).Split(New Char() {vbCr, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If SplitTiles.Length > 0 Then

                ' Starts at 1 to skip the header row, and any line that is exactly "EOF" is
                ' skipped.
                For I As Integer = 1 To SplitTiles.Count - 1

                    If SplitTiles(I) <> "EOF" Then
                        ' remove tabs and split the line up by its commas
                        Dim arrSplit As String() = SplitTiles(I).Replace(vbTab, "").Split(",")
                        Dim sSiteName As String = ""
                        Dim sSiteID As String = ""

                        Dim sFirstName As String = arrSplit(0).Trim
                        Dim sSurname As String = arrSplit(1).Trim
                        ' Column 4 is used both as the pay level and as the import pay group.
                        Dim sPayLevel As String = arrSplit(4).Trim
                        Dim sImportPayGroup As String = arrSplit(4).Trim
                        Dim sDOB As String = arrSplit(5).Trim
                        Dim sDepartment As String = arrSplit(2).Trim
                        Dim sEmail As String = arrSplit(6).Trim
                        Dim sMobile As String = arrSplit(7).Trim
                        Dim sPayGroup As String = ""

                        ' see if the site exists
                        If WelroDex.Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(321446) Then

                            Dim SBAIndex As Integer = _comodFiles.GarviDex.Sites.IndexOfFullSiteName(arrSplit(3))
                            Dim MainSiteIndex As Integer = SBAIndex

                            If SBAIndex <> -1 Then
                                sSiteName = _comodFiles.GarviDex.Sites(SBAIndex).SiteName

                                If _comodFiles.GarviDex.Sites(SBAIndex).SeparatePayrollForMainSite <> "" Then
                                    MainSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(SBAIndex).SeparatePayrollForMainSite)
                                End If

                                If MainSiteIndex <> -1 Then
                                    sPayGroup = _comodFiles.GarviDex.Sites(MainSiteIndex).PayGroupBatch
                                End If

                            End If

                        Else
                            Dim ListAlternate As List(Of String) = _comodFiles.GlobalSettings.GetAllSitesWithTABSEntity(arrSplit(3), True)
                            If ListAlternate.Count > 0 Then
                                sSiteName = ListAlternate(0)
                            End If

                        End If

                        ' Rows whose site cannot be resolved are dropped without any message.
                        If sSiteName <> "" Then
                            If Not NewImportInfo.ContainsKey(sSiteName) Then NewImportInfo.Add(sSiteName, New SortedList(Of String, ObsaTo.Core.StaffListItem))
                            ' sSiteID stays empty, so this duplicate check within a site compares
                            ' only first name and surname.
                            Dim sItemListKey As String = sSiteID & ChrW(61548) & sFirstName & ChrW(61548) & sSurname
                            If Not NewImportInfo(sSiteName).ContainsKey(sItemListKey) Then

                                Dim sAddPeople As New ObsaTo.Core.StaffListItem
                                sAddPeople.FirstName = sFirstName
                                sAddPeople.Surname = sSurname
                                ' An unparseable DOB leaves DOB unset, which later blocks the rate
                                ' lookup for age-based pay levels.
                                sAddPeople.DOB.Set = If(IsDate(sDOB), True, False)
                                sAddPeople.DOB.Value = If(IsDate(sDOB), CDate(sDOB), Nothing)
                                sAddPeople.PayGroup = sImportPayGroup
                                sAddPeople.PayLevel = sPayLevel
                                sAddPeople.SiteInfo(sSiteName).Departments.Add(sDepartment)
                                ' When several emails are joined by ';', only the first one is
                                ' kept.
                                If sEmail.Contains(";") Then sEmail = sEmail.Split(";"c)(0)
                                sAddPeople.Email = sEmail
                                sAddPeople.MobileNo = sMobile

                                Dim dHourlyRate As Double = 0

                                ' set the base hourly rate from the pay level
                                If sPayLevel <> "" AndAlso sImportPayGroup <> "" Then

                                    ' The rate stays 0 when the pay level or group is blank, or
                                    ' when no pay level matches.
                                    Dim PayLevelIndex As Integer = _comodFiles.PayLevels.IndexOf(sPayLevel, sImportPayGroup, sPayGroup)
                                    If PayLevelIndex <> -1 Then
                                        If _comodFiles.PayLevels(PayLevelIndex).IsAgeBased Then
                                            If sAddPeople.DOB.Set Then

                                                Dim nAge As Integer = 0
                                                Try
                                                    ' If GetAge throws, nAge stays 0, which passes the
                                                    ' check below, so the rate for age 0 is used.
                                                    nAge = New clStaff.Entry With {.DOB = sAddPeople.DOB.Value}.GetAge(Now)
                                                Catch ex As Exception

                                                End Try
                                                If nAge > -1 Then
                                                    Dim bApplyLoading As Boolean = False
                                                    Dim sLoadingDesc As String = ""

                                                    dHourlyRate = _comodFiles.PayLevels(PayLevelIndex).GetHourlyRate(nAge, "", False, bApplyLoading, sLoadingDesc)
                                                End If
                                            End If
                                        Else
                                            Dim bApplyLoading As Boolean = False
                                            Dim sLoadingDesc As String = ""

                                            dHourlyRate = _comodFiles.PayLevels(PayLevelIndex).GetHourlyRate(0, "", False, bApplyLoading, sLoadingDesc)
                                        End If
                                    End If
                                End If

                                sAddPeople.BaseHourlyRate = dHourlyRate

                                ' Add to the list if not exists
                                NewImportInfo(sSiteName).Item(sAddPeople.ExternalPayrollCode & ChrW(61548) & sAddPeople.FirstName & ChrW(61548) & sAddPeople.Surname) = sAddPeople

                            End If
                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            MessageBox.modMessageBox.Show(Me, "There was an error in attempting to read the file - please save the excel file as a CSV file and try again.", "Error Message : " & ex.Message)
            Return New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        End Try

        Return NewImportInfo

    End Function

    ''' <summary>
    ''' The first column is a Boolean defaulting to False, and the rest are strings defaulting to
    ''' "". A heading that repeats an existing column name makes DataTable throw a
    ''' DuplicateNameException.
    ''' </summary>
    Private Function BuildHeadingsTable() As DataTable

        Dim Data As New DataTable

        With Data
            .Columns.Add(CStr(LookupByIndex(322066)), GetType(Boolean)).DefaultValue = False
            .Columns.Add(CStr(LookupByIndex(43298))).DefaultValue = ""
            .Columns.Add(CStr(LookupByIndex(322082))).DefaultValue = ""

            For I As Integer = 0 To mHeadings.Count - 1
                .Columns.Add(mHeadings(I)).DefaultValue = ""
            Next
        End With

        Return Data

    End Function

End Class
End Namespace
