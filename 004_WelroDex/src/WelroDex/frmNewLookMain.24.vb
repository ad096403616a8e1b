' Drives the main window's logout and relogin cycle, its shutdown of debug windows, the helpdesk
' and message centre dialogs, the department selector and the theme switches. On logout, the form
' is reset to an empty roster view and a login dialog is shown. The site list, button permissions
' and view mode are then rebuilt for whoever signs in. Department choices in cboOptions reach the
' timesheet view only through SwitchSelectedDepartments, which also stores them in the local
' options.
Imports C1.Win.C1Command

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private Sub nllLogout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles nllLogout.LinkClicked
        Dim bolIsPayrollBureau As Boolean

        If IsNewLookEnabled() Then
            Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                ' Puts the form back to an empty roster view under the waiting overlay before the
                ' login dialog opens.
                SetSelected(nlbRosters)
                _alertLoadState = AlertLoadState.None
                _currentState = DisplayState.None
                _viewMode = ViewMode.Roster
                CType(GetMainPanel(Me), Control).Controls.Clear()
                LoadMainView(DateTime.MinValue, DateTime.MinValue)
            End Using

            SetStaticFlag(False)
            DeleteAutoSave()

            Using frmLogin As New LoginDialogs.LoginForm(False, False, False)

                frmLogin.ShowDialog(Me)
                ' _loginCompleted stays True unless the login went through, so a cancelled login closes
                ' this window and skips all of the reload steps below.
                If frmLogin._loginCompleted Then
                    Me.Close()
                    Exit Sub
                End If
            End Using

            LoadSiteList()

            ' A location counts as a payroll bureau only when centralised payroll is on, so the
            ' flag is False in every other case.
            If GarviDex.CentralisedPayrollBureau Then
                bolIsPayrollBureau = GarviDex.ThisLocationIsPayrollBureau
            Else
                bolIsPayrollBureau = False
            End If

            ' Payroll bureau users and other users get opposite permission sets.
            ApplyButtonPermissions(Not bolIsPayrollBureau, bolIsPayrollBureau)

            If GetPayrollForm() IsNot Nothing Then
                OpenPayrollApi(Me, Nothing)
            End If

            If GetPayrollButton(Me) IsNot Nothing Then
                SetRosterListForm(Nothing)
            End If

            ' A bureau user's first view is Payroll; anyone else keeps the Roster mode set before
            ' the login.
            If bolIsPayrollBureau Then
                _viewMode = ViewMode.Payroll
            End If

            LoadMainView(DateTime.MinValue, DateTime.MinValue)
        End If
    End Sub

    ''' <summary>
    ''' Runs DebugAPI when the window closes, so no debug window is left open after it.
    ''' </summary>
    Private Overloads Sub OnFormClosing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        DebugAPI()
    End Sub

    Private Sub DebugAPI()
        Dim intIndex As Integer

        CloseDebug(BridaToAPIv2_0)

        If gfrmDebugAPI IsNot Nothing Then
            gfrmDebugAPI.Close()
            gfrmDebugAPI = Nothing
        End If

        ' Walks the open forms from the last to the first because closing a form takes it out of
        ' Application.OpenForms. Going downwards keeps the indexes still to be visited valid.
        intIndex = Application.OpenForms.Count - 1

        Do While intIndex >= 0
            If Application.OpenForms(intIndex).Text = "debugapi" Then
                Application.OpenForms(intIndex).Close()
            End If

            intIndex -= 1

        Loop 'drop down one and loop again

    End Sub

    Private Sub ShowHelpdesk(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nnoNotifyAssistance.Click
        Dim frm As New frmNewLookHelpdesk

        frm.ShowDialog()
    End Sub

    Private Sub ShowMessageCentre(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nfIconMesageCentre.Click
        Dim frm As New frmNewLookMessageCentre

        frm.ShowDialog()
    End Sub

    Public Sub ShowCboOptions(ByVal bolShow As Boolean, ByVal ForceShow As Boolean)
        ' The same ForceShow and department test also appears in the check below, so the options
        ' view and the combo's visibility are decided the same way.
        RefreshOptionsView(ForceShow AndAlso Depts.Use AndAlso Depts.Items.Count > 0)

        If GarviDex.EndOfDayByDepartment OrElse (ForceShow AndAlso Depts.Use AndAlso Depts.Items.Count > 0) Then
            ' Even when it is allowed, the combo is shown only if it holds at least one item.
            bolShow = bolShow AndAlso cboOptions.Items.Count > 0
        Else
            bolShow = False
        End If

        cboOptions.Visible = bolShow
    End Sub

    ''' <summary>
    ''' The getter ignores ForceShow. The setter stores the flag and passes ForceShow on to rebuild
    ''' the options view.
    ''' </summary>
    Default Public Property AddAllDepartmentsToOptions(ByVal ForceShow As Boolean) As Boolean
        Get
            Return _addAllDepartments
        End Get
        Set(ByVal value As Boolean)
            _addAllDepartments = value

            RefreshOptionsView(ForceShow)

        End Set
    End Property

    Public Sub AutomaticallySelectAll()
        Dim intIndex As Integer
        Dim intCount As Integer

        If cboOptions.Items.Count > 0 Then
            If GlobalSettings.Roster.MultiDepts Then
                ' Checks every item, then switches departments once for the whole set. Nothing
                ' happens while a check is already pending.
                If Not cboOptions._pendingCheck Then
                    intCount = cboOptions.Items.Count - 1
                    intIndex = 0

                    Do While intIndex <= intCount
                        cboOptions.SetItemChecked(intIndex, True)
                        intIndex += 1
                    Loop

                    SwitchSelectedDepartments()
                End If
            Else
                cboOptions.SelectedIndex = 0
                SwitchSelectedDepartments()
            End If
        End If
    End Sub

    Private Sub HandleItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles cboOptions.ItemCheck
        ' Switches departments only when the form is not dirty, the timesheet view is active and a
        ' budget list exists.
        If Not _isDirty Then
            If _viewMode = ViewMode.Timesheet Then
                If GetBudgetList(Me) IsNot Nothing Then
                    SwitchSelectedDepartments()
                End If
            End If
        End If
    End Sub

    Private Sub SwitchSelectedDepartments()
        Dim LastSelectedDepartments As List(Of String)
        Dim intIndex As Integer
        Dim intGoesTo As Integer

        If _viewMode <> ViewMode.Timesheet Then
            Exit Sub
        End If

        If GetTimesheetView() Is Nothing Then
            Exit Sub
        End If

        If Not Depts.Use Then
            Exit Sub
        End If

        If Depts.Items.Count <= 0 Then
            Exit Sub
        End If

        LastSelectedDepartments = New List(Of String)

        If GlobalSettings.Roster.MultiDepts Then
            ' With multi-select and nothing checked, every item in the combo counts as selected.
            If cboOptions.CheckedItems.Count = 0 Then
                intGoesTo = cboOptions.Items.Count - 1

                For intIndex = 0 To intGoesTo
                    LastSelectedDepartments.Add(CStr(cboOptions.Items(intIndex)))
                Next
            Else
                intGoesTo = cboOptions.CheckedItems.Count - 1

                For intIndex = 0 To intGoesTo
                    LastSelectedDepartments.Add(cboOptions.CheckedItems(intIndex))
                Next
            End If
        Else
            ' In single-select mode, if the first entry is selected and it matches resource
            ' 211430, every item after it is used. With four items, that gives three departments.
            If cboOptions.SelectedIndex = 0 AndAlso cboOptions.SelectedItem = GetResourceByIndex(211430) Then
                intGoesTo = cboOptions.Items.Count - 1

                For intIndex = 1 To intGoesTo
                    LastSelectedDepartments.Add(CStr(cboOptions.Items(intIndex)))
                Next
            Else
                LastSelectedDepartments.Add(CStr(cboOptions.SelectedItem))
            End If
        End If

        ' In single-select mode, the choice is saved only when it comes to one department or
        ' fewer. The three departments in the example above still go to the timesheet but are not
        ' stored.
        If GlobalSettings.Roster.MultiDepts OrElse LastSelectedDepartments.Count <= 1 Then
            ' Reads the local options again before changing one value, so the other stored
            ' settings are kept when saving.
            ReadLocOpts(Me, "", "")
            LocOpts.Time.LastSelectedEndOfDayDepartments = LastSelectedDepartments
            SaveLocalOptions(Me)
        End If

        ' CType throws if the budget list does not implement INewLookTimesheet.
        CType(GetBudgetList(Me), frmNewLookTimesheet_API.INewLookTimesheet).SwitchDepartments(LastSelectedDepartments)
    End Sub

    Public Function SitesWantSingleSelect() As Boolean
        ' Returns True only when the session username appears in this one-entry list.
        Return (New Collections.Generic.List(Of String) From {
            "Judy"}).Contains(Cloud.Session.modSession.Username)

    End Function

    Private Sub DarkModeChanged(sender As Object, e As EventArgs) Handles ncbDarkMode.CheckedChanged
        ' Persists the choice and re-themes the form only while _isInitialised is False.
        If Not _isInitialised Then
            ReadLocOpts(Me, "", "")

            With LocOpts.Roster
                .DarkMode = ncbDarkMode.Checked
            End With

            SaveLocalOptions(Me)

            Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                UpdateBrandTheme()
                Me.Refresh()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Does the same as DarkModeChanged for AAAMode, but writes the options through WriteLocOpts.
    ''' </summary>
    Private Sub SaveLocalOptions(sender As Object, e As EventArgs) Handles nckAAAMode.CheckedChanged
        If Not _isInitialised Then
            ReadLocOpts(Me, "", "")

            With LocOpts.Roster
                .AAAMode = nckAAAMode.Checked
            End With

            WriteLocOpts(Me)

            Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                UpdateBrandTheme()
                Me.Refresh()
            End Using
        End If
    End Sub

End Class
End Namespace
