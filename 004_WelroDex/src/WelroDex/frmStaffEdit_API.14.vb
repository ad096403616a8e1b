' Holds part of the staff edit form: onboarding validation, the OK-button save, the accrual editor
' launch, and rebuilding the pay level and auto-adjust combos. The OK handler runs
' OnBoardValidInput before SaveInfo, and calls SaveOnboarding only after SaveInfo succeeds. The
' accrual editor reads the selected accrual against the pay groups in mpayUse and reloads the
' accrual list when its dialog closes. The combos are filled from the shared _comodFiles lists and
' try to keep the user's current choice across the rebuild.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    ' the specific staffer

    ' Name of first site

    Public Function OnBoardValidInput(ByVal SilentMode As Boolean) As Boolean
        ' Returns True without checks for an existing staffer (non-empty Code) or when onboarding
        ' is unticked; otherwise it needs a non-blank email, a loadable onboarding config and a
        ' passing ValidateOnboardingValue. SilentMode suppresses every message so callers can test
        ' without prompting.
        Dim res As Boolean
        Dim s As String

        ' existing staff member: nothing to validate
        If Me.mOrig.Code <> "" Then
            res = True
            Return res
        End If

        If Not Me.chkOnboardThisEmployee.Checked Then
            res = True
            Return res
        End If

        s = Me.txtEmail.Text.ToLower.Trim
        If s = "" Then
            If Not SilentMode Then
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Enter Surname", MsgBoxStyle.OkOnly, Nothing)
            End If
            res = False
            Return res
        End If

        ' When the store combo has no selected key, the session user name is passed instead, and a
        ' Nothing config fails validation.
        If OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(CStr(If(Me.cboStore.SelectedKey, Cloud.Session.modSession.Username))) Is Nothing Then
            If Not SilentMode Then
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, "At least one onboarding document required", MsgBoxStyle.OkOnly, Nothing)
            End If
            res = False
            Return res
        End If

        If Me.ValidateOnboardingValue(s) Then
            res = True
            Return res
        End If

        ' Reached only when both earlier checks passed but ValidateOnboardingValue rejected the
        ' email.
        If Not SilentMode Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No associated store selected", MsgBoxStyle.Critical, "Invalid Data")
        End If
        res = False

        Return res

    End Function


    Private Sub OnBoardSaveClick(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Buttons are disabled against re-entry while saving and are re-enabled at the end on
        ' every path.
        Me.btnOK.Enabled = False
        Me.btnCancel.Enabled = False
        Me.btnEditOnboard.Enabled = False

        If Not Me.OnBoardValidInput(False) Then
            ' The user may save anyway. Unticking onboarding keeps SaveOnboarding from running on
            ' this path. Answering No leaves the form open with nothing saved.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have not entered all information required, with incomplete data your correspondance with Onboarding will be limited.  Do you want to save work now and complete data at a later time?", MsgBoxStyle.YesNo, Nothing) = System.Windows.Forms.DialogResult.Yes Then
                ' save without onboarding
                Me.chkOnboardThisEmployee.Checked = False
                If Me.SaveInfo() Then
                    Me.retCancelled = False
                    Call Me.Close()
                End If
            End If
        ElseIf Me.SaveInfo() Then
            ' SaveOnboarding runs only after SaveInfo returns True, so onboarding data is never
            ' written for a record that failed to save.
            Call Me.SaveOnboarding()

            Me.retCancelled = False

            ' clean exit
            Call Me.Close()
        End If

        Me.btnOK.Enabled = True
        Me.btnCancel.Enabled = True
        Me.btnEditOnboard.Enabled = True

    End Sub


    Private Sub OnAccrualEditClick(sender As Object, e As EventArgs)
        Call ShowAccrualEditor()
    End Sub

    ''' <summary>
    ''' Shared by the edit button and a double-click on the accrual list, and needs an accrual row
    ''' to be selected.
    ''' </summary>
    Private Sub ShowAccrualEditor()

        Dim psite As String
        Dim ppay As Integer
        Dim pacc As Integer

        Dim sl As ObsaTo.Core.StaffList
        Dim oAcc As clGroups.clAccrual

        If Me.lvwAccruals.SelectedItems.Count = 0 Then
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(425672), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' A Tag holding False blocks editing, while a Tag of Nothing allows it.
        If Me.lvwAccruals.Tag IsNot Nothing Then
            If CBool(Not Me.lvwAccruals.Tag) Then
                Exit Sub
            End If
        End If

        psite = ""
        ' The site passed on is the first configured site when no store is required, otherwise the
        ' main site name of the selected store.
        If Not Me.mbStoreReq Then
            ' Use Head Office Name
            psite = _comodFiles.GarviDex.Sites(0).SiteName
        Else
            ' Use Home Store Name
            psite = DirectCast(Me.cboStore.SelectedKey, SiteDetail).MainSiteName
        End If

        ppay = Me.mpayUse.IndexOfGroup(Me.cboPayGroup.Text)

        ' Wraps only the staffer being edited, since the accrual dialogs take a StaffList.
        sl = New ObsaTo.Core.StaffList
        sl.Items.Add(Me.mStaffMemberToChange)

        ' -1 is the value when NOTHING is selected.
        If ppay = -1 Then
            Exit Sub
        End If

        oAcc = Nothing
        ' pacc is -1 when the selected row's text is not an accrual of this pay group; oAcc then
        ' stays Nothing and the dialog gets Nothing.
        pacc = Me.mpayUse.Groups(ppay).IndexOfAccrual(Me.lvwAccruals.SelectedItems(0).Text)
        If pacc <> -1 Then
            oAcc = Me.mpayUse.Groups(ppay).Accruals(pacc)
        End If

        ' Both dialogs get the same arguments. The new-look one is shown under a WaitingOverlay
        ' that is disposed when ShowDialog returns.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                Call (New frmNewLookAccrual( _
                sl, _
                Me.mpayUse, _
                Me.mOrig.Code, _
                psite, _
                Me.lvwAccruals.SelectedItems(0).Text, _
                Me.dteStart.Value, _
                oAcc, _
                Me.dteAccrueAsAt.Value _
                ) With {.StartPosition = FormStartPosition.CenterParent}) _
                .ShowDialog(Me)
            End Using
        Else
            Call (New frmAccrual( _
            sl, _
            Me.mpayUse, _
            Me.mOrig.Code, _
            psite, _
            Me.lvwAccruals.SelectedItems(0).Text, _
            Me.dteStart.Value, _
            oAcc, _
            Me.dteAccrueAsAt.Value _
            )) _
            .ShowDialog(Me)
        End If

        ' Reloads after the dialog closes, whatever its result, so the list shows any edits.
        Call Me.LoadAccruals(True)

    End Sub

    Private Sub OnAccrualDoubleClick(sender As Object, e As EventArgs)
        Call ShowAccrualEditor()
    End Sub

    ''' <summary>
    ''' Changing the staff or pay level combo reloads accruals, while changing the site pay group
    ''' reloads the rate grid.
    ''' </summary>
    Private Sub OnStaffComboChanged(sender As Object, e As EventArgs)
        Call Me.LoadAccruals(True)
    End Sub

    Private Sub OnPayLevelChanged(sender As Object, e As EventArgs)
        Call Me.LoadAccruals(True)
    End Sub

    Private Sub OnSitePayGroupChanged(sender As Object, e As EventArgs)
        Call Me.LoadRateGrid()
    End Sub


    Private Sub PopulatePayLevels()
        Dim pitem As String
        Dim pstore As String
        Dim ppay As String
        Dim iStore As Integer
        Dim iStoreOnly As Integer
        Dim iPayGroupBatchToUse As Integer
        Dim strPayGroupBatchFilter As String
        Dim i As Integer

        ' Current text is kept so the choice can be restored after the list is rebuilt.
        pitem = Me.cboPayLevel.Text

        Me.cboPayLevel.Items.Clear()

        ppay = Me.cboPayGroup.Text

        If _comodFiles.GarviDex.UsePayGroupBatches Then
            ' will find a PayGroup with the same Batch as the Site and only display those

            pstore = Me.msSiteName
            If Me.mOrig.Sites.Count > 0 Then
                pstore = CStr(Me.mOrig.Sites(0))
            End If

            ' The site is the original staffer's first site if any, otherwise msSiteName.
            iStoreOnly = Me.FindSiteIndex(_comodFiles.GarviDex.Sites, pstore)

            strPayGroupBatchFilter = ""
            If iStoreOnly >= 0 Then
                ' if this site is combined with another, use the batch of the other site
                If _comodFiles.GarviDex.Sites(iStoreOnly).SeparatePayrollForMainSite <> "" Then
                    ' For a site whose payroll is combined with a main site, the main site's batch
                    ' is used. For example, a site pointing at site A filters by A's
                    ' PayGroupBatch.
                    iStore = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(iStoreOnly).SeparatePayrollForMainSite)
                    strPayGroupBatchFilter = _comodFiles.GarviDex.Sites(iStore).PayGroupBatch
                Else
                    strPayGroupBatchFilter = _comodFiles.GarviDex.Sites(iStoreOnly).PayGroupBatch
                End If
            End If

            For iPayGroupBatchToUse = 0 To _comodFiles.PayLevels.Count - 1
                ' An empty filter, from a site not found or having no batch, lets every batch
                ' through; with filter "X", a level in batch "Y" is skipped.
                If _comodFiles.PayLevels(iPayGroupBatchToUse).Batch = strPayGroupBatchFilter Or strPayGroupBatchFilter = "" Then
                    ' Levels with a blank PayGroup are offered for any pay group.
                    If _comodFiles.PayLevels(iPayGroupBatchToUse).PayGroup = ppay OrElse _comodFiles.PayLevels(iPayGroupBatchToUse).PayGroup = "" Then
                        ' Populate the pay group combo!
                        Me.cboPayLevel.Items.Add(_comodFiles.PayLevels(iPayGroupBatchToUse).Name)
                    End If
                End If
            Next iPayGroupBatchToUse

        Else

            For i = 0 To _comodFiles.PayLevels.Count - 1
                If _comodFiles.PayLevels(i).PayGroup = ppay OrElse _comodFiles.PayLevels(i).PayGroup = "" Then
                    ' Populate the pay group combo!
                    Me.cboPayLevel.Items.Add(_comodFiles.PayLevels(i).Name)
                End If
            Next

        End If

        ' The message-table entry goes in at index 0 after filling, so index 0 is always the
        ' fallback choice.
        Me.cboPayLevel.Items.Insert(0, StringTable.StringTable.GetMessageText(422186))

        If pitem <> "" Then
            If Me.cboPayLevel.SelectedIndex > 0 Then
                Me.cboPayLevel.SelectedIndex = -1
            End If

            Try
                ' Setting Text reselects a matching item. An exception falls back to index 0, and
                ' a silent non-match leaves -1, which the check below turns into 0.
                Me.cboPayLevel.Text = pitem

            Catch ex As Exception
                ' pitem value not within the list
                Me.cboPayLevel.SelectedIndex = 0

            End Try
        Else
            Me.cboPayLevel.SelectedIndex = 0
        End If

        If Me.cboPayLevel.SelectedIndex = -1 Then
            Me.cboPayLevel.SelectedIndex = 0
        End If

    End Sub


    Private Sub PopulatePayLevelAutoAdjust()
        Dim pitem As String
        Dim i As Integer
        Dim iLast As Integer
        Dim oItem As CustomComboBoxItem


        With Me
            pitem = .cboPayLevelAutoAdjust.Text

            .cboPayLevelAutoAdjust.Items.Clear()
            ' Sorting is turned off so the entry inserted at index 0 stays first and items keep
            ' the PayLevelAutoAdjust order.
            .cboPayLevelAutoAdjust.Sorted = False

            iLast = _comodFiles.PayLevelAutoAdjust.Count - 1

            For i = 0 To iLast

                ' Each item carries both the internal code and the display name, so the code can
                ' be read back from the selection.
                oItem = New CustomComboBoxItem
                oItem.QCode = _comodFiles.PayLevelAutoAdjust(i).InternalCode
                oItem.QName = _comodFiles.PayLevelAutoAdjust(i).Name

                .cboPayLevelAutoAdjust.Items.Add(oItem)

            Next

            .cboPayLevelAutoAdjust.Items.Insert(0, StringTable.StringTable.GetMessageText(422186))

            If pitem <> "" Then
                Try
                    .cboPayLevelAutoAdjust.Text = pitem

                Catch ex As Exception
                    ' pitem value not within the list
                    .cboPayLevelAutoAdjust.SelectedIndex = 0

                End Try
            Else
                .cboPayLevelAutoAdjust.SelectedIndex = 0
            End If

            ' A restored text that matched no item leaves no selection, so the index-0 entry is
            ' selected.
            If .cboPayLevelAutoAdjust.SelectedIndex = -1 Then
                .cboPayLevelAutoAdjust.SelectedIndex = 0
            End If

        End With

    End Sub

End Class
End Namespace
