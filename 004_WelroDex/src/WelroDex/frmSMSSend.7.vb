' Builds the SMS recipient data and the department filter for this form. Staff who are not
' terminated, are included and have a non-empty normalised mobile number are recorded in
' StaffByMobile. In message mode they are also listed as checked rows whose Tag holds the number.
' The department combo lists only the departments the logged-in user may access. Changing its
' selection re-runs either the roster handler or the message handler, depending on the mode.
Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

    Private Sub PopulateStaffList()
        ' The list is cleared only in message mode, while StaffByMobile is never cleared here, so
        ' mappings from earlier calls persist.
        If Me.SendMessageInsteadOfRoster Then
            lvwMain.Items.Clear()
        End If
        Dim i As Integer
        ' With no staff, J is -1 and the loop body never runs.
        Dim J As Integer = GetStaffEntryCount(App.RosterHelpers.CurrentStaff) - 1
        Dim sMobile As String

        For i = 0 To J
            If IsStaffTerminated(App.RosterHelpers.CurrentStaff(i)) = False Then
                If IsIncludedEmployee(Me, i) Then
                    sMobile = NormaliseIntegerText(CStr(GetStaffMobileNo(App.RosterHelpers.CurrentStaff(i))))
                    ' Staff whose mobile normalises to an empty string are skipped entirely.
                    If sMobile <> "" Then
                        If Me.SendMessageInsteadOfRoster Then
                            Dim itm As ListViewItem = lvwMain.Items.Add(App.RosterHelpers.CurrentStaff(i).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False))
                            itm.SubItems.Add("")
                            itm.SubItems.Add("")
                            itm.Tag = sMobile
                            itm.Checked = True
                        End If
                        ' When several staff share a number, the first one reached keeps the
                        ' mapping and later duplicates are ignored.
                        If StaffByMobile.ContainsKey(sMobile) = False Then
                            StaffByMobile.Add(sMobile, App.RosterHelpers.CurrentStaff(i).Code)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    'Properties for available depts
    Public Function DeptIsAllowed(ByVal Dept As String) As Boolean
        ' Any of the first three checks grants every department; only otherwise is the logged-in
        ' user's own department list consulted.
        If AllDepartmentsAccessible(_comodFiles.Access) Then
            Return True
        End If
        If _comodFiles.Access.RestrictDepartments = False Then
            Return True
        End If
        If _comodFiles.Access.IsSystemEngineer Then
            Return True
        End If
        If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(Dept) Then
            Return True
        End If
        Return False
    End Function

    Public Sub LoadDepts()
        If Me.Disposing Then Exit Sub
        ' The handler is detached so rebuilding the items does not trigger refreshes; it is
        ' re-attached only on the populated path, so it stays detached when departments are unused
        ' or empty.
        RemoveHandler cmbChkDepts.SelectedIndexChanged, AddressOf cmbChkDepts_SelectedIndexChanged
        If _comodFiles.Depts.Use = False Then
            SetControlVisible(pnlDepts, False)
            Exit Sub
        End If
        If _comodFiles.Depts.Items.Count > 0 Then
            SetControlVisible(pnlDepts, True)
            cmbChkDepts.Clear()
            Dim i As Integer
            Dim J As Integer = _comodFiles.Depts.Items.Count - 1

            For i = 0 To J
                If DeptIsAllowed(_comodFiles.Depts.Items(i).Name) = True Then
                    cmbChkDepts.Add(_comodFiles.Depts.Items(i).Name, True)
                End If
            Next

            cmbChkDepts.SetSelItems()
            AddHandler cmbChkDepts.SelectedIndexChanged, AddressOf cmbChkDepts_SelectedIndexChanged
        Else
            SetControlVisible(pnlDepts, False)
        End If
    End Sub

    Public Sub cmbChkDepts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As ucChkcombo.SelChangedEventArgs)
        ' Roster mode refreshes through the roster selection handler; message mode refreshes
        ' through the message text handler.
        If Me.SendMessageInsteadOfRoster = False Then
            cboRoster_SelectedIndexChanged(cboRoster, Nothing)
        Else
            txtMessage_TextChanged(txtMessage, Nothing)
        End If
    End Sub

    Private Sub OnFormEventNoOp(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub HandlePublishDateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Date changes are ignored unless single-day SMS publishing is enabled.
        If _comodFiles.GarviDex.Custom.singleDaySMSPublishing = False Then
            Exit Sub
        End If
        ProcessRosterDateChange()
        lvwMain.Sort()
    End Sub

End Class
End Namespace
