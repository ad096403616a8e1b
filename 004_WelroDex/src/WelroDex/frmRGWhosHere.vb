' Builds the "Who's on Site?" report, which lists each staff member's latest clock event for today
' at the chosen sites. The user picks sites in the single wizard step, and ValidTabInfo requires
' at least one before GetData runs. GetData works in three passes. First it loads each site's
' files and today's clock block. Next it keeps the last clock of every entry, keyed by site, entry
' and department. Last it turns each kept clock into a row of the shared rgdt table and sets up
' grouping and hidden columns.
#Region " Imports "

Imports WelroDex.Cloud.Session
Imports ObsaTo.Core
Imports ObsaTo

#End Region

Namespace WelroDex
Public Class frmRGWhosHere
    Inherits frmRGBaseReport

#Region " Private Vars "
    Private sREPORTID As String = "RGWhosHere"
    ''' <summary>
    ''' The time is formatted once, when the form is constructed, so the title keeps the
    ''' construction time rather than the time the report is run.
    ''' </summary>
    Private sREPORTNAME As String = "Who's on Site?" & Format(Now, StringTable.StringTable.GetMessageText(597716))
    Private Utils As Utils

    Private frmRGSiteListSelection As frmRGSiteListSelection

    Private Staff As SortedList(Of String, clStaff)

    ''' <summary>
    ''' Replaced by MakeDataTable on every GetData call, so rows from an earlier run never carry
    ''' over.
    ''' </summary>
    Dim rgdt As DataTable = New DataTable
#End Region

#Region " Public Overrides "
    Public Sub New()
        MyBase.New()

        Utils = New Utils

        frmRGSiteListSelection = New frmRGSiteListSelection

        Staff = New SortedList(Of String, clStaff)

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loading is raised while the form is skinned and sized, and lowered once that is done.
    ''' </summary>
    Private Sub frmRGWhosHere_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Loading = True
        Me.ReportID = sREPORTID
        Me.ReportTitle = sREPORTNAME
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
    End Sub
    ''' <summary>
    ''' Registers one step and places the site selector inside it. ValidTabInfo therefore only has a
    ''' rule for tab index 0.
    ''' </summary>
    Public Overrides Sub LoadSteps()
        Dim SiteSelectionStep As Integer = -1
        SiteSelectionStep = AddStep("Site Selection", "Choose the site(s) you wish to run the report for.", 0, Nothing)
        AddCollectorToStep(SiteSelectionStep, frmRGSiteListSelection, DockStyle.Fill)
    End Sub
    ''' <summary>
    ''' Collects every missing item, shows them all in one exclamation box with one message per
    ''' line, and returns False if any were found. Other tab indexes pass unchecked.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim bValid As Boolean = True
        Dim ssMissing As List(Of String) = New List(Of String)

        Select Case TabIndex
            Case 0
                If frmRGSiteListSelection.SelectedSitesList(True).Count = 0 Then
                    ssMissing.Add(StringTable.StringTable.GetMessageText(549002))
                    bValid = False
                End If
        End Select

        ' The result is taken from the message list, so it stays correct whatever earlier branches
        ' assigned.
        bValid = (ssMissing.Count = 0)

        Dim sMessage As String = ""
        For Each smessage_loopVariable As String In ssMissing
            sMessage += smessage_loopVariable & vbNewLine
        Next
        If sMessage <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Nothing)
        End If
        Return bValid
    End Function
#End Region

#Region " Private Methods "

    ''' <summary>
    ''' The eight columns are named from string-table entries. GetData must fill rows using exactly
    ''' these entries as column keys.
    ''' </summary>
    Public Sub MakeDataTable()

        rgdt = New DataTable

        With rgdt
            .Columns.Add(StringTable.StringTable.GetMessageText(319492))
            .Columns.Add(StringTable.StringTable.GetMessageText(272256))
            .Columns.Add(StringTable.StringTable.GetMessageText(44968))
            .Columns.Add(StringTable.StringTable.GetMessageText(597756))
            .Columns.Add(StringTable.StringTable.GetMessageText(597794))
            .Columns.Add(StringTable.StringTable.GetMessageText(597824))
            .Columns.Add(StringTable.StringTable.GetMessageText(67442))
            .Columns.Add(StringTable.StringTable.GetMessageText(43298))
        End With


    End Sub
    Public Overrides Function GetData() As DataTable

        MakeDataTable()

        Dim finlst As SortedList(Of String, clsSiteFiles) = New SortedList(Of String, clsSiteFiles)
        Dim fcklst As SortedList(Of String, ClockTimes) = New SortedList(Of String, ClockTimes)
        Dim fckt As SortedList(Of String, ClockTimes.ClockTime) = New SortedList(Of String, ClockTimes.ClockTime)

        Dim ldlst As SortedList(Of String, SortedList(Of String, String)) = New SortedList(Of String, SortedList(Of String, String))

        ShowTotalsAtTop = True

        Dim sRun_As As String = modSession.Username

        Dim modGarviDex As clGarviDexSettings
        modGarviDex = _comodMain.Clone(_comodFiles.GarviDex)

        Dim Access As clAccess = _comodMain.Clone(_comodFiles.Access)

        'read in the data
        Dim count As Integer = frmRGSiteListSelection.SelectedSitesList(True).Count - 1

        ' Subsites are reported only when the checkbox is ticked and the setting allows it, but a
        ' centralised payroll bureau location always reports them.
        Dim reportAsSubsites As Boolean = frmRGSiteListSelection.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                reportAsSubsites = True
            End If
        End If

        Try
            ' When no site is selected, count is -1 and this loop does not run.
            For staffloop As Integer = 0 To count
                ShowProgress(staffloop + 1, count + 1, StringTable.StringTable.GetMessageText(551822))

                Dim coSURENAME As String = frmRGSiteListSelection.SelectedSitesList(True).Keys(staffloop)

                Dim siteFiles As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me,
                                                                                         coSURENAME,
                                                                                         modGarviDex,
                                                                                         Access)

                If Not finlst.ContainsKey(coSURENAME) Then
                    finlst.Add(coSURENAME, siteFiles)
                End If

                Dim CLOCNAME As ClockTimes = Nothing

                ' Asks for clock blocks covering only today. With subsites on, each block is
                ' replaced by its adjusted form before any filtering.
                Dim clockDates As List(Of ClockTimes) = siteFiles.Site_ListOfClockTimes(Now.Date, Now.Date)

                If reportAsSubsites Then
                    For aFillingDates As Integer = 0 To clockDates.Count - 1
                        clockDates(aFillingDates) = siteFiles.AdjustForDummysites_FromCentralised(clockDates(aFillingDates))
                    Next
                End If

                ' Walks back from the end and drops blocks that start after today, stopping at the
                ' first block that starts on or before today. Afterwards the last block is the one
                ' in use today.
                For iLOOP As Integer = clockDates.Count - 1 To 0 Step -1
                    If clockDates(iLOOP).StartDate.Date <= Now.Date Then
                        Exit For
                    End If
                    clockDates.RemoveAt(iLOOP)
                Next

                If clockDates.Count > 0 Then
                    CLOCNAME = clockDates(clockDates.Count - 1)
                    ' Only the first block stored per site key is used, and the clock-in location
                    ' map is kept alongside it under the same key.
                    If Not fcklst.ContainsKey(coSURENAME) Then
                        fcklst.Add(coSURENAME, CLOCNAME)
                        ldlst.Add(coSURENAME, siteFiles.Site_ClockinLocations)
                    End If
                End If

            Next

            _comodLockForm.ForceReEnableControls(Nothing)

            'Allocate the data
            For olf As Integer = 0 To fcklst.Keys.Count - 1
                Dim coSURENAME As String = fcklst.Keys(olf)

                Dim cofckt As ClockTimes = fcklst(coSURENAME)

                ' Only the day whose offset from StartDate lands on today is read. For example, a
                ' block starting two days ago matches at iDay = 2.
                For iDay As Integer = 0 To cofckt.Days.Count - 1

                    If cofckt.StartDate.AddDays(iDay).Date = Now.Date Then

                        For Each olp As Object In cofckt.Days(Now.Date).Entries

                            ' Late-bound call: reads the named list property of the entry and
                            ' indexes it at one less than the second named property of that list.
                            ' The result is used as the entry's most recent clock.
                            Dim lastClock As ClockTimes.ClockTime = CallByName(olp, StringTable.StringTable.GetMessageText(597858), CallType.Get, CallByName(CallByName(olp, StringTable.StringTable.GetMessageText(597858), CallType.Get), StringTable.StringTable.GetMessageText(29330), CallType.Get) - 1)

                            Dim sKey As String = ""
                            ' The key parts are recovered later by splitting on "~". Site keys and
                            ' the middle value must not contain that character, or the parts
                            ' shift.
                            sKey = coSURENAME & StringTable.StringTable.GetMessageText(33444) & CallByName(olp, StringTable.StringTable.GetMessageText(597872), CallType.Get).ToString() & StringTable.StringTable.GetMessageText(33444) & lastClock.Department

                            ' If two entries give the same key, the first clock is kept. The
                            ' sorted list also sets the final row order.
                            If Not fckt.ContainsKey(sKey) Then
                                fckt.Add(sKey, lastClock)
                            End If

                        Next olp

                    End If

                Next iDay

            Next olf

            Dim iRow As Integer = 0

            For samount As Integer = 0 To fckt.Keys.Count - 1

                Dim sSite As String = fckt.Keys(samount).Split("~")(0)
                Dim staffnosTRPIN As String = fckt.Keys(samount).Split("~")(1)
                Dim dept As String = ""

                ' A department is taken only when the key splits into exactly three parts, and a
                ' non-empty one is wrapped in string-table text.
                If fckt.Keys(samount).Split("~").Length = 3 Then
                    dept = fckt.Keys(samount).Split("~")(2)
                    If dept <> "" Then
                        dept = StringTable.StringTable.GetMessageText(16838) & dept & StringTable.StringTable.GetMessageText(16844)
                    End If
                End If

                Dim ClsFilesclock As clsSiteFiles = finlst(sSite)
                Dim siteStaffList As StaffList = ClsFilesclock.Site_Stafflist

                ' The counter moves forward before the department filter, so progress still
                ' advances for rows that are skipped.
                iRow += 1
                ShowProgress(iRow, fckt.Keys.Count, StringTable.StringTable.GetMessageText(551822))

                Dim dindx As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(siteStaffList, staffnosTRPIN, True)
                Dim staffrecord As StaffListItem
                ' Falls back to the site's own record lookup when the staff number is not in the
                ' site staff list.
                If dindx >= 0 Then
                    staffrecord = siteStaffList.Items(dindx)
                Else
                    staffrecord = ClsFilesclock.StaffRecord(staffnosTRPIN)
                End If

                ' With department restrictions on and not all departments accessible, staff
                ' outside the allowed departments produce no row.
                If ClsFilesclock.RestrictDepartments Then
                    If Not ClsFilesclock.AllDepartmentsAccessible Then
                        If Not ClsFilesclock.EmployeeInAllowedDepts(staffrecord) Then
                            Continue For
                        End If
                    End If
                End If

                If staffrecord.SiteInfo(sSite).Departments.Count > 0 Then
                    ' The first site department is placed in front. For example, department "Bar"
                    ' with an empty key department gives "Bar - ", which the Trim below turns into
                    ' "Bar -".
                    dept = staffrecord.SiteInfo(sSite).Departments(0) + " - " + dept
                End If
                dept = dept.Trim

                Dim nwstfrxdatarow As DataRow = rgdt.NewRow

                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(319492)) = ClsFilesclock.SiteName
                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(272256)) = ClsFilesclock.FullStaffName(staffnosTRPIN, False, Nothing)
                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(44968)) = dept

                If fckt.Values(samount).IsMobile Then
                    If fckt.Values(samount).MobileManualLocation <> "" Then
                        nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(597824)) = fckt.Values(samount).MobileManualLocation
                    Else
                        Dim branchdestr As String = ""
                        ' Coordinates are stored times 100000 and are shown only when both are
                        ' non-zero. For example, 5123456 becomes 51.23456.
                        If fckt.Values(samount).GPSxTimes100000 <> 0 And fckt.Values(samount).GPSyTimes100000 <> 0 Then
                            branchdestr = CompilerShims.RosterHelpers.FormatValuePair(fckt.Values(samount).GPSxTimes100000 / 100000, fckt.Values(samount).GPSyTimes100000 / 100000)
                        End If
                        nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(597824)) = branchdestr
                    End If
                    ' Mobile clocks always get the same fixed location-type text. Non-mobile
                    ' clocks show the location name when the site's map has the ID, and the raw ID
                    ' otherwise.
                    nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(597756)) = StringTable.StringTable.GetMessageText(277082)
                Else
                    Dim sLOCIDstr As String = CStr(fckt.Values(samount).LocID)
                    If ldlst(sSite).ContainsKey(sLOCIDstr) Then
                        sLOCIDstr = ldlst(sSite)(sLOCIDstr)
                    End If
                    nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(597756)) = sLOCIDstr
                End If

                Dim bendstr As String = ""

                ' Clocks that are not clock-ins get extra text added after the time.
                If Not fckt.Values(samount).IsClockIn Then
                    bendstr = StringTable.StringTable.GetMessageText(597890)
                End If

                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(597794)) = fckt.Values(samount).Time.ToString & bendstr
                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(67442)) = staffnosTRPIN
                nwstfrxdatarow.Item(StringTable.StringTable.GetMessageText(43298)) = sSite

                rgdt.Rows.Add(nwstfrxdatarow)

            Next samount
        Catch ex As Exception
            Throw ex
        End Try

        ' The site-name column groups the rows and starts a new page for each site.
        Dim col As clGRidActions.ClColumnProperties = Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        col.PageBreak = True
        col.GroupBy = True

        ' The site key and staff number columns are marked private.
        Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True
        Me.GridActions.addColumn(StringTable.StringTable.GetMessageText(67442), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        Me.GridActions.ShowGrandTotal = True

        ' Unlocks the form for the user that ran the report, whose name was captured at the start
        ' of GetData.
        CompilerShims.RosterHelpers.UnlockForm(Nothing, sRun_As, True, False)

        SetTitle()

        Return rgdt

    End Function

#End Region

#Region " Events "
    ''' <summary>
    ''' Calls the roster refresh whenever the report form closes.
    ''' </summary>
    Private Sub frmRGWhosHere_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        CompilerShims.RosterHelpers.Refresh()

    End Sub
#End Region

End Class
End Namespace
