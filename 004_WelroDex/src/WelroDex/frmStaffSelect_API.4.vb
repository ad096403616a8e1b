' Adds one staff member as a row in the lvwStaff list view, filling its columns and colouring it
' from availability and linked-site rosters for the current roster day. The row is built with
' placeholder subitems first so that later steps can write into columns 4 and 5 by index. Local
' availability in _comodFiles.Avail is checked first. Linked sites' availability is used only when
' no local entry matched and access includes availability. Each linked site's roster for DayIndex
' is then searched, and the first site with a shift stops the search. All of this reads the shared
' CurrentDay and DayIndex values.
Imports ObsaTo
Imports System.ServiceModel
Imports WelroDex.SolriNia

Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form


#Region "API 2.2 Functions"
    ''' <summary>
    ''' isMissingStaff paints the row red on white before availability is read, so any later
    ''' availability or shift colouring replaces that marking; isSelected is applied only after
    ''' every column is filled.
    ''' </summary>
    Private Sub PopulateStaffRow(ByVal staffMember As clStaff.Entry, ByVal isSelected As Boolean, ByVal isMissingStaff As Boolean)
        ' The staff code becomes the item's Name, so the row can be found by key later even though
        ' its visible text is the formatted full name.
        Dim lvwItem As ListViewItem = lvwStaff.Items.Add(staffMember.FullName(Not IsLoaded, True, False, False))
        With lvwItem
            .Name = staffMember.Code

            'PayGroup for this staff member will occupy listviewsubitem #1
            .SubItems.Add(staffMember.PayGroup)

            'PayLevel will occupy listviewsubitem #2, only for users allowed to see it
            If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                ' A blank is still added when pay level is hidden, so every row has the same
                ' subitem count and columns 4 and 5 keep their positions.
                .SubItems.Add("")
            ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse Not RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(staffMember) Then
                ' Admin-financial users always see pay level; other financial users see it unless
                ' the helper marks this staff member as hidden from non-admins.
                .SubItems.Add(staffMember.PayLevel)
            Else
                .SubItems.Add("")
            End If

            ' Subitem #3 is only a blank placeholder, which keeps the availability text at index
            ' 4.
            .SubItems.Add("")

            'Avail will occupy listviewsubitem #4
            .SubItems.Add("")

            'Colour missing staff
            If isMissingStaff Then .BackColor = Color.White
            ' This colour can be replaced by the availability Case Else below, which resets the
            ' row to black on white.
            If isMissingStaff Then .ForeColor = Color.Red
        End With

        ' Set only by the five named availability types; Case Else leaves it False, so linked-site
        ' availability is still consulted in that case.
        Dim availFound As Boolean = False

        'For every avail for every staff
        For Each availEntry As clAvailability.Entry In _comodFiles.Avail
            ' Converting to the short date string and back drops the time part, so the range test
            ' compares whole days; an entry ending at 17:00 on the roster day still covers a
            ' midnight CurrentDay.
            Dim availStart As Date = CDate(availEntry.StartDate.ToShortDateString())
            Dim availEnd As Date = CDate(availEntry.EndDate.ToShortDateString())

            'Checks if avail staffcode is the same as the staffcode comparison
            If availEntry.StaffCode = staffMember.Code Then

                'Finds if the avail dates encapsulate the current roster date
                If availStart > CurrentDay OrElse availEnd < CurrentDay Then Continue For

                'Find entry for the day of the week - enabling recognition of fortnightly cycles
                Dim availDay As clAvailability.clDay = availEntry.rawDays(DayIndex Mod If(availEntry.FortnightlyCycle, 14, 7))
                ' The day was chosen with DayIndex Mod 7, or Mod 14 for fortnightly entries:
                ' DayIndex 9 reads rawDays(2) weekly but rawDays(9) fortnightly.
                Dim availType As enmAvailTypes = availDay.AvailabilityType

                ' Every matching entry overwrites the colours and column-4 text, so the last
                ' matching entry in the collection decides what is shown. Writes go through
                ' Items(Count - 1), which is this row while new items land at the end of the list.
                Select Case availType
                    Case enmAvailTypes.NOT_AT_ALL
                        lvwItem.BackColor = Color.Red
                        lvwItem.ForeColor = Color.White
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(677082)
                        availFound = True
                    Case enmAvailTypes.BEFORE
                        lvwItem.BackColor = Color.Orange
                        lvwItem.ForeColor = Color.Black
                        ' BEFORE and AFTER show only the span's start time after their message;
                        ' BETWEEN and OUTSIDE show start, a separator message and end.
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806604) & availDay.Span.StartTime.ToString()
                        availFound = True
                    Case enmAvailTypes.AFTER
                        lvwItem.BackColor = Color.Yellow
                        lvwItem.ForeColor = Color.Black
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806584) & availDay.Span.StartTime.ToString()
                        availFound = True
                    Case enmAvailTypes.BETWEEN
                        lvwItem.BackColor = Color.Yellow
                        lvwItem.ForeColor = Color.Black
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806626) & availDay.Span.StartTime.ToString() & StringTable.StringTable.GetMessageText(25248) & availDay.Span.EndTime.ToString()
                        availFound = True
                    Case enmAvailTypes.OUTSIDE
                        lvwItem.BackColor = Color.Orange
                        lvwItem.ForeColor = Color.Black
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806650) & availDay.Span.StartTime.ToString() & StringTable.StringTable.GetMessageText(25248) & availDay.Span.EndTime.ToString()
                        availFound = True
                    Case Else
                        lvwItem.BackColor = Color.White
                        lvwItem.ForeColor = Color.Black
                        ' A later entry of another type can clear text set by an earlier one,
                        ' while availFound stays True.
                        lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = ""
                End Select

                availDay = Nothing
            End If
        Next

        'Site details will occupy listviewsubitem #5
        lvwItem.SubItems.Add("")

        'Look for this staff member at each linked site
        For siteIndex As Int32 = 0 To App.RosterHelpers.RosterEntries.Count - 1
            ' An empty code means the staff member was not found at this site, and the site is
            ' skipped entirely, including its roster.
            Dim siteStaffCode As String = ""

            ' Under a centralised payroll bureau, staff codes are shared across sites and used as
            ' they are. Otherwise the match goes through the external payroll code, so staff
            ' without one are never found at linked sites.
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                siteStaffCode = staffMember.Code
            ElseIf staffMember.ExternalPayrollCode <> "" Then
                Dim siteStaffIndex As Int32 = App.RosterHelpers.RosterEntries(siteIndex).Staff.IndexOfExternalPayrollCode("", staffMember.ExternalPayrollCode, False)
                ' A result of -1 means no site staff record carries that external code.
                If siteStaffIndex <> -1 Then
                    siteStaffCode = App.RosterHelpers.RosterEntries(siteIndex).Staff(siteStaffIndex).Code
                End If
            End If

            If siteStaffCode = "" Then Continue For

            ' Site availability also writes the site's label into column 5. There is no Case Else
            ' here, so an unlisted type leaves the current text and colours untouched. Because the
            ' site loop keeps going, a later site's entry can overwrite an earlier one.
            If _comodFiles.Access.IncludeAvailability AndAlso Not availFound Then
                For Each siteAvail As clAvailability.Entry In App.RosterHelpers.RosterEntries(siteIndex).Availability
                    Dim siteAvailStart As Date = CDate(siteAvail.StartDate.ToShortDateString())
                    Dim siteAvailEnd As Date = CDate(siteAvail.EndDate.ToShortDateString())

                    If siteAvail.StaffCode = siteStaffCode Then

                        If siteAvailStart > CurrentDay OrElse siteAvailEnd < CurrentDay Then Continue For

                        Dim siteAvailDay As clAvailability.clDay = siteAvail.rawDays(DayIndex Mod If(siteAvail.FortnightlyCycle, 14, 7))
                        Dim siteAvailType As enmAvailTypes = siteAvailDay.AvailabilityType

                        Select Case siteAvailType
                            Case enmAvailTypes.NOT_AT_ALL
                                lvwItem.BackColor = Color.Red
                                lvwItem.ForeColor = Color.White
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(677082)
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = App.RosterHelpers.RosterEntries(siteIndex).Label
                            Case enmAvailTypes.BEFORE
                                lvwItem.BackColor = Color.Yellow
                                lvwItem.ForeColor = Color.Black
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806604) & siteAvailDay.Span.StartTime.ToString()
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = App.RosterHelpers.RosterEntries(siteIndex).Label
                            Case enmAvailTypes.AFTER
                                lvwItem.BackColor = Color.Yellow
                                lvwItem.ForeColor = Color.Black
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806584) & siteAvailDay.Span.StartTime.ToString()
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = App.RosterHelpers.RosterEntries(siteIndex).Label
                            Case enmAvailTypes.BETWEEN
                                lvwItem.BackColor = Color.Orange
                                lvwItem.ForeColor = Color.Black
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806626) & siteAvailDay.Span.StartTime.ToString() & StringTable.StringTable.GetMessageText(25248) & siteAvailDay.Span.EndTime.ToString()
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = App.RosterHelpers.RosterEntries(siteIndex).Label
                            Case enmAvailTypes.OUTSIDE
                                lvwItem.BackColor = Color.Yellow
                                lvwItem.ForeColor = Color.Black
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(4).Text = StringTable.StringTable.GetMessageText(806650) & siteAvailDay.Span.StartTime.ToString() & StringTable.StringTable.GetMessageText(25248) & siteAvailDay.Span.EndTime.ToString()
                                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = App.RosterHelpers.RosterEntries(siteIndex).Label
                        End Select

                        siteAvailDay = Nothing
                    End If
                Next
            End If

            'Find the staff member's row in the site's roster for the current day
            Dim rowIndex As Int32 = App.RosterHelpers.RosterEntries(siteIndex).Roster.rawDays(DayIndex).Rows.IndexOf(siteStaffCode)

            ' A row with zero splits counts as no shift, so only staff actually working at the
            ' site that day take this branch.
            If rowIndex <> -1 AndAlso App.RosterHelpers.RosterEntries(siteIndex).Roster.rawDays(DayIndex).Rows(rowIndex).Splits.Count > 0 Then
                ' The shift runs from the first split's start to the last split's end, with both
                ' times turned into full dates on the site roster's start date plus DayIndex.
                Dim shiftStart As Date = App.RosterHelpers.RosterEntries(siteIndex).Roster.rawDays(DayIndex).Rows(rowIndex).Splits(0).Span.StartTime.ToDate(App.RosterHelpers.RosterEntries(siteIndex).Roster.RosterStartDate.AddDays(DayIndex), False)
                Dim shiftEnd As Date = App.RosterHelpers.RosterEntries(siteIndex).Roster.rawDays(DayIndex).Rows(rowIndex).Splits(App.RosterHelpers.RosterEntries(siteIndex).Roster.rawDays(DayIndex).Rows(rowIndex).Splits.Count - 1).Span.EndTime.ToDate(App.RosterHelpers.RosterEntries(siteIndex).Roster.RosterStartDate.AddDays(DayIndex), False)
                ' Both ends use the same format string from the message table, joined by the
                ' separator message also used for availability spans.
                Dim shiftText As String = Format(shiftStart, StringTable.StringTable.GetMessageText(255326)) & StringTable.StringTable.GetMessageText(25248) & Format(shiftEnd, StringTable.StringTable.GetMessageText(255326))

                ' Shift details replace any site-availability label already in column 5 and turn
                ' the row yellow, overriding availability colouring.
                lvwStaff.Items(lvwStaff.Items.Count - 1).SubItems(5).Text = shiftText & StringTable.StringTable.GetMessageText(189260) & App.RosterHelpers.RosterEntries(siteIndex).Label
                lvwItem.BackColor = Color.Yellow
                lvwItem.ForeColor = Color.Black
                ' The first site in RosterEntries order with a shift wins; later sites are not
                ' checked for either availability or roster.
                Exit For
            End If
        Next

        ' Selection is set last, after all subitems and colours are in place.
        If isSelected Then
            lvwItem.Selected = True
        End If
    End Sub
#End Region

End Class
End Namespace
