' Lists the sites whose timesheets fall due in the pay period ending on a chosen date, colours
' each by timesheet status, and lets the user tick or untick them by status group. On load the
' date picker is moved back to the latest period-ending weekday, and only then is FillStoreList
' attached to its change event. FillStoreList builds a settings clone with the Access sites
' appended, filters the sites by weekday and fortnight alternation, and stores each site's index
' in its item's Tag. Verifystores then fetches original and payroll statuses, and SetStoreColour
' paints each item. The status checkboxes select items by matching background colour, so the
' colours also act as the status record, and InfoChanged is raised after the list or the ticks
' change.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings

Imports WelroDex.Cloud.Session
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmRGTimeSheetSiteInPayPeriod   ' Lists the sites due in the pay period ending on the selected date
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The three status colours are processed (payroll submitted), submitted (original submitted),
    ''' and neither. The checkbox handler finds items by exact colour equality, so changing a colour
    ''' here also changes which items each box toggles.
    ''' </summary>
    Private _colorProcessBack As Color = Color.LightSkyBlue
    Private _colorSubmittedBack As Color = Color.LightGreen
    Private _colorOriginalBack As Color = Color.PaleVioletRed
    Public Event InfoChanged()

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmRGTimeSheetSiteInPayPeriod_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim myDate As Date = Now
        ' Weekday with Monday first returns 1..7, so minus one gives 0 for Monday through 6 for
        ' Sunday. The target is the day before the starting weekday: with StartingWeekDayIndex 0
        ' it is (0+6) Mod 7 = 6, so the picker lands on the latest Sunday, or on today if today is
        ' Sunday.
        While Not ((Microsoft.VisualBasic.DateAndTime.Weekday(myDate, FirstDayOfWeek.Monday) - 1) = (GarviDex.StartingWeekDayIndex + 6) Mod 7)
            myDate = myDate.AddDays(-1)
        End While
        dtpEndingOn.Value = myDate
        ' The handler is attached after the initial assignment, so setting the default date does
        ' not fill the list.
        AddHandler dtpEndingOn.ValueChanged, AddressOf FillStoreList
        ' The status boxes wear the same colours as the items they toggle.
        _chkSelectProcessed.BackColor = _colorProcessBack
        _chkSelectSubmitted.BackColor = _colorSubmittedBack
        _chkSelectUnSubmitted.BackColor = _colorOriginalBack
    End Sub

    Private Sub frmRGTimeSheetSiteInPayPeriod_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    Public Sub FillStoreList()

        Dim OverrideDays As Integer
        Dim date2Process As Date
        Dim endingDate As Date
        Dim lTmpGarviDexSettings As clGarviDexSettings
        Dim i As Integer, maxClient As Integer
        Dim lblOK As Boolean
        Dim myProcessOnAlternateFortnights As Boolean

        Using Delay As New DelayCursor(Me)
            Dim myDate As Date = dtpEndingOn.Value
            ' OverrideDays is the weekday index of the period's first day minus the main starting
            ' index. Weekly, starting Monday, ending Sunday: Sunday minus 6 days is Monday, index
            ' 0, so OverrideDays is 0. Ending on a Tuesday gives Wednesday, index 2, so
            ' OverrideDays is 2. It can be negative.
            OverrideDays = (Microsoft.VisualBasic.DateAndTime.Weekday(myDate.AddDays(-IIf(GarviDex.FortnightlyTimesheet, 13, 6)), FirstDayOfWeek.Monday) - 1) - GarviDex.StartingWeekDayIndex
            myProcessOnAlternateFortnights = False
            ' Formatting and reparsing drops the time part, so later comparisons are by date only.
            endingDate = CDate(Format(dtpEndingOn.Value, "yyyy-MM-dd"))
            date2Process = CDate(Format(GarviDex.CentralisedPayrollStartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6) + OverrideDays), "yyyy-MM-dd"))
            ' Before the first period end there is nothing to list, and the previous list, colours
            ' and ticks are left as they were.
            If date2Process > endingDate Then Exit Sub
            lTmpGarviDexSettings = AddAccessStoresToGarviDex()
            If lTmpGarviDexSettings.FortnightlyTimesheet Then
                ' Steps by fortnights until reaching or passing the selected date. First end on
                ' day 14 and selected day 28 lands exactly, giving the main fortnight. Selected
                ' day 21 overshoots to 28, giving the alternate fortnight.
                While date2Process < endingDate
                    date2Process = date2Process.AddDays(14)
                End While
                myProcessOnAlternateFortnights = date2Process <> endingDate
            End If
            _lvwStores.Items.Clear()
            maxClient = lTmpGarviDexSettings.Sites.Count - 1

            For i = 0 To maxClient
                lblOK = False
                ' A site is considered only if the main site or that site's own name is available
                ' in Access.
                If _comodFiles.Access.MainSiteIsAvailable Or _comodFiles.Access.SiteIsAvailable(lTmpGarviDexSettings.Sites(i).SiteName) Then
                    ' At OverrideDays 0, only sites without their own start day qualify. Otherwise
                    ' only sites with an override qualify, and their period must end on the
                    ' selected weekday.
                    If OverrideDays = 0 Then
                        lblOK = lTmpGarviDexSettings.Sites(i).OverrideStartingWeekDayIndexPlusOne = 0
                    ElseIf lTmpGarviDexSettings.Sites(i).OverrideStartingWeekDayIndexPlusOne > 0 Then
                        ' The field holds the start index plus one, so the end weekday is
                        ' (index+1+5) Mod 7. For a value of 3 (a Wednesday start, index 2) that is
                        ' 8 Mod 7 = 1, a Tuesday.
                        lblOK = (Microsoft.VisualBasic.DateAndTime.Weekday(dtpEndingOn.Value, FirstDayOfWeek.Monday) - 1) = (lTmpGarviDexSettings.Sites(i).OverrideStartingWeekDayIndexPlusOne + 5) Mod 7  ' Store has different Week start date to main store
                    End If
                    If lblOK Then
                        lblOK = False
                        ' In fortnightly mode, weekly sites pass every week, alternate-fortnight
                        ' sites pass only in the alternate week, and the rest pass only in the
                        ' main week. Weekly mode passes them all.
                        If lTmpGarviDexSettings.FortnightlyTimesheet Then
                            If lTmpGarviDexSettings.Sites(i).ProcessWeekly Then   ' Site reports every week
                                lblOK = True
                            ElseIf lTmpGarviDexSettings.Sites(i).ProcessOnAlternateFortnights Then     ' Site reports every second week
                                lblOK = myProcessOnAlternateFortnights
                            Else
                                lblOK = Not myProcessOnAlternateFortnights
                            End If
                        Else
                            lblOK = True
                        End If
                    End If
                    Clone(GarviDex)
                    Clone(_comodFiles.Access)
                    If lblOK Then
                        With _lvwStores.Items.Add(lTmpGarviDexSettings.Sites(i).FullSiteName)
                            ' Tag is the index into lTmpGarviDexSettings.Sites; Verifystores and
                            ' SetStoreColour read the site back through it.
                            .Tag = i
                            .Checked = True
                        End With
                    End If
                End If
            Next
            ' All boxes are set on to match the fully ticked list. This runs before colouring, so
            ' the status-box handler finds no item in a status colour yet.
            _chkSelectAll.Checked = True
            _chkSelectProcessed.Checked = True
            _chkSelectSubmitted.Checked = True
            _chkSelectUnSubmitted.Checked = True

            CheckSelectedStores(lTmpGarviDexSettings)
            RaiseEvent InfoChanged()
        End Using
    End Sub

    ''' <summary>
    ''' Returns a clone of GarviDex with the Access sites appended after its own, so the indices of
    ''' its existing sites are unchanged.
    ''' </summary>
    Public Function AddAccessStoresToGarviDex() As clGarviDexSettings
        Dim i As Integer, maxClient As Integer

        Dim tmpGarviDexSettings As clGarviDexSettings
        Dim myStore As clGarviDexSettings.clSite

        ' Works on a clone, so GarviDex itself is not modified by the name change or the appended
        ' sites.
        tmpGarviDexSettings = Clone(GarviDex)
        ' At the payroll bureau location the first site is left as is. Elsewhere, a blank first
        ' site name is replaced by the session Username.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then   'This is the payroll site
        ElseIf GarviDex.Sites(0).SiteName = "" Then
            tmpGarviDexSettings.Sites(0).SiteName = Username
        End If
        maxClient = _comodFiles.Access.Sites.Count - 1
        ' Each Access site maps InstallCode to Password, Username to SiteName and Name to
        ' FullSiteName. Appending keeps the original indices, which the Tag values rely on.
        For i = 0 To maxClient
            myStore = New clGarviDexSettings.clSite
            myStore.Password = _comodFiles.Access.Sites(i).InstallCode
            myStore.SiteName = _comodFiles.Access.Sites(i).Username
            myStore.Server = _comodFiles.Access.Sites(i).Server
            myStore.FullSiteName = _comodFiles.Access.Sites(i).Name
            tmpGarviDexSettings.Sites.Add(myStore)
        Next
        Return tmpGarviDexSettings
    End Function

    Private Sub CheckSelectedStores(ByVal settings As clGarviDexSettings)
        ' Messages are shown for the payroll status query.
        Verifystores(settings, True)
    End Sub

    Private Sub Verifystores(ByVal settings As clGarviDexSettings, ByVal showMessages As Boolean)

        Dim myDateTime As Date
        Dim myStore As clGarviDexSettings.clSite
        Dim CheckSeparateStores As List(Of String)
        Dim i As Integer, maxStore As Integer, x As Integer, separateIndex As Integer
        Dim strSeparatedStore As String
        Dim TimesheetStatus As TimesheetStatusList
        Dim tmpTmSt As TimesheetStatusList
        Dim TimesheetCount As Integer, itemCount As Integer

        myDateTime = CDate(Format(dtpEndingOn.Value, "yyyy-MM-dd"))

        ' The following list is the list of Individual stores to be checked
        CheckSeparateStores = New List(Of String)
        maxStore = _lvwStores.Items.Count - 1

        ' For each listed site, finds the site whose timesheet holds its payroll: itself, or the
        ' one named in SeparatePayrollForMainSite. Names are deduplicated, so a shared payroll
        ' site is queried once.
        For i = 0 To maxStore
            x = CInt(_lvwStores.Items(i).Tag)    'Returns the index of the site
            separateIndex = x
            myStore = New clGarviDexSettings.clSite
            strSeparatedStore = settings.Sites(x).SeparatePayrollForMainSite
            If strSeparatedStore = "" Then    ' No combined store
                myStore = Clone(settings.Sites(x))
            Else
                separateIndex = settings.Sites.IndexOf(strSeparatedStore)
                ' An unresolvable name stops the check with a message, and the newly added items
                ' keep their default colour.
                If separateIndex = -1 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The separate payroll site " & strSeparatedStore & " used by " & settings.Sites(x).SiteName & " could not be found.", MsgBoxStyle.Critical, Nothing)
                    Exit Sub
                End If
                myStore = Clone(settings.Sites(separateIndex))
            End If
            If Not CheckSeparateStores.Contains(myStore.SiteName) Then
                CheckSeparateStores.Add(myStore.SiteName)
            End If
        Next

        'This checks all individual sites processed / submitted status
        tmpTmSt = Nothing
        ' Original statuses are fetched without messages and payroll statuses with showMessages. A
        ' False return from either stops before any item is coloured.
        If Not ListStatus(Me, CheckSeparateStores, TimesheetType.ORIGINAL, myDateTime, tmpTmSt, False) Then Exit Sub
        TimesheetStatus = Nothing
        If Not ListStatus(Me, CheckSeparateStores, TimesheetType.PAYROLL, myDateTime, TimesheetStatus, showMessages) Then Exit Sub

        itemCount = _lvwStores.Items.Count - 1
        For TimesheetCount = 0 To itemCount
            SetStoreColour(_lvwStores.Items(TimesheetCount), tmpTmSt, TimesheetStatus, settings)
        Next

    End Sub

    ''' <summary>
    ''' Priority order: a submitted payroll timesheet marks the item processed, otherwise a
    ''' submitted original marks it submitted, otherwise it gets the unsubmitted colour. The match
    ''' key is the separate payroll site name if set, or else the site's own name, the same key
    ''' queried in Verifystores. A site naming "A" therefore shows A's status.
    ''' </summary>
    Private Sub SetStoreColour(ByRef lvi As ListViewItem, ByVal tmpTmSt As TimesheetStatusList, ByVal TimesheetStatus As TimesheetStatusList, ByVal settings As clGarviDexSettings)
        Dim x As Integer
        Dim strTimesheetID As String
        Dim maxPayroll As Integer, maxOriginal As Integer
        Dim payrollCount As Integer, originalCount As Integer

        x = CInt(lvi.Tag)
        strTimesheetID = settings.Sites(x).SeparatePayrollForMainSite
        If strTimesheetID = "" Then
            strTimesheetID = settings.Sites(x).SiteName
        End If

        maxPayroll = TimesheetStatus.Count - 1
        For payrollCount = 0 To maxPayroll
            If TimesheetStatus(payrollCount).Client = strTimesheetID Then
                If TimesheetStatus(payrollCount).IsSubmitted Then   ' Processed
                    lvi.BackColor = _colorProcessBack
                    Exit Sub
                End If
            End If
        Next

        maxOriginal = tmpTmSt.Count - 1
        For originalCount = 0 To maxOriginal
            If tmpTmSt(originalCount).Client = strTimesheetID Then
                If tmpTmSt(originalCount).IsSubmitted Then   ' Submitted
                    lvi.BackColor = _colorSubmittedBack
                    Exit Sub
                End If
            End If
        Next

        lvi.BackColor = _colorOriginalBack
    End Sub

    Private Sub _chkSelectSubmitted_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chkSelectSubmitted.CheckedChanged,
    _chkSelectUnSubmitted.CheckedChanged, _chkSelectProcessed.CheckedChanged
        Dim Col As Color

        ' The shared handler is detached while it runs and reattached afterwards.
        RemoveHandler _chkSelectProcessed.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        RemoveHandler _chkSelectSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        RemoveHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked

        If sender Is _chkSelectProcessed Then
            Col = _colorProcessBack
        ElseIf sender Is _chkSelectSubmitted Then
            Col = _colorSubmittedBack
        Else
            Col = _colorOriginalBack
        End If

        For Each i As ListViewItem In _lvwStores.Items
            ' Only items whose background exactly equals the box's colour are changed; other items
            ' keep their ticks.
            If i.BackColor = Col Then
                i.Checked = CBool(sender.checked)
            End If
        Next
        AddHandler _chkSelectProcessed.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        AddHandler _chkSelectSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        AddHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        RaiseEvent InfoChanged()
    End Sub

    Private Sub _chkSelectAll_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chkSelectAll.CheckedChanged
        ' Detaching stops each status box from running its own colour loop while this handler sets
        ' them. This handler ticks every item directly instead, and InfoChanged is raised once.
        RemoveHandler _chkSelectProcessed.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        RemoveHandler _chkSelectSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        RemoveHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked

        _chkSelectProcessed.Checked = CBool(sender.checked)
        _chkSelectSubmitted.Checked = CBool(sender.checked)
        _chkSelectUnSubmitted.Checked = CBool(sender.checked)
        For Each i As ListViewItem In _lvwStores.Items
            i.Checked = CBool(sender.checked)
        Next
        RaiseEvent InfoChanged()
        AddHandler _chkSelectProcessed.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        AddHandler _chkSelectSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
        AddHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf _chkSelectSubmitted_Checked
    End Sub
End Class
End Namespace
