' Builds an audit report of published roster shift changes for chosen sites, a date range and,
' optionally, chosen staff. LoadSteps sets up the wizard steps that collect these choices, and its
' event handlers keep the period and staff selectors fed with the current site list. GetData turns
' the selections into pipe-delimited strings and runs the stored procedure through
' GetReportFromSportal. ConvertData then reshapes each returned row, including its JSON old/new
' split data, into dtReportDetails, which MakeDatatable must create first. Finally GetData sets
' the grouping columns and TitleValuesChanged puts the date range into the title.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster

Namespace WelroDex
Public Class frmRGPublishedChangeAuditByEmployee
    ''' <summary>
    ''' Report id and title, copied into the base ReportID and ReportTitle when the form loads.
    ''' </summary>
    Dim RGID As String
    Dim RGTitle As String
    Public SrPeriodSel As frmRGDateRangeOrPeriodSelection
    Dim SelSiteList As frmRGSiteListSelection
    ''' <summary>
    ''' Output table of the report; MakeDatatable replaces it on each GetData call and ConvertData
    ''' fills it.
    ''' </summary>
    Dim dtReportDetails As DataTable
    Dim SitesSelList As frmRGSiteListSelection
    Dim SelRoster As frmRGStaffSelection
    Dim dtGridData As DataTable
    Dim InStaffList As SortedList(Of String, clStaff)
    Dim SiteSelStaff As SortedList(Of String, String)
    Dim Groups As SortedList(Of String, clGroups)
    Dim GarviDexList As SortedList(Of String, ObsaTo.Core.GarviDexSettings)
    Dim DeptList As List(Of String)
    Dim SelDeptList As frmRGDeptSelection
    Dim Filelist As SortedList(Of String, clsSiteFiles)

    ''' <summary>
    ''' Every collector and collection is created here, before InitializeComponent, so LoadSteps and
    ''' the event handlers find them already in place.
    ''' </summary>
    Sub New()
        MyBase.New()
        RGID = "302"
        RGTitle = "Published Shift Changes Audit By User"

        SrPeriodSel = New frmRGDateRangeOrPeriodSelection
        SelSiteList = New frmRGSiteListSelection
        dtReportDetails = New DataTable
        SitesSelList = New frmRGSiteListSelection
        SelRoster = New frmRGStaffSelection
        dtGridData = New DataTable
        InStaffList = New SortedList(Of String, clStaff)
        SiteSelStaff = New SortedList(Of String, String)
        Groups = New SortedList(Of String, clGroups)
        GarviDexList = New SortedList(Of String, ObsaTo.Core.GarviDexSettings)
        DeptList = New List(Of String)
        SelDeptList = New frmRGDeptSelection
        Filelist = New SortedList(Of String, clsSiteFiles)

        InitializeComponent()
    End Sub

#Region "Form Setup Load and Steps"
    ''' <summary>
    ''' Passes the selected sites to the staff selector only while its staff checkbox is ticked;
    ''' when it is not ticked the selector keeps whatever site list it had.
    ''' </summary>
    Public Sub LoadStaff()
        If SelRoster.ucchkSelStaff.Checked(False) Then
            SelRoster.SiteList = SitesSelList.SelectedSitesGarviDexList
        End If
    End Sub

    Private Sub frmRGPublishedChangeAuditByEmployee_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading stays True only while the form is skinned and the report id and title are set;
        ' DoNotDatabind is set before the flag is cleared.
        Loading = True
        ReportID = RGID
        ReportTitle = RGTitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        DoNotDatabind = True
        Loading = False
    End Sub

    ''' <summary>
    ''' The period picker is offered only when exactly one site is selected. With two sites, or
    ''' none, it is hidden and only the date range applies.
    ''' </summary>
    Public Sub LoadPeriods()
        If SitesSelList.SelectedSitesListCount(False) <> 1 Then
            SrPeriodSel.ShowPeriodSel = False
        Else
            SrPeriodSel.ShowPeriodSel = True
            SrPeriodSel.SiteList = SitesSelList.SelectedSitesGarviDexList
        End If
    End Sub

    Public Overrides Sub LoadSteps()
        ' AddStep returns the index of the new step, and that index is reused at once to attach
        ' the matching collector.
        Dim GridStep As Integer = -1

        GridStep = AddStep("Sites", "Select Sites", 0, Nothing)

        AddCollectorToStep(GridStep, SitesSelList, DockStyle.Fill)

        GridStep = AddStep("Date Range", "Select Date Range", 1, Nothing)

        AddCollectorToStep(GridStep, SrPeriodSel, DockStyle.Fill)

        ' Any change in the site grid re-runs LoadPeriods, so the period picker's visibility
        ' follows the current site count.
        AddHandler SitesSelList.GridSelectionChanged, AddressOf LoadPeriods

        GridStep = AddStep("Select Staff", "Select Staff", 2, Nothing)

        AddCollectorToStep(GridStep, SelRoster, DockStyle.Fill)

        AddHandler SelRoster.ucchkSelStaff.CheckedChanged, AddressOf LoadStaffSel

        ' The default range runs from 14 days back to 28 days ahead, a 42-day window.
        SrPeriodSel.dtpStart.Value = Now.AddDays(-14)
        SrPeriodSel.dtpEnd.Value = Now.AddDays(28)

        AddHandler SelDeptList.ucchkSelDept.CheckedChanged, AddressOf LoadDepts
    End Sub

    ''' <summary>
    ''' UpdateNeeded mirrors the staff checkbox. The site list is pushed only when the box becomes
    ''' ticked, so the staff choices are built from the sites selected at that moment.
    ''' </summary>
    Public Sub LoadStaffSel(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If Sender Is SelRoster.ucchkSelStaff Then
            SelRoster.UpdateNeeded = SelRoster.ucchkSelStaff.Checked(False)
            If SelRoster.UpdateNeeded Then
                SelRoster.SiteList = SitesSelList.SelectedSitesGarviDexList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as LoadStaffSel for the department selector; a call from any other sender
    ''' unticks the department checkbox instead.
    ''' </summary>
    Public Sub LoadDepts(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        If Sender Is SelDeptList.ucchkSelDept Then
            SelDeptList.UpdateNeeded = SelDeptList.ucchkSelDept.Checked(False)
            If SelDeptList.UpdateNeeded Then
                SelDeptList.SiteList = SitesSelList.SelectedSitesGarviDexList
            End If
        Else
            SelDeptList.ucchkSelDept.Checked(False) = False
        End If
    End Sub

#End Region


#Region "Report Creation"

    ''' <summary>
    ''' Joins the selected site keys with pipes. For sites A and B the loop builds |A||B|; trimming
    ''' drops the last bar, and rewrapping gives ||A||B|, the form sent to the stored procedure.
    ''' </summary>
    Private Function GetSiteSelList() As String
        Dim tmpStr As String
        tmpStr = ""
        Dim Tot As Integer = SitesSelList.SelectedSitesListCount(False) - 1
        Dim ctr As Integer = 0
        Dim Site As String
        While ctr <= Tot
            Site = SitesSelList.SelectedSitesList(True).Keys.Item(ctr)
            tmpStr &= "|" & Site & "|"
            ctr += 1
        End While
        ' With no sites the string is empty, and returning here keeps Strings.Left from being
        ' asked for a length of -1, which it rejects.
        If tmpStr = "" Then
            Return tmpStr
        End If
        tmpStr = Strings.Left(tmpStr, Len(tmpStr) - 1)
        tmpStr = "|" & tmpStr & "|"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Builds the same pipe-wrapped form as GetSiteSelList from the staff keys chosen per site,
    ''' walking sites in selection order. Sites with no entry in SelectedStaff add nothing, and an
    ''' empty result makes GetReportFromSportal leave out the staff filter.
    ''' </summary>
    Private Function GetSelStaff() As String
        Dim tmpStr As String

        tmpStr = ""

        Dim strSite As String
        Dim st As String
        Dim StaffCnt As Integer
        Dim ctr As Integer
        Dim StaffTot As Integer

        If SelRoster.SelectedStaff.Count > 0 Then
            Dim tot As Integer = SitesSelList.SelectedSitesList(False).Count - 1
            ctr = 0
            While ctr <= tot
                strSite = SitesSelList.SelectedSitesList(True).Keys.Item(ctr)
                If SelRoster.SelectedStaff.ContainsKey(strSite) Then
                    StaffTot = SelRoster.SelectedStaff.Item(strSite).Count - 1
                    StaffCnt = 0
                    While StaffCnt <= StaffTot
                        st = SelRoster.SelectedStaff.Item(strSite).Item(StaffCnt)
                        tmpStr &= "|" & st & "|"
                        StaffCnt += 1
                    End While
                End If
                ctr += 1
            End While
        End If

        If tmpStr = "" Then
            Return tmpStr
        End If
        tmpStr = Strings.Left(tmpStr, Len(tmpStr) - 1)
        tmpStr = "|" & tmpStr & "|"

        Return tmpStr
    End Function

    ''' <summary>
    ''' Checks one wizard tab: 0 needs at least one site, 1 needs the start date on or before the
    ''' end date, 2 needs a department when the department checkbox is ticked. Other indexes pass.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim ErrStr As String
        Dim ErrList As New List(Of String)

        Dim ValidInfo As Boolean = True

        Select Case TabIndex
            Case 0
                If SitesSelList.SelectedSitesListCount(False) = 0 Then
                    ErrList.Add("Please select at least one site.")
                    ValidInfo = False
                End If
            Case 1
                ValidInfo = Date.Compare(SrPeriodSel.dtpStart.Value, SrPeriodSel.dtpEnd.Value) <= 0
                If Not ValidInfo Then
                    ErrList.Add("The start date must not be after the end date.")
                    ValidInfo = False
                End If
            Case 2
                If SelDeptList.ucchkSelDept.Checked(False) Then
                    If SelDeptList.SelectedDept.Count = 0 Then
                        ErrList.Add("Please select at least one department.")
                        ValidInfo = False
                    End If
                End If
        End Select

        ' The result depends only on whether any message was collected, so this replaces the
        ' values set inside the cases.
        ValidInfo = ErrList.Count = 0
        ErrStr = ""
        For Each ErrMsg As String In ErrList
            ErrStr = ErrStr & ErrMsg & vbNewLine
        Next

        ' All messages are joined with newlines and shown in a single exclamation dialog.
        If ErrStr <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrStr, MsgBoxStyle.Exclamation, Nothing)
        End If
        Return ValidInfo
    End Function

    ''' <summary>
    ''' Column names here must match the names ConvertData writes and GridActions.addColumn refers
    ''' to in GetData.
    ''' </summary>
    Public Sub MakeDatatable()
        dtReportDetails = New DataTable
        With dtReportDetails
            .Columns.Add("Site")
            .Columns.Add("Roster")
            .Columns.Add("Shift Date")
            .Columns.Add("From Shift")
            .Columns.Add("From Shift Date")
            .Columns.Add("Original Shifts")
            .Columns.Add("New Shifts")
            .Columns.Add("Changed By")
            .Columns.Add("From")
            .Columns.Add("Published")
            .Columns.Add("Roster Date")
            .Columns.Add("Process")
            .Columns.Add("Reason")
        End With
    End Sub

    Function GetReportFromSportal(ByVal strSiteList As String, ByVal firstdate As String, ByVal lastdate As String, ByVal SelectedStaff As String) As DataTable

        Dim tmpStr As String
        tmpStr = ""

        tmpStr += " exec [spRptPublishedShiftChangeAudit]'" & Replace(strSiteList, "'", "''") & "','" & firstdate & "','" & lastdate
        If SelectedStaff <> "" Then
            tmpStr += "', @SelectedStaff='" & Replace(SelectedStaff, "'", "''")
        End If
        tmpStr += "'"

        Return Get_SportalTable(tmpStr)

    End Function

    ''' <summary>
    ''' Runs one full report pass: rebuild the output table, query with the current selections,
    ''' convert the rows, then set up the grouping columns and the title.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        ' The GarviDex and Access settings are copied here and written back at the end of this
        ' function. The early return for an empty result skips that write-back.
        Dim LochInCopy As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
        Dim AccessCopy As clAccess = _comodMain.Clone(_comodFiles.Access)

        Dim SelSiteList As String
        Dim SelStaff As String

        Dim dte As Date

        Dim StDate As String
        Dim EndeDate As String

        Dim dtdata As DataTable

        MakeDatatable()

        dte = SrPeriodSel.dtpStart.Value
        ' Both dates are sent as day/month/year text, the same format TitleValuesChanged shows.
        StDate = dte.ToString("dd/MM/yyyy")
        dte = SrPeriodSel.dtpEnd.Value
        EndeDate = dte.ToString("dd/MM/yyyy")

        SelSiteList = GetSiteSelList()
        SelStaff = GetSelStaff()
        dtdata = GetReportFromSportal(SelSiteList, StDate, EndeDate, SelStaff)

        ' A missing or empty result returns the freshly made, empty table, so the grid still gets
        ' the right columns.
        If dtdata Is Nothing OrElse dtdata.Rows.Count <= 0 Then
            Return dtReportDetails
        End If

        ConvertData(dtdata)
        _comodLockForm.ForceReEnableControls(Nothing)

        ' Site groups rows and starts a new page per site, and Roster groups within it. Roster
        ' Date and Process are kept private, and Roster Date is also hidden.
        With GridActions.addColumn("Site", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = True
            .GroupBy = True
        End With

        With GridActions.addColumn("Roster", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = True
        End With

        With GridActions.addColumn("Roster Date", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .Visible = False
            .PageBreak = False
            .GroupBy = False
            .IsPrivate = True
        End With

        With GridActions.addColumn("Process", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .PageBreak = False
            .GroupBy = False
            .IsPrivate = True
        End With

        GridActions.ShowGrandTotal = True
        _ReportGroup.ShowGroups = True
        _ReportGroup.FilterRow = True
        TitleValuesChanged(Nothing, Nothing)

        _comodFiles.GarviDex = _comodMain.Clone(LochInCopy)
        _comodFiles.Access = _comodMain.Clone(AccessCopy)
        Return dtReportDetails
    End Function

    ''' <summary>
    ''' Shape of the JSON held in the OldNew column: the splits before and after a published change.
    ''' </summary>
    Public Class OldNewSplits
        Public RosterStart As DateTime
        Public RosterEnd As DateTime
        Public OrigSplits As List(Of ObsaTo.Core.Roster.Split)
        Public NewSplits As List(Of ObsaTo.Core.Roster.Split)

        ''' <summary>
        ''' Both split lists start out empty, so the loops in ConvertData can read Count on them.
        ''' </summary>
        Public Sub New()
            OrigSplits = New List(Of ObsaTo.Core.Roster.Split)
            NewSplits = New List(Of ObsaTo.Core.Roster.Split)

            OrigSplits = New List(Of ObsaTo.Core.Roster.Split)
            NewSplits = New List(Of ObsaTo.Core.Roster.Split)
        End Sub
    End Class

    ''' <summary>
    ''' Maps each source row into dtReportDetails. Names are joined as first and last name, and the
    ''' split lists become one text line per split.
    ''' </summary>
    Function ConvertData(ByVal tmpData As DataTable) As DataTable

        Dim u As New Utils
        Dim CurrentRow As DataRow

        Dim FirstName As String
        Dim LastName As String
        Dim PublishOldNewInfo As OldNewSplits
        Dim oldInfo As String
        Dim NewInfo As String
        Dim OrigSplit As ObsaTo.Core.Roster.Split
        Dim NewSplit As ObsaTo.Core.Roster.Split
        Dim tspan As TimeSpan

        For CurRow As Integer = 0 To tmpData.Rows.Count - 1

            CurrentRow = dtReportDetails.NewRow
            CurrentRow.Item("Roster Date") = tmpData.Rows(CurRow).Item("Date")
            CurrentRow.Item("Site") = tmpData.Rows(CurRow).Item("Site")

            FirstName = CStr(u.DBValue(tmpData.Rows(CurRow).Item("StaffName")))
            LastName = CStr(u.DBValue(tmpData.Rows(CurRow).Item("StaffSurname")))
            CurrentRow.Item("Roster") = FirstName & " " & LastName

            CurrentRow.Item("Shift Date") = tmpData.Rows(CurRow).Item("ShiftDate").ToString
            CurrentRow.Item("Process") = tmpData.Rows(CurRow).Item("Progress").ToString()
            CurrentRow.Item("From Shift") = tmpData.Rows(CurRow).Item("Shift")
            CurrentRow.Item("From Shift Date") = tmpData.Rows(CurRow).Item("FromDate").ToString()

            ' The OldNew value is cast to String and deserialised into OldNewSplits for this row.
            PublishOldNewInfo = ObsaTo.Core.JSONDeserialise(Of OldNewSplits)(CStr(tmpData.Rows(CurRow).Item("OldNew")))

            oldInfo = ""
            For i As Integer = 0 To PublishOldNewInfo.OrigSplits.Count - 1
                OrigSplit = PublishOldNewInfo.OrigSplits(i)
                tspan = OrigSplit.EndTime - OrigSplit.StartTime

                ' Splits with no positive length are left out; a 09:00 to 09:00 split has 0
                ' minutes and adds nothing.
                If tspan.TotalMinutes > 0 Then
                    If i > 0 Then oldInfo &= vbNewLine
                    ' Each line reads start-end,Department,Role, with both times written as
                    ' dd-MMM-yyyy HH:mm.
                    oldInfo &= Format(OrigSplit.StartTime, "dd-MMM-yyyy HH:mm") & "-" & Format(OrigSplit.EndTime, "dd-MMM-yyyy HH:mm") & "," & OrigSplit.Department & "," & OrigSplit.Role
                End If
                OrigSplit = Nothing
            Next
            CurrentRow.Item("Original Shifts") = oldInfo

            NewInfo = ""
            For NewSplitCount As Integer = 0 To PublishOldNewInfo.NewSplits.Count - 1
                NewSplit = PublishOldNewInfo.NewSplits(NewSplitCount)

                tspan = NewSplit.EndTime - NewSplit.StartTime

                If tspan.TotalMinutes > 0 Then
                    If NewSplitCount > 0 Then NewInfo &= vbNewLine
                    NewInfo &= Format(NewSplit.StartTime, "dd-MMM-yyyy HH:mm") & "-" & Format(NewSplit.EndTime, "dd-MMM-yyyy HH:mm") & "," & NewSplit.Department & "," & NewSplit.Role
                End If
                NewSplit = Nothing
            Next
            CurrentRow.Item("New Shifts") = NewInfo

            CurrentRow.Item("Changed By") = tmpData.Rows(CurRow).Item("ChangedBy")

            ' From is blank when PublishedOn is null. Otherwise a source value of NULL becomes
            ' From and VAC becomes Vacation, both compared without regard to case; any other value
            ' leaves the cell unset.
            If IsDBNull(tmpData.Rows(CurRow).Item("PublishedOn")) Then
                CurrentRow.Item("From") = ""
            ElseIf tmpData.Rows(CurRow).Item("From").ToString.ToUpper = "NULL" Then
                CurrentRow.Item("From") = "From"
            ElseIf tmpData.Rows(CurRow).Item("From").ToString.ToUpper = "VAC" Then
                CurrentRow.Item("From") = "Vacation"
            End If

            CurrentRow.Item("Published") = tmpData.Rows(CurRow).Item("PublishedOn")
            CurrentRow.Item("Reason") = tmpData.Rows(CurRow).Item("Reason")

            ' A row is kept only if at least one side has a split of positive length; a change
            ' with no such split on either side is dropped.
            If oldInfo <> "" OrElse NewInfo <> "" Then
                dtReportDetails.Rows.Add(CurrentRow)
            End If
        Next

        Return dtReportDetails
    End Function

#End Region

#Region "Titles"
    ''' <summary>
    ''' Appends the date range to the base report name, giving the name, then " : ", the start date,
    ''' " to " and the end date, each written dd/MM/yyyy.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim RepTitle As String = Me.BaseReportName
        Dim enddt As String
        Dim strdte As String
        Dim dte As Date

        dte = SrPeriodSel.dtpStart.Value
        strdte = dte.ToString("dd/MM/yyyy")

        dte = SrPeriodSel.dtpEnd.Value
        enddt = dte.ToString("dd/MM/yyyy")

        RepTitle = RepTitle & " : " & strdte & " to " & enddt

        ReportTitle = RepTitle
    End Sub
#End Region

End Class
End Namespace
