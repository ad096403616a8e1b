' Partial form code behind the staff list: it exports staff names and pay rates to a text file,
' onboards checked staff through one of two external calls, rearranges the list view columns for
' the onboarding filter, picks a default store and opens the export dialog. The handlers share
' AllStaff, ActiveStaff, cboStore, lvwStaff and the column index fields. Onboarding changes
' entries in AllStaff, saves them for the site and then reloads and repopulates the list. The
' layout handler sets the column indexes before PopulateStaffList runs.
Imports System.ComponentModel
Imports WelroDex
Imports ObsaTo.Core

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements WelroDex.frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector

    ''' <summary>
    ''' Writes one line for each list view row whose Tag code is found in AllStaff. Rows whose code
    ''' isn't found are skipped. All lines go in ASCII to DeletedStaffCodes.txt in the chosen
    ''' folder, overwriting any existing file.
    ''' </summary>
    Private Sub ExportStaffCsv(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bIncludeFlag As Boolean
        Dim sNames As String
        Dim iRes As DialogResult
        Dim iLast As Integer
        Dim i As Integer
        Dim iIndexInStaffList As Integer
        Dim sHourlyRate As String
        Dim bHideFromNonAdmin As Boolean 'hide from non admin users

        ' Cancelling the folder picker returns before any prompt or file write.
        If FolderBrowserDialog1.ShowDialog(Me) <> DialogResult.OK Then Return

        bIncludeFlag = False
        ' Only Cancel stops here. A Yes answer sets bIncludeFlag, which adds an extra comma before
        ' the rate on every line. Any other answer carries on with the flag False.
        iRes = MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Delete staff completely?  Select [NO] to just remove from the select staff list.", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2, Nothing)

        If iRes = DialogResult.Cancel Then Return

        If iRes = DialogResult.Yes Then
            bIncludeFlag = True
        End If

        sNames = ""
        iLast = Me.lvwStaff.Items.Count - 1
        For i = 0 To iLast
            iIndexInStaffList = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(AllStaff, CStr(Me.lvwStaff.Items(i).Tag), True)
            If iIndexInStaffList <> -1 Then
                sHourlyRate = ""

                ' The rate is filled in only with SEE_FINANCIALS, and staff marked
                ' HideFromNonAdminUsers also need SEE_ADMIN_FINANCIALS. Without these the rate
                ' stays empty, but the line is still written.
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    bHideFromNonAdmin = AllStaff.Items(iIndexInStaffList).HideFromNonAdminUsers
                    If Not bHideFromNonAdmin OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                        sHourlyRate = Format(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(AllStaff.Items(iIndexInStaffList), Date.Now, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, False, ""), "")
                    End If
                End If

                ' Each line is surname, comma, first name, 112 tabs, an optional comma, the rate,
                ' two commas and CRLF. With the flag False and no rate, the line ends with the
                ' tabs followed by ",,".
                sNames = sNames & IIf(sNames = "", "", "") & AllStaff.Items(iIndexInStaffList).Surname & "," & AllStaff.Items(iIndexInStaffList).FirstName & New String(ControlChars.Tab, 112) & IIf(bIncludeFlag, ",", "") & sHourlyRate & "," & "," & vbCrLf
            End If
        Next

        Dim logFile As String = System.IO.Path.Combine(FolderBrowserDialog1.SelectedPath, "DeletedStaffCodes.txt")
        Try
            ' A write failure is caught and reported in a message. Nothing is rethrown.
            My.Computer.FileSystem.WriteAllText(logFile, sNames, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Error WjJdPp3 - Could not log deleted staff code to file " & logFile, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing in the designer. Otherwise it skins the form and fits it to the screen.
    ''' </summary>
    Private Sub CloseThisForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.DesignMode Then Return

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    ''' <summary>
    ''' Returns early while a capture is in progress, at a payroll bureau location in centralised
    ''' mode, or when the default site name equals _filterText. Otherwise it selects the first store
    ''' if the session user matches the app credentials, else the store whose display text matches
    ''' _filterText. e.Cancel is never set.
    ''' </summary>
    Private Sub SelectDefaultStore(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Return
        End If

        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                Return
            End If
        End If

        If App.RosterHelpers.DefaultSiteName = _filterText Then
            Return
        End If

        If WelroDex.Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
            Me.cboStore.SelectFirstItem(False)
        Else
            Me.cboStore.SelectByDisplayString(_filterText, True, False)
        End If

    End Sub

    ''' <summary>
    ''' Empty overridable hook. Derived forms supply the column sizing.
    ''' </summary>
    Protected Overridable Sub SizeStaffListColumns()

    End Sub

    ''' <summary>
    ''' Onboards each checked row by the route chosen by the payroll format. The first failure shows
    ''' its error and leaves the loop, but staff handled before it still count. Saving happens only
    ''' if at least one succeeded, while the reload and repopulate at the end always run.
    ''' </summary>
    Private Sub OnboardCheckedStaff(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim bAnyOnboarded As Boolean
        Dim iLast As Integer
        Dim i As Integer
        Dim sStaffCode As String
        Dim iIndexInStaffList As Integer
        Dim sFlareErr As String
        Dim bFlareResult As Boolean
        Dim sFlareUserLoginEmail As String
        Dim iFlareUserId As Long
        Dim sFlareId As String
        Dim oStaffItem As StaffListItem
        Dim oStore As StoreItem

        ' With nothing checked, it shows a message and returns before any store is read.
        If lvwStaff.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        bAnyOnboarded = False

        ' A result of -1 means no store is selected, so a StoreItem is built from the first
        ' configured site with an empty second argument.
        If cboStore(False) = -1 Then
            oStore = New StoreItem(_comodFiles.GarviDex.Sites(0).SiteName, "")
        Else
            oStore = CType(cboStore.SelectedKey, StoreItem)
        End If

        iLast = Me.lvwStaff.CheckedItems.Count - 1
        For i = 0 To iLast
            sStaffCode = CStr(lvwStaff.CheckedItems(i).Tag)
            iIndexInStaffList = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(AllStaff, sStaffCode, True)
            If iIndexInStaffList <> -1 Then
                Dim oStaff As New clStaff()
                sFlareErr = ""
                sFlareUserLoginEmail = ""
                iFlareUserId = 0

                If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV Then
                    sFlareId = ""
                    oStaffItem = AllStaff.Items(iIndexInStaffList)

                    ' On the CSV route the dates are passed formatted only when Set, otherwise
                    ' Nothing, and the new id comes back as a string in sFlareId.
                    If Not RosterSync.RosterUploader.ExportStaffRoster(sFlareId, sFlareErr, oStaffItem.Surname, oStaffItem.FirstName, oStaffItem.Email, If(oStaffItem.DOB.Set, Format(oStaffItem.DOB.Value, ""), Nothing), If(oStaffItem.StartDate.Set, Format(oStaffItem.StartDate.Value, ""), Nothing)) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sFlareErr, MsgBoxStyle.OkOnly, Nothing)
                        Exit For
                    End If

                    ' The id string is stored as a Long through CLng and the site entry is marked
                    ' ONBOARDING. The other route stores only the id.
                    oStaffItem.SiteInfo(GetUsernameForStore()).FlareId = CLng(sFlareId)
                    oStaffItem.SiteInfo(GetUsernameForStore()).Onboarding = OnboardingStatus.ONBOARDING
                Else
                    If Not _comodMain.BridaToAPIv2_0.BeginFlareOnboarding(_comodMain.UseFlareSandbox, oStore.GetSiteCode(), AllStaff.Items(iIndexInStaffList).Code, AllStaff.Items(iIndexInStaffList).FirstName, AllStaff.Items(iIndexInStaffList).Surname, AllStaff.Items(iIndexInStaffList).Email, FlareEmploymentBasis.FullTime, _comodFiles.GarviDex.FinishOnboardingAndSendWelcomeEmail, iFlareUserId, bFlareResult, sFlareUserLoginEmail, sFlareErr) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sFlareErr, MsgBoxStyle.OkOnly, Nothing)
                        Exit For
                    End If

                    AllStaff.Items(iIndexInStaffList).SiteInfo(GetUsernameForStore()).FlareId = iFlareUserId
                End If

                bAnyOnboarded = True
            End If
        Next

        If bAnyOnboarded Then
            ' Saves AllStaff and ActiveStaff for the site so the SiteInfo changes made in the loop
            ' are kept.
            _comodSerialise.WriteStaffAPI2_0(Me, oStore.GetSiteCode(), False, ActiveStaff, AllStaff, True, True)

            If _comodFiles.GarviDex.OpenFlareOnceOnboarded Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.YesNo, "") = DialogResult.Yes Then
                    Process.Start("")
                End If
            End If
        End If

        ' Reloads using cboStore.SelectedKey, not oStore, so the fallback store built above isn't
        ' used here.
        _comodSerialise.ReadStaffAPI2_0(Me, CType(cboStore.SelectedKey, StoreItem).GetSiteCode(), GetUsernameForStore(), ActiveStaff, AllStaff, True)
        PopulateStaffList("", "", True)
    End Sub

    ''' <summary>
    ''' Sets the name column order from ShowSurnameLast, then lays out either a checkbox layout or a
    ''' plain one. In the checkbox layout, every index shifts up by one. Example: surname-last with
    ''' checkboxes gives first name 2, name 3, external code 1, site 4.
    ''' </summary>
    Private Sub LoadStaffListView(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oSelected As Object

        If _comodFiles.LocOpts.ShowSurnameLast Then
            FirstNameColumn = 1
            _nameColumn = 2
        Else
            _nameColumn = 1
            FirstNameColumn = 2
        End If

        ' The inserted checkbox column has an empty header, so it is removed here first. This
        ' stops repeated calls from stacking extra columns.
        If lvwStaff.Columns(0).Text = "" Then
            lvwStaff.Columns.RemoveAt(0)
        End If

        oSelected = cbOnboard.SelectedItem

        If oSelected = "" OrElse oSelected = "" Then
            Me.lvwStaff.CheckBoxes = True
            lvwStaff.Columns.Insert(0, "", 25)
            ExternalPayrollCodeColumn = 1
            _nameColumn += 1
            FirstNameColumn += 1
            SiteColumn = 4
            PayGroupColumn = 5
            PayLevelColumn = 6
            EffectiveDateColumn = 7
            HourlyRateColumn = 8
            TerminationDateColumn = 9
            btnOnboard.Visible = True
            PopulateStaffList("", "", True)
        Else
            Me.lvwStaff.CheckBoxes = False
            ExternalPayrollCodeColumn = 0
            SiteColumn = 3
            PayGroupColumn = 4
            PayLevelColumn = 5
            EffectiveDateColumn = 6
            HourlyRateColumn = 7
            TerminationDateColumn = 8
            btnOnboard.Visible = False
            ' The third argument is True only when the third filter entry (index 2) is selected.
            PopulateStaffList("", "", cbOnboard.SelectedIndex = 2)
        End If
    End Sub

    Private Sub ShowExportDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSiteName As String

        ' Uses the selected store's text, or the first configured site when none is selected. The
        ' dialog is shown modally.
        If cboStore(False) <> -1 Then
            sSiteName = CType(cboStore.SelectedKey, StoreItem).ToString()
        Else
            sSiteName = _comodFiles.GarviDex.Sites(0).SiteName
        End If

        Dim f As New frmStaffSelectExport(_comodFiles.GarviDex.PayrollFormat, _comodFiles.GlobalSettings.MYOB, ActiveStaff, AllStaff, sSiteName)

        f.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Returns the form's AllStaff field itself.
    ''' </summary>
    Public Function GetStaffList() As StaffList Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.GetStaffList
        Return AllStaff
    End Function

    Protected Overridable Sub UpdateGlobalStaff()
        ' Publishes AllStaff to _comodFiles.StaffAPI by passing it through _comodMain.Clone.
        _comodFiles.StaffAPI = _comodMain.Clone(AllStaff)

    End Sub

End Class
End Namespace
