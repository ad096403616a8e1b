' Publishes, validates and frames the roster editor's main panel. PublishRoster is the entry
' point: it may first compare the open roster with its published snapshot, then calls
' ValidateRoster, then InvokeSaveRoster, and shows a message only after the save succeeds.
' ValidateRoster runs a fixed chain of checks, two of which use BuildUnassignedShiftList and
' OverBudget to build their message text. The two panel handlers share the same 16-pixel rounded
' shape and rebrand colour choice.
Imports ObsaTo
Imports WelroDex
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports WelroDex.RosterUtilsv2_0.modRosterv2_0
Imports WelroDex.modEnums
Imports WelroDex.NewLook.Colours.modNewLookColours

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits uctRosterAPIv2_0

    'Departments

    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim colour As Color
        ' The region is set on every paint so the clip follows the panel's current size; the
        ' transform then shifts drawing by the scroll offset so the border stays aligned with
        ' scrolled content.
        modNewControls.SetRoundedRegion(pnlMain, 16)
        e.Graphics.TranslateTransform(pnlMain.AutoScrollPosition.X, pnlMain.AutoScrollPosition.Y)
        If modRebrand.ENABLE_REBRAND Then
            colour = REBRAND_DARK_GREY
            ' Dark mode overrides the default colour, so the order of these two assignments
            ' matters.
            If _comodMain.UseRebrandDarkMode() Then
                colour = REBRAND_VERY_DARK_GREY
            End If
            modNewControls.DrawRoundedRectangle(pnlMain, e.Graphics, colour, 16)
        End If
    End Sub

    Private Sub ApplyRoundedRegion(ByVal sender As Object, ByVal e As EventArgs)
        Dim colour As Color
        ' This draws outside the paint cycle through a Graphics taken from the panel's handle;
        ' Using disposes it once the border is drawn.
        Using g As Graphics = Graphics.FromHwnd(pnlMain.Handle)
            modNewControls.SetRoundedRegion(pnlMain, 16)
            g.TranslateTransform(pnlMain.AutoScrollPosition.X, pnlMain.AutoScrollPosition.Y)

            If modRebrand.ENABLE_REBRAND Then
                colour = REBRAND_MAGENTA
                If _comodMain.UseRebrandDarkMode() Then
                    colour = REBRAND_VERY_DARK_GREY
                End If
                modNewControls.DrawRoundedRectangle(pnlMain, g, colour, 16)
            End If
        End Using
    End Sub

    Public Sub PublishRoster(ByVal sender As Object, ByVal e As EventArgs)
        Dim ROSTER, ROSTER_TO_CHECK As Core.Roster
        Dim sMessage As String
        Dim sFeedback As String
        Dim CurrentType As enumRosterType

        ROSTER = Me.CurrentRoster
        ' The snapshot comparison runs only when the open roster is already published and the
        ' roster type converts to 0; otherwise control goes straight to validation.
        If Published(ROSTER) AndAlso CInt(App.RosterHelpers.RosterType) = 0 Then
            ROSTER_TO_CHECK = CType(GetPublishedRosterSnapshot(WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, False), Core.Roster)
            ' Differences are measured only over the departments this user can access, so changes
            ' elsewhere do not trigger the prompt.
            If CInt(App.RosterHelpers.RosterType) = 0 AndAlso Published(ROSTER_TO_CHECK) AndAlso Global.RosterComparisons.RosterComparison.HasDifferencesV2_1(ROSTER, ROSTER_TO_CHECK, _comodFiles.Access.AccessibleDepartments()) Then
                ' When republishing is optional, the user may choose No to abandon publishing;
                ' otherwise a notice is shown and publishing always stops.
                If IsRepublishOptional(WelroDex.Cloud.Session.modSession.Username) Then
                    sMessage = "You are publishing a roster that you currently have open" & vbNewLine
                    sMessage &= "Would you like to save and unlock the roster you currently have open?" & vbNewLine & vbNewLine & _
                                    "You only need to save if you have made any changes to the roster you are publishing."
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
                        Exit Sub
                    End If
                Else
                    sFeedback = ""
                    sFeedback &= ""
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, sFeedback, MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        End If

        ' Validation comes before saving, so a rejected check never writes the roster.
        If Not ValidateRoster() Then
            Exit Sub
        End If

        If Not InvokeSaveRoster(Me) Then
            Exit Sub
        End If

        CurrentType = App.RosterHelpers.RosterType
        ' The confirmation message depends on the roster type; any other type gets no message.
        Select Case CurrentType
            Case enumRosterType.NORMAL_ROSTER
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
            Case enumRosterType.ROTATING_ROSTER
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
            Case enumRosterType.TEMPLATE
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
        End Select
    End Sub

    Public Function ValidateRoster() As Boolean
        Dim sOverBudgetMessage As String
        Dim sStaffMessage As String
        Dim sUnassignedMessage As String

        ' A read-only roster fails at once, before any other check runs.
        If App.RosterHelpers.IsReadOnly Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "", MsgBoxStyle.OkOnly, Nothing)
            ValidateRoster = False
            Exit Function
        End If

        sOverBudgetMessage = ""
        ' Going over budget only warns: answering Yes lets validation continue to the next check.
        If OverBudget(sOverBudgetMessage) Then
            If WelroDex.MessageBox.modMessageBox.Show(Me, sOverBudgetMessage & vbCrLf & vbCrLf & _
                        "This may incur a financial loss. Some fields may also be hidden that limit viewing access to over budget details. Are you wanting to publish this roster?", "", MessageBoxButtons.YesNo) = DialogResult.No Then
                ValidateRoster = False
                Exit Function
            End If
        End If

        sStaffMessage = ""
        ' A staff start-date problem blocks publishing outright, with no option to continue.
        If CheckStaffStartAfter(sStaffMessage) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, sStaffMessage & "", MsgBoxStyle.OkOnly, Nothing)
            ValidateRoster = False
            Exit Function
        End If

        ' The unassigned-shift check runs only when the user's roster settings enable it, and an
        ' empty list means no prompt.
        If _comodFiles.UserSettings.Roster.CheckUnassignedShifts Then
            sUnassignedMessage = BuildUnassignedShiftList()
            If sUnassignedMessage <> "" Then
                If ShowMessageBox(Me, sUnassignedMessage & "Would you like to publish the roster with unassigned shifts?", "", MessageBoxButtons.YesNo) = DialogResult.No Then
                    ValidateRoster = False
                    Exit Function
                End If
            End If
        End If

        ' ValidateRosterEdit is reached only after ConfirmRosterChange returns True, and its
        ' result becomes the final answer.
        If ConfirmRosterChange(Me.ParentForm, Nothing, Nothing, Me.CurrentRoster) Then
            ValidateRoster = ValidateRosterEdit(Me.ParentForm, Nothing, Nothing, Me.CurrentRoster)
        Else
            ValidateRoster = False
        End If
    End Function

    Private Function BuildUnassignedShiftList() As String
        Dim sMessage As String
        Dim StartDate As DateTime
        Dim Count As Int32
        Dim UnassignedShiftCount As Int32

        ' The loop bounds are inclusive, so 13 covers 14 days (days 0 to 13) and 6 covers 7 days.
        Const FORTNIGHTLY_COUNT As Int32 = 13
        Const WEEKLY_COUNT As Int32 = 6

        Dim iLastDayToCheck As Int32
        Dim iShiftInDay As Int32

        sMessage = ""
        UnassignedShiftCount = 0
        If _comodFiles.GarviDex.FortnightlyRoster Then
            iLastDayToCheck = FORTNIGHTLY_COUNT
        Else
            iLastDayToCheck = WEEKLY_COUNT
        End If

        Dim Day As DateTime

        For Count = 0 To iLastDayToCheck
            StartDate = GetRosterStartDate(Me.CurrentRoster)
            Day = StartDate.AddDays(Count)
            ' Shifts whose StaffCode is empty count as unassigned; for example, 2 empty shifts out
            ' of 5 on a day add one sentence reporting 2 for that day.
            For iShiftInDay = 0 To Me.CurrentRoster.Days(Day).Shifts.Count - 1
                If Me.CurrentRoster.Days(Day).Shifts(iShiftInDay).StaffCode = "" Then
                    UnassignedShiftCount += 1
                End If
            Next
            If UnassignedShiftCount > 0 Then
                sMessage = sMessage & Format(Day, "") & " has " & UnassignedShiftCount.ToString & " SHIFT(S). Would you like to publish this roster?"
                ' The counter is reset only after a day is reported, but since it is reset
                ' whenever it is above zero, each sentence counts a single day.
                UnassignedShiftCount = 0
            End If
        Next

        BuildUnassignedShiftList = sMessage
    End Function

    Public Overrides Function OverBudget(ByRef sMessage As String) As Boolean
        Dim ROSTER As clRoster
        Dim Variances As List(Of RosterCalculations.RosterHelpers.DepartmentBudgetVariance)
        Dim messageoverban As String
        Dim bOverBudget As Boolean

        ' With the budget dollar check turned off, nothing is ever reported as over budget and
        ' sMessage is left untouched.
        If Not _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck Then
            Return False
        End If

        If _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment Then
            'By-department.
            ROSTER = CType(ConvertRosterForPrinting(GetRosterStartDate(Me.CurrentRoster), Me.CurrentRoster), clRoster)
            ' Variances are computed from a print-form copy of the roster, filtered by the
            ' department filter and the selected departments.
            Variances = RosterCalculations.RosterHelpers.CalculateBudgetVariances(Me.ParentForm, ROSTER, msNewDepartmentFilter, _selectedDepartments)
            sMessage = "Warning: The following departments are over their pre-defined budget limits:"
            bOverBudget = False
            For i As Int32 = 0 To Variances.Count - 1
                ' Only departments with a positive variance are listed; one such department is
                ' enough to return True.
                If Variances(i).Variance > 0 Then
                    ' The amount is shown only to users with the financial-viewing permission;
                    ' others see just the department name.
                    If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                        messageoverban = ""
                    Else
                        messageoverban = "(" & Format(Variances(i).Variance, "")
                    End If
                    sMessage &= Variances(i).DepartmentName & messageoverban & vbNewLine
                    bOverBudget = True
                End If
            Next
            Return bOverBudget
        End If

        'Overall cumulative check.
        ROSTER = CType(ConvertRosterForPrinting(GetRosterStartDate(Me.CurrentRoster), Me.CurrentRoster), clRoster)
        Variances = RosterCalculations.RosterHelpers.CalculateBudgetVariances(Me.ParentForm, ROSTER, msNewDepartmentFilter, _selectedDepartments)
        ' In the cumulative mode only the first variance entry is examined, and an empty list
        ' returns False.
        If Variances.Count > 0 AndAlso Variances(0).Variance > 0 Then
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                messageoverban = "" & Format(Variances(0).Variance, "")
            Else
                messageoverban = ""
            End If
            ' sMessage is passed by reference, so this replaces any text the caller supplied.
            sMessage = "" & messageoverban
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
