' Validates and steers a tabbed setup wizard. The TabControl's SelectedIndexChanged handler first
' honours any pending redirect stored in _activeTab, refreshes the content of the newly shown tab,
' then enables or disables the navigation buttons. okToChangeActiveIndex checks the Security and
' Site Information tabs; the two redirect helpers call it and, on failure, record which tab to
' snap back to. The count functions query tblStaff for unterminated staff and feed the Active
' tab's two text boxes.
Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Private Sub HandleNavigationClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbsPortalSetup.SelectedIndexChanged

        Dim t As TabControl

        t = Me.tbsPortalSetup
        ' A pending redirect wins over the user's choice. Reassigning SelectedTab raises this
        ' event again before _activeTab is cleared, so the nested call re-selects the same tab and
        ' does not recurse further.
        If _activeTab IsNot Nothing Then
            t.SelectedTab = _activeTab
            _activeTab = Nothing
        End If

        If t.SelectedTab Is tabActive Then
            ShowCounts()
        End If

        If t.SelectedTab Is tabSiteInformation Then
            ShowHidePnlexpMaxStaffOnleave()
        End If

        ' When Welcome is selected, First and Back are disabled. On any other tab they are
        ' enabled; the branches below may still override Cancel.
        If t.SelectedTab Is tabWelcome Then
            butFirst.Enabled = False
            butBack.Enabled = False
            butCancel.Enabled = True
        ElseIf t.SelectedTab IsNot Nothing Then
            butFirst.Enabled = True
            butBack.Enabled = True
            butCancel.Enabled = True
        End If

        ' Once the Finished page has been removed from the control, the Active tab becomes a dead
        ' end with Next and Last off. Finished itself leaves only Last enabled. The Else branch
        ' leaves First and Back as set above.
        If (t.SelectedTab Is tabActive) And (t.Contains(tabFinished) = False) Then
            butLast.Enabled = False
            butNext.Enabled = False
            butCancel.Enabled = True
        ElseIf t.SelectedTab Is tabFinished Then
            butLast.Enabled = True
            butLast.Text = ""
            butNext.Enabled = False
            butBack.Enabled = False
            butFirst.Enabled = False
            butCancel.Enabled = False
        Else
            butLast.Enabled = True
            butLast.Text = ""
            butNext.Enabled = True
            butCancel.Enabled = True
        End If

        t = Nothing
    End Sub

    Private Sub ReturnToSecurityTabIfInvalid(ByVal sender As Object, ByVal e As System.EventArgs)
        ' VB's And does not short-circuit, so validation and its message box run even when the
        ' second condition is false.
        If (okToChangeActiveIndex() = False And Not (_activeTab Is tabSiteInformation)) Then
            Me._activeTab = tabSecurity
        End If
    End Sub

    Private Sub GoToSiteInformationTab(ByVal sender As Object, ByVal e As System.EventArgs)
        If (okToChangeActiveIndex() = False And Not (_activeTab Is tabSecurity)) Then
            Me._activeTab = tabSiteInformation
        End If
    End Sub

    ''' <summary>
    ''' Returns True from the designer, while a redirect is pending, and for tabs other than
    ''' Security and Site Information. Each failure shows a message and returns False at once.
    ''' </summary>
    Public Function okToChangeActiveIndex() As Boolean

        Dim sMessage As String
        Dim ExpGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim i As Integer
        Dim iyColumn As Integer
        Dim adminSelected As Boolean
        Dim isValid As Boolean = True
        sMessage = ""

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Return True
        End If

        If _activeTab IsNot Nothing Then
            Return isValid
        End If

        If tbsPortalSetup.SelectedTab Is tabSecurity Then
            ' The administrator choice is checked only when admin setup is chosen now; otherwise
            ' the Security tab passes.
            If rd_Yes_Setup_Admin_Now.Checked Then
                adminSelected = False
                If rd_Staffmember_Asadmin.Checked Then
                    ExpGrid = Me.flexexpenseTypes
                    iyColumn = ExpGrid.Cols("").Index
                    ' Scans every grid row in the looked-up column and stops at the first matching
                    ' cell. No match makes the tab invalid.
                    For i = 0 To ExpGrid.Rows.Count - 1
                        If ExpGrid.GetData(i, iyColumn) IsNot Nothing AndAlso ExpGrid.GetData(i, iyColumn).ToString = "" Then
                            adminSelected = True
                            Exit For
                        End If
                    Next
                    ExpGrid = Nothing
                    isValid = adminSelected
                    If Not isValid Then
                        sMessage = ""
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                        Return isValid
                    End If
                ElseIf rd_NON_Staffmember_Asadmin.Checked Then
                    ' Both the name and email boxes must be filled; focus goes to the name box if
                    ' it is empty, otherwise to the email box.
                    If txtAdminstaffname.Text = "" Or txtemailaddressforadmin.Text = "" Then
                        isValid = False
                        sMessage = ""
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                        If txtAdminstaffname.Text = "" Then txtAdminstaffname.Focus() Else txtemailaddressforadmin.Focus()
                        Return isValid
                    ElseIf modSportal.Get_SportalTable("" & "" & _nameFormatter.Squote(_selectedStaffName.ToString) & "" & _nameFormatter.Squote(Trim(txtemailaddressforadmin.Text)) & "").Rows.Count <> 0 Then
                        sMessage = ""
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                        isValid = False
                        Return isValid
                    Else
                        isValid = True
                    End If
                Else
                    sMessage = ""
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                    isValid = False
                    Return isValid
                End If
            End If
        ElseIf tbsPortalSetup.SelectedTab Is tabSiteInformation Then
            If txtSiteName.Text = "" Then
                isValid = False
                sMessage = ""
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                Return isValid
            End If

            ' Non-numeric or empty text fails before the range test. For example, "8.5" passes,
            ' "25" fails the 0–24 inclusive range, and "abc" never reaches Val.
            isValid = isValid And IsNumeric(txtworkdaylength.Text) And txtworkdaylength.Text.Length > 0
            If isValid Then
                isValid = isValid And Val(txtworkdaylength.Text) >= 0 And Val(txtworkdaylength.Text) <= 24
            End If
            If Not isValid Then
                sMessage = "Please select valid Hours on Leave to provide this information."
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
            End If
        End If

        Return isValid
    End Function

    ''' <summary>
    ''' Counts unterminated staff at the site whose UserPass is null or empty. A missing table
    ''' counts as 0.
    ''' </summary>
    Public Function StaffWithNoLoginCount(ByVal SiteCode As String) As Integer

        Dim dt As DataTable

        dt = modSportal.Get_SportalTable("Select * from tblStaff where siteCode= " & _nameFormatter.Squote(SiteCode) & "and dtTerminate IS NULL and (UserPass IS NULL or UserPass = '') order by StaffId")

        If dt Is Nothing Then
            Return 0
        End If

        StaffWithNoLoginCount = dt.Rows.Count
    End Function

    Public Function StaffWithLoginCount(ByVal SiteCode As String) As Integer

        Dim dt As DataTable

        ' Requires both a password and an email, so staff with a password but no email appear in
        ' neither count.
        dt = modSportal.Get_SportalTable("Select * from tblStaff where siteCode= " & _nameFormatter.Squote(SiteCode) & "and dtTerminate IS NULL and UserPass IS NOT NULL and UserPass <> '' and Email IS NOT NULL and Email <> '' order by StaffId")

        If dt Is Nothing Then
            Return 0
        End If
        Return dt.Rows.Count
    End Function


    Public Sub ShowCounts()
        ' _selectedStaffName is passed as the site code to both counts.
        Me.TxtNoLogin.Text = StaffWithNoLoginCount(_selectedStaffName).ToString

        Me.txtWithLogin.Text = StaffWithLoginCount(_selectedStaffName).ToString
    End Sub

    Public Sub ShowHidePnlexpMaxStaffOnleave()
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' The panel is shown when either leave option is set to yes.
        If rdExp_YesLeave.Checked OrElse rd_Yes_Allowleave.Checked Then
            pnlexpMaxStaffOnleave.Visible = True
        Else
            Me.pnlexpMaxStaffOnleave.Visible = False
        End If
    End Sub

    Private Sub EnableDisableTxtAdminEmailsForLeave(sender As System.Object, e As System.EventArgs)
        Me.txtAdminEmailsForLeave.Visible = rdExp_YesLeave.Checked

        ' HideShowTabEmailDetails runs only while _isLoaded is False.
        If _isLoaded Then Exit Sub
        HideShowTabEmailDetails()
    End Sub
End Class
End Namespace
