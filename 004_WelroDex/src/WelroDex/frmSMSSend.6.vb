' Builds the SMS recipient list for the roster week picked in cboRoster and keeps its preview
' columns in step with the typed message. Choosing a roster runs cboRoster_SelectedIndexChanged,
' which in single-day mode refills cboPublishDate with that week's seven dates, then calls
' ProcessRosterDateChange and sorts lvwMain. ProcessRosterDateChange loads or reuses a roster and
' flattens it into hours rows. It matches each row to CurrentStaff, filters it through
' IncludethisEmployee against the departments ticked in cmbChkDepts, and hands it to
' BuildSmsListItems or BuildRosterSmsSummary. lvwMain is shared state: it is cleared before each
' rebuild and rewritten by txtMessage_TextChanged.
Imports SolriNia.Core
Imports WelroDex.ClickSend
Imports WelroDex.RosterUtilsv2_0
Imports ObsaTo.Core.EasyBinary

Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits Form

    Public Sub ProcessRosterDateChange()
        Dim sllCurrentRosterDate As Date
        Dim SecondWeekOfFortnight As Boolean
        Dim hoursRoster As clHoursRoster
        Dim clRosterObject As clRoster
        Dim rosterObject_1 As SolriNia.Core.Roster
        Dim rosterObject_2 As ObsaTo.Core.Roster
        Dim rosterObject_3 As ObsaTo.Core.Roster
        Dim Ending As Integer
        Dim LaV As Integer
        Dim StaffCode As String
        Dim Found As Integer
        Dim LeadingStaffCode As String

        ' Clearing first means each roster change replaces the recipient rows rather than adding
        ' to them.
        Me.lvwMain.Items.Clear()
        sllCurrentRosterDate = CDate(cboRoster.SelectedItem)
        SecondWeekOfFortnight = False
        hoursRoster = New clHoursRoster
        If GarviDex.FortnightlyRoster Then
            ' In fortnightly mode even combo indexes are the second week of a fortnight. For
            ' example, index 2 showing the 15th is pulled back to the 8th, so the hours rows cover
            ' the whole fortnight.
            SecondWeekOfFortnight = cboRoster.SelectedIndex Mod 2 = 0
        End If
        If SecondWeekOfFortnight Then
            sllCurrentRosterDate = sllCurrentRosterDate.AddDays(-7)
        End If

        clRosterObject = New clRoster
        rosterObject_1 = New SolriNia.Core.Roster
        rosterObject_2 = New ObsaTo.Core.Roster
        rosterObject_3 = New ObsaTo.Core.Roster
        ' A roster already held in NewLookrosterObject is reused through Clone. Otherwise the
        ' roster for the date is read and converted into the printable clRoster form.
        If NewLookrosterObject IsNot Nothing Then
            clRosterObject = Clone(Of clRoster)(NewLookrosterObject)
        Else
            Dim rosterObject As SolriNia.Core.Roster = Nothing
            ReadRoster(Me, sllCurrentRosterDate, Global.App.RosterHelpers.CurrentStaff, StaffAPI, rosterObject_1, rosterObject, rosterObject_2, rosterObject_3, clRosterObject, False, False, False, True, True, False)
            clRosterObject = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(sllCurrentRosterDate, rosterObject_3)
        End If

        hoursRoster.FillFromRoster(sllCurrentRosterDate, CType(GetGroupAt(Groups, sllCurrentRosterDate), clGroups.clPayGroup), Global.App.RosterHelpers.CurrentStaff, clRosterObject, New List(Of String), GlobalSettings.Roster.SortPrintedRoster, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, False, False, True)

        ' Ending is -1 when the roster yields no rows, so the loop body never runs and the list
        ' stays empty.
        Ending = hoursRoster.Rows.Count - 1

        For LaV = 0 To Ending
            StaffCode = hoursRoster.Rows(LaV).StaffCode

            ' IndexOf returns -1 for a code missing from the current staff list, and such rows are
            ' skipped rather than indexed.
            Found = Global.App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, False)

            If Found = -1 Then
                Continue For
            End If
            If Not IncludethisEmployee(Found) Then
                Continue For
            End If
            ' The name order follows LocOpts.ShowSurnameLast, and the result is passed to the
            ' builders as the display name.
            LeadingStaffCode = Global.App.RosterHelpers.CurrentStaff(Found).FullName(Not LocOpts.ShowSurnameLast, True, False, False)

            ' Second-week rows are built for the date moved forward 7 days again, with offset 7
            ' and week-2 minutes. First-week rows use the fortnight start, offset 0 and week-1
            ' minutes. The last argument reports whether the employee has any rostered time that
            ' week.
            If SecondWeekOfFortnight Then
                If GarviDex.Custom.singleDaySMSPublishing Then
                    BuildSmsListItems(sllCurrentRosterDate.AddDays(7), hoursRoster, LaV, Global.App.RosterHelpers.CurrentStaff(Found), 7, LeadingStaffCode, hoursRoster.Rows(LaV).MinutesRosteredForWeek2(True) > 0)
                Else
                    BuildRosterSmsSummary(sllCurrentRosterDate.AddDays(7), hoursRoster, LaV, Global.App.RosterHelpers.CurrentStaff(Found), 7, LeadingStaffCode, hoursRoster.Rows(LaV).MinutesRosteredForWeek2(True) > 0)
                End If
            Else
                If GarviDex.Custom.singleDaySMSPublishing Then
                    BuildSmsListItems(sllCurrentRosterDate, hoursRoster, LaV, Global.App.RosterHelpers.CurrentStaff(Found), 0, LeadingStaffCode, GetRowMinutesForWeek1(hoursRoster.Rows(LaV), True) > 0)
                Else
                    BuildRosterSmsSummary(sllCurrentRosterDate, hoursRoster, LaV, Global.App.RosterHelpers.CurrentStaff(Found), 0, LeadingStaffCode, GetRowMinutesForWeek1(hoursRoster.Rows(LaV), True) > 0)
                End If
            End If
        Next LaV
    End Sub


    Public Sub cboRoster_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim sllCurrentRosterDate As Date

        ' A SelectedIndex of -1 means nothing is chosen, so the date is not parsed and the publish
        ' dates are left as they were.
        If GarviDex.Custom.singleDaySMSPublishing AndAlso cboRoster.SelectedIndex >= 0 Then
            sllCurrentRosterDate = Convert.ToDateTime(cboRoster.Text)
            Me.cboPublishDate.Items.Clear()
            ' Adds seven entries, the roster start date plus 0 to 6 days, formatted with a pattern
            ' from the string table.
            For x As Integer = 0 To 6
                Me.cboPublishDate.Items.Add(Format(sllCurrentRosterDate.AddDays(x), Global.StringTable.StringTable.GetMessageText(688938)))
            Next
        End If

        Me.cboPublishDate.SelectedItem = Me.cboRoster.SelectedItem
        ' This line sets the first publish date last, so it decides the final selection.
        Me.cboPublishDate.SelectedIndex = 0 'set the selected item to the first index
        ProcessRosterDateChange()
        Me.lvwMain.Sort()
    End Sub

    Public Overridable Function IncludethisEmployee(ByVal StaffIndex As Integer) As Boolean
        Dim ReturnVar As Boolean
        Dim StaffCode As String
        Dim DeptList As List(Of String)
        Dim IncludeList As List(Of String)
        Dim HighestItem As Integer

        ' Filtering applies only when departments are in use and some exist. Otherwise every
        ' employee is included, which matches the condition that shows the departments panel.
        If Depts.Use AndAlso Depts.Items.Count > 0 Then
            StaffCode = Global.App.RosterHelpers.CurrentStaff(StaffIndex).Code

            DeptList = Global.RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, StaffCode)
            IncludeList = New List(Of String)
            HighestItem = Me.cmbChkDepts.SelectedItems.Count - 1
            For LaV As Integer = 0 To HighestItem
                IncludeList.Add(Me.cmbChkDepts.SelectedItems(LaV).ToString)
            Next

            ' An employee passes when at least one of their departments is among the ticked
            ' entries.
            If Global.RosterComparisons.RosterComparison.HasCommonItems(DeptList, IncludeList) Then
                ReturnVar = True
            Else
                ReturnVar = False
            End If
        Else
            ReturnVar = True
        End If

        Return ReturnVar
    End Function


    ''' <summary>
    ''' Ticks every row currently in lvwMain. UncheckAllListItems below is its mirror.
    ''' </summary>
    Private Sub CheckAllListItems(sender As Object, e As EventArgs)
        Dim T As Integer
        For T = 0 To lvwMain.Items.Count - 1
            lvwMain.Items.Item(T).Checked = True
        Next
    End Sub

    Private Sub UncheckAllListItems(sender As Object, e As EventArgs)
        Dim T As Integer
        For T = 0 To lvwMain.Items.Count - 1
            lvwMain.Items.Item(T).Checked = False
        Next
    End Sub

    Public Sub txtMessage_TextChanged(sender As Object, e As EventArgs)
        ' One SMSMessage is built from the current text and shared by every row, so all rows show
        ' the same message and usage count.
        Dim ReterunThis As SMSMessage = New SMSMessage("", txtMessage.Text)
        Dim LastIndex As Integer
        Dim LastListItem As Integer
        LastIndex = Me.lvwMain.Items.Count - 1
        Dim LaV As Integer
        For LaV = 0 To LastIndex

            LastListItem = Me.lvwMain.Items(LaV).SubItems.Count - 1
            Dim SecondLine As Integer = 0
            For SecondLine = 0 To LastListItem
                ' Only sub-item 1 (message text) and sub-item 2 (usage count) are rewritten. All
                ' other columns jump straight to the next iteration.
                If SecondLine <> 1 Then
                    If SecondLine <> 2 Then
                        GoTo lNextLine
                    End If
                    lvwMain.Items(LaV).SubItems.Item(SecondLine).Text = CStr(ReterunThis.UsageCount)
                    GoTo lNextLine
                End If
                lvwMain.Items(LaV).SubItems.Item(SecondLine).Text = ReterunThis.Message

lNextLine:
            Next
        Next
    End Sub

    Private Sub ActivateOwnerForm(sender As Object, e As EventArgs)
        ' Skinning and screen fitting run only at runtime, not inside the designer.
        If Not IsComponentInDesignMode(Me) Then
            Dim ZiF As Form = Me
            Global.Helpers2.SkinModule.SkinFormAndFitScreen(ZiF, True)
        End If
    End Sub

    Private Sub InitialiseControlStates(sender As Object, e As EventArgs)
        If Not Global.ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Me.colMember.Text = Global.StringTable.StringTable.GetMessageText(257916)
            ' The roster panel and the message panel are shown in opposite states, so exactly one
            ' of them is visible.
            SetControlVisible(GetRosterPanel(Me), Not SendMessageInsteadOfRoster)
            SetControlVisible(GetMessagePanel(Me), SendMessageInsteadOfRoster)
            CType(GetInstructLabel(Me), Label).Text = Global.StringTable.StringTable.GetMessageText(744950)
            SetControlVisible(GetDeptsPanel(Me), Depts.Use AndAlso Depts.Items.Count > 0)
        End If
        ' Runs outside the designer check, so the staff list is populated in both cases.
        PopulateStaffList()
    End Sub

End Class
End Namespace
