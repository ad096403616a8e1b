' Prepares the portal setup form when it loads. It reads the saved user settings, hides two
' elements, and fills the name-format list with two message texts and the time-zone list with the
' system's zones. Then it loads the form's data and sets up the tabs and element visibility while
' _isLoaded is True, and resets that flag at the end.
Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Protected WithEvents Label107 As System.Windows.Forms.Label
    Protected WithEvents chkCheckClockouts As uctGroupCheck
    Protected WithEvents Label78 As System.Windows.Forms.Label
    Protected WithEvents updClockOutTolerance As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label105 As System.Windows.Forms.Label
    Protected WithEvents Label79 As System.Windows.Forms.Label
    Protected WithEvents updClockInTolerance As System.Windows.Forms.NumericUpDown
    Protected WithEvents Label101 As System.Windows.Forms.Label
    Protected WithEvents chkSendNotificationToEmp As System.Windows.Forms.CheckBox

    Private Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
        Dim cmbCombo As ComboBox
        Dim collTimeZoneInfos As System.Collections.ObjectModel.ReadOnlyCollection(Of TimeZoneInfo)
        Dim iCounter As Integer
        Dim iEnd As Integer

        ' In the designer the load work is skipped, so no settings or lists are filled.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, _selectedStaffName, _userSettings, _globalUserSettings, True, False)
        Me.chkEmailStaffLeave.Visible = False
        Me.CurrentAdminCountDiv.Visible = False

        ' Clearing first stops a repeated load from doubling the two entries.
        Me.cmbFormatOfName.Items.Clear()
        Me.cmbFormatOfName.Items.Add(StringTable.StringTable.GetMessageText(25584))
        Me.cmbFormatOfName.Items.Add(StringTable.StringTable.GetMessageText(25480))

        cmbCombo = Me.cmbTimzezones
        cmbCombo.Items.Clear()
        ' The list stores only display names, so a list index matches the position of its zone in
        ' this collection.
        collTimeZoneInfos = TimeZoneInfo.GetSystemTimeZones()
        If collTimeZoneInfos IsNot Nothing Then
            iEnd = collTimeZoneInfos.Count - 1
            For iCounter = 0 To iEnd
                cmbCombo.Items.Add(collTimeZoneInfos.Item(iCounter).DisplayName)
            Next
            ' No zone is selected once the list has been filled.
            cmbCombo.SelectedIndex = -1
        End If
        cmbCombo = Nothing

        ' The flag stays True only while LoadInfo and the view setup below run.
        _isLoaded = True
        LoadInfo()
        Me.SetTabView(True)
        Me.HideShowElement()
        ShowSiteInfoConfirmation()

        ' The button panel shows when either option is checked; when neither is checked, it is
        ' hidden.
        If rdExpress.Checked Or Me.rdAdvanced.Checked Then
            Me.pnlBtns.Visible = True
        Else
            Me.pnlBtns.Visible = False
        End If

        _isLoaded = False
    End Sub

End Class
End Namespace
