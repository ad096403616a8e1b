' Adds a new staff member from the staff list and checks proposed staff names against the rows
' already listed. LaunchAddStaff chooses which database and store key to work against from the
' payroll bureau settings, loads pay details, shows a staff editor dialog modally, and on
' confirmation re-reads staff and repopulates the list with the returned name. ExtCheckUpdateOK
' scans the lvwStaff rows and returns an empty string when a name is acceptable, or a message
' naming the clash. ShowStaffEditor runs OpenStaffEditor under a waiting overlay while a capture
' is in progress.
Imports ObsaTo.Core
Imports WelroDex
Imports AppSettings

Namespace StaffRoster
Partial Class StaffListForm
    Inherits Form
    Implements frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector

    Private Sub add_click(sender As Object, e As EventArgs)
        ShowStaffEditor()
    End Sub

    ''' <summary>
    ''' The new staff and detail items start blank and are filled in by the editor, while ccode and
    ''' cstore are passed as empty strings.
    ''' </summary>
    Private Sub LaunchAddStaff(sender As Object, e As EventArgs) Handles btnCreate.Click

        Dim newstaff As New StaffListItem
        Dim newstaffItem As New StaffListItem
        Dim tmp5 As New StaffDetailListItem
        Dim tmp6 As New StaffDetailListItem

        Dim ccode As String
        Dim cstore As String

        ccode = ""
        cstore = ""

        Dim casualtq As PayDetails
        Dim frmSEb As frmStaffEdit_API

        ' A site under a centralised bureau that is not itself the bureau uses the session
        ' username as both the database and the store key.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            Dim tmpUsername As String
            Dim payChanged As Boolean
            Dim staffOnboardingEnabled As Boolean

            tmpUsername = WelroDex.Cloud.Session.modSession.Username

            ' Onboarding can only be enabled when a Flare API key is set, whatever the site
            ' setting says.
            If _comodFiles.GarviDex.Flare.APIKey <> "" Then
                staffOnboardingEnabled = _comodFiles.SiteSettings.StaffOnboardingEnabled
            Else
                staffOnboardingEnabled = False
            End If

            payChanged = False

            casualtq = New PayDetails
            Call _comodSerialise.ReadPayDetailsAPI2_0(Me, tmpUsername, Nothing, casualtq, True)

            ' During a capture the new-look editor is given tmp5 and tmp6; otherwise the classic
            ' editor gets fresh detail items.
            If ControlHelpers.CaptureInProgress Then
                frmSEb = New frmNewLookStaffEdit_API(newstaff, newstaffItem, tmp5, tmp6, AllStaff, ccode, cstore, False, Me, tmpUsername, tmpUsername, payChanged, staffOnboardingEnabled, casualtq)
            Else
                frmSEb = New frmStaffEdit_API(newstaff, newstaffItem, New StaffDetailListItem, New StaffDetailListItem, AllStaff, ccode, cstore, False, Me, tmpUsername, tmpUsername, payChanged, staffOnboardingEnabled, casualtq)
            End If

            frmSEb.ShowDialog(Me)
            ' Staff are re-read only when the dialog was not cancelled, so the list keeps its
            ' current contents on cancel.
            If frmSEb.retCancelled = False Then
                Call _comodSerialise.ReadStaffAPI2_0(Me, tmpUsername, tmpUsername, ActiveStaff, AllStaff, False)
                PopulateStaffList(frmSEb.retFirstName, frmSEb.retSurname, False)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frmSEb.Dispose()

            Call _comodLockForm.ForceReEnableControls(Nothing)
        Else

            Dim storeCode As StoreItem
            Dim tmpstore As String
            Dim tmpDatabase As String
            Dim frmSEn As frmNewLookStaffEdit_API

            ' Only the bureau takes a store from cboStore; if nothing is selected there, storeCode
            ' is Nothing and the username fallback below applies.
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                storeCode = CType(cboStore.SelectedKey, StoreItem)
            Else
                storeCode = Nothing
            End If

            If Not storeCode Is Nothing Then
                tmpstore = storeCode.Code
            Else
                tmpstore = WelroDex.Cloud.Session.modSession.Username
            End If

            If Not storeCode Is Nothing Then
                ' A selected store supplies its Source as the database; without one, the database
                ' is the same value as the store key.
                tmpDatabase = CStr(storeCode.Source)
            Else
                tmpDatabase = tmpstore
            End If

            casualtq = New PayDetails
            Call _comodSerialise.ReadPayDetailsAPI2_0(Me, tmpDatabase, Nothing, casualtq, True)

            If ControlHelpers.CaptureInProgress Then
                ' The onboarding flag applies the same API-key rule as the other branch, written
                ' inline with AndAlso.
                frmSEn = New frmNewLookStaffEdit_API(newstaff, newstaffItem, tmp5, tmp6, AllStaff, ccode, cstore, False, Me, tmpDatabase, tmpstore, False, _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled, casualtq)

                frmSEn.ShowDialog(Me)
                If frmSEn.retCancelled = False Then
                    Call _comodSerialise.ReadStaffAPI2_0(Me, tmpDatabase, tmpstore, ActiveStaff, AllStaff, False)
                    ' The third argument is True only when an entry past the first is selected in
                    ' cbOnboard.
                    PopulateStaffList(frmSEn.retFirstName, frmSEn.retSurname, cbOnboard.SelectedIndex > 0)
                End If
                frmSEn.Dispose()
            Else
                frmSEb = New frmStaffEdit_API(newstaff, newstaffItem, New StaffDetailListItem, New StaffDetailListItem, AllStaff, ccode, cstore, False, Me, tmpDatabase, tmpstore, False, _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled, casualtq)

                frmSEb.ShowDialog(Me)
                If frmSEb.retCancelled = False Then
                    Call _comodSerialise.ReadStaffAPI2_0(Me, tmpDatabase, tmpstore, ActiveStaff, AllStaff, False)
                    PopulateStaffList(frmSEb.retFirstName, frmSEb.retSurname, cbOnboard.SelectedIndex > 0)
                End If
                frmSEb.Dispose()
            End If

            ' Pay groups are re-read with an empty argument on this branch only.
            Call _comodSerialise.CentralisedReadPayGroups("")
            Call _comodLockForm.ForceReEnableControls(Nothing)
        End If
    End Sub


    Public Function ExtCheckUpdateOK(ByVal FullSiteName As String, ByVal FullName As String, ByVal Creating As Boolean) As String Implements frmStaffEdit_API.iParent.ExtCheckUpdateOK

        Dim i As Integer
        Dim lst As ListView
        Dim maxi As Integer
        Dim tmpf As String
        Dim f As Boolean

        Dim x As String

        ' An empty name is rejected at once with message 433060, before any row is scanned.
        If FullName = "" Then
            x = StringTable.StringTable.GetMessageText(433060)
            Return x
        End If

        lst = lvwStaff
        maxi = lst.Items.Count - 1
        i = 0

        While i <= maxi
            tmpf = ""

            ' The row's full name is the surname alone, the first name alone, or both joined by
            ' resource 4832, e.g. "Ann" and "Lee" give "Ann", the separator, then "Lee".
            If lst.Items(i).SubItems(_nameColumn).Text <> "" Then
                If lst.Items(i).SubItems(FirstNameColumn).Text = "" Then
                    tmpf = lst.Items(i).SubItems(_nameColumn).Text
                Else
                    tmpf = lst.Items(i).SubItems(FirstNameColumn).Text & CStr(GetStringResource(4832)) & lst.Items(i).SubItems(_nameColumn).Text
                End If
            Else
                tmpf = lst.Items(i).SubItems(FirstNameColumn).Text
            End If

            ' By default every row takes part. Only at a bureau with AllowSameNameAtDiffStore set
            ' are rows limited to those whose site column equals FullSiteName.
            f = True

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    f = lst.Items(i).SubItems(SiteColumn).Text = FullSiteName
                    If Not _comodFiles.GarviDex.AllowSameNameAtDiffStore Then
                        f = True
                    End If
                End If
            End If

            ' UCase makes the comparison case-insensitive, so "ann lee" clashes with "Ann Lee".
            If UCase(FullName) = UCase(tmpf) Then
                If f = True Then
                    ' When editing, a match on the focused row is skipped as the record itself;
                    ' when creating, any match is a clash.
                    If Creating OrElse i <> lst.FocusedItem.Index Then
                        ' In per-store mode the message ends with resource 439198, otherwise with
                        ' resource 34868.
                        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso _comodFiles.GarviDex.AllowSameNameAtDiffStore Then
                            x = StringTable.StringTable.GetMessageText(433192) & tmpf & CStr(GetStringResource(439198))
                            Return x
                        End If

                        x = CStr(GetStringResource(433192)) & tmpf & CStr(GetStringResource(34868))
                        Return x
                    End If
                End If
            End If

            i = i + 1
        End While

        lst = Nothing
        ' Reaching here means no row clashed, and the empty string signals that the name is
        ' acceptable.
        x = ""

        Return x

    End Function

    ''' <summary>
    ''' The Using block closes the overlay once OpenStaffEditor returns or throws.
    ''' </summary>
    Private Sub ShowStaffEditor()
        If ControlHelpers.CaptureInProgress Then
            Using overlay As New ControlHelpers.WaitingOverlay(Me.ParentForm)
                OpenStaffEditor()
            End Using
        Else
            OpenStaffEditor()
        End If
    End Sub

End Class
End Namespace
