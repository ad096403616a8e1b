' Saves the department setup edited on this form, then closes it. SaveDepartments checks the
' department list and the grid, copies departments into the shared T__N settings object, sends
' linked roles to Sportal and calls SaveColours. SaveColours copies each list item's colours into
' Colours, converts them into T__N and writes T__N through WriteUserSettingsAPI2_0. Any department
' conversion into T__N therefore has to happen before SaveColours for both to be written together.
' When CaptureInProgress is set, the saving runs inside a WaitingOverlay and SaveColours is called
' there.
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session
Imports WelroDex.UserSettingsUtilsv2_0

Namespace WelroDex

Partial Public Class frmDepartments_API
    Inherits Form

    ''' <summary>
    ''' Settings object that ConvertFromclDepartments and ConvertFromclColours fill and that
    ''' SaveColours writes out.
    ''' </summary>
    Private T__N As UserSettings

    Friend Sub SaveDepartments(ByVal sender As Object, ByVal e As EventArgs)
        Dim sDepts As String
        Dim bChecked As Boolean
        Dim i As Integer
        Dim j As Integer

        ' Roster-by-department path, taken when either the form checkbox or
        ' GarviDex.DepartmentOption asks for it.
        If chkRosterByDept(False) OrElse GarviDex.DepartmentOption = enmDeptOptions.ROSTER_BY_DEPARTMENT Then

            ' Outside capture, an empty department list shows a message and aborts, so nothing is
            ' saved and the form stays open.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                If chkRosterByDept(False) Then
                    If lvwDepartments.Items.Count = 0 Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                End If
            End If

            sDepts = ""
            ' A row counts as assigned if any department check column is ticked; with 3
            ' departments those are columns CheckColumnOffset to CheckColumnOffset+2. Each row
            ' with none ticked adds its SortColumnIndex value to sDepts.
            For i = fgMain.Rows.Fixed To fgMain.Rows.Count - 1
                bChecked = False
                For j = 0 To Depts.Items.Count - 1
                    If fgMain.GetCellCheck(i, j + CheckColumnOffset) = CheckEnum.Checked Then
                        bChecked = True
                        Exit For
                    End If
                Next
                If Not bChecked Then
                    If sDepts <> "" Then
                        sDepts = sDepts & ""
                    End If
                    sDepts = sDepts & fgMain.Rows(i)(SortColumnIndex).ToString()
                End If
            Next

            ' Choosing Cancel exits before anything is synced, sent or closed.
            If sDepts <> "" Then
                If lvwDepartments.Items.Count > 0 Then
                    If MessageBox.Show(Me, "" & lvwDepartments.Items(0).Text & "" & sDepts, "", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If
            End If

            ' The capture path also saves colours here and stores a clone of Depts.Items in
            ' GarviDex.Departments.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    SyncDepartmentsToSettings()
                    SaveColours()
                    WriteSiteSettingsForNewLook()
                    GarviDex.Departments = Clone(Of clGarviDexSettings.clDepartments)(Depts.Items)
                End Using
            Else
                SyncDepartmentsToSettings()
            End If

        Else

            ' Departments reach T__N only when they are not centrally controlled and site setup is
            ' allowed.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Using oWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    If Not Depts.CentralControl AndAlso GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        ConvertFromclDepartments(T__N, Depts)
                    End If
                    SaveColours()
                    WriteSiteSettingsForNewLook()
                End Using
            Else
                If Not Depts.CentralControl Then
                    If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                        ' Depts.Use follows the checkbox before conversion, so T__N records the
                        ' unticked state.
                        Depts.Use = chkRosterByDept(False)
                        ConvertFromclDepartments(T__N, Depts)
                    End If
                End If
            End If

        End If

        ' Reached on every path that did not abort earlier.
        modSportal.Send_LinkedRolesToSportal(Username, Depts)

        ' The capture paths already saved colours inside the overlay.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            SaveColours()
        End If

        Me.Close()

    End Sub

    Private Sub SaveColours()
        Dim bPayrollBureau As Boolean
        Dim i As Integer
        Dim oItem As ListViewItem

        For i = 0 To lvwDepartments.Items.Count - 1
            oItem = lvwDepartments.Items(i)
            ' Colours are stored by each item's Text.
            Colours.SetDeptColours(oItem.Text, oItem.ForeColor, oItem.BackColor)
            oItem = Nothing
        Next

        '   COLOURS
        ConvertFromclColours(T__N, Colours)

        ' Bureau mode applies only when payroll is centralised and this location is the bureau.
        bPayrollBureau = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau

        WriteUserSettingsAPI2_0(Me, Username, SessionUserSettings, T__N, False, bPayrollBureau)

    End Sub

End Class

End Namespace
