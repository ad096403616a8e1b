' Validates the roster under a waiting overlay, then publishes it by the channel set in the global
' roster settings: email, portal only or SMS. Before branching it reads the currently published
' snapshot and, when nothing is published yet, stores the generated roster as a first published
' baseline. Each branch marks the roster's days as published and takes copies of CurrentRoster and
' of the published snapshot before SaveRoster runs. When the copy counts as published, the branch
' then pushes the changes, stores the published roster and sends a push notification.
Imports Core = ObsaTo.Core
Imports WelroDex

Namespace RosterForms2
    Partial Friend Class RosterEditor
        Inherits WelroDex.uctRosterAPIv2_0

        ''' <summary>
        ''' Runs entirely on the UI thread, so each dialog shown here blocks until the user answers
        ''' it, and any cancel returns before the roster is changed or saved.
        ''' </summary>
        Private Sub PublishButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click
            Dim valid As Boolean = False
            ' The Using block disposes the overlay once validation finishes, including when
            ' ValidateRoster throws, so the overlay never stays over the parent form.
            Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                valid = ValidateRoster()
            End Using
            ' A roster that fails validation is neither saved nor published.
            If Not valid Then Return

            'grab current published roster if there is one
            Dim ogpublished_roster As Core.Roster = modRosterPublishing.GetPublishedRosterSnapShot(Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, False)
            'already published
            Dim isAlreadyPublished As Boolean = RosterUtilsv2_0.modAPIRosterv2_0.Published(ogpublished_roster)
            modRosterPublishing.HasShifts(ogpublished_roster)
            ' The branch runs only when nothing is published yet but the generated roster already
            ' counts as published. With And rather than AndAlso, both Published calls are
            ' evaluated.
            If Not isAlreadyPublished And RosterUtilsv2_0.modAPIRosterv2_0.Published(GeneratedRoster) Then
                ' When the old snapshot has no shifts, the generated roster is stored as the
                ' published baseline. The snapshot is then read again using the roster's own start
                ' date, so later comparisons have something to diff against.
                If Not modRosterPublishing.HasShifts(ogpublished_roster) Then
                    Dim depts As New List(Of String)
                    ' When departments are not in use, depts stays an empty list, and that empty
                    ' list is what SetPublishedRoster receives.
                    If _comodFiles.Depts.Use Then
                        depts = App.RosterHelpers.FilterDepartmentsForUser(modRosterPublishing.GetAllDeptsInRoster(GeneratedRoster))
                    End If
                    modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, GeneratedRoster, depts, Me.ParentForm)
                    ogpublished_roster = modRosterPublishing.GetPublishedRosterSnapShot(Cloud.Session.modSession.Username, GetRosterStartDate(GeneratedRoster), False)
                End If
            End If

            Select Case _comodFiles.GlobalSettings.Roster.Publish
                Case modEnums.enmRosterPublishOptions.EMAIL
                    ' Stays Nothing unless CurrentRoster already counts as published and is a
                    ' normal roster, and the email form is given that Nothing value.
                    Dim differences As SortedList(Of String, String) = Nothing
                    If RosterUtilsv2_0.modAPIRosterv2_0.Published(CurrentRoster) Then
                        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                            differences = Global.RosterComparisons.RosterComparison.GetRosterDifferencesV2_1(ogpublished_roster, CurrentRoster, _comodFiles.Access.AccessibleDepartments())
                            ' Zero differences means republishing would change nothing, so the
                            ' user is asked to confirm, and No ends the handler before any dialog
                            ' or save.
                            If differences.Count = 0 Then
                                Dim msg As String = GetObjectByIndex(998830)
                                msg &= GetObjectByIndex(998950)
                                msg &= StringTable.StringTable.GetMessageText(666206)
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.YesNo, GetObjectByIndex(999160)) = DialogResult.No Then Return
                            End If
                        End If
                    End If

                    ' The form receives a printable conversion of CurrentRoster, while
                    ' CurrentRoster itself is only changed after the form closes without
                    ' cancelling.
                    Dim publish As New frmNewLookEmailSend(App.RosterHelpers.RosterDate, ConvertRosterForPrinting(App.RosterHelpers.RosterDate, CurrentRoster), differences, App.RosterHelpers.RosterType, App.RosterHelpers.DepartmentFilter)
                    publish.ShowDialog(Me)
                    ' Disposes the form before returning, because the normal path's Dispose at the
                    ' end of this case is skipped.
                    If publish.retCancelled Then publish.Dispose() : Return

                    For cntr As Integer = 0 To CurrentRoster.Days.Count - 1
                        Dim day As Date = CurrentRoster.Days.Keys(cntr)
                        ' In the email path, days are marked published only for a normal roster,
                        ' and every other roster type sets them False. The portal and SMS paths
                        ' always set True.
                        CurrentRoster.Days(day).Published = (App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER)
                    Next

                    If _comodFiles.Depts.Use Then
                        With CurrentRoster
                            ' Merges the departments chosen in the email form into PublishedDepts,
                            ' skipping any already present, so earlier published departments are
                            ' kept.
                            For cntr As Integer = 0 To publish.PublishedDepartments.Count - 1
                                Dim dept As String = publish.PublishedDepartments(cntr)
                                If .PublishedDepts.Contains(dept) = False Then .PublishedDepts.Add(dept)
                            Next
                        End With
                    End If

                    Dim Published_Roster As Core.Roster
                    Dim originalRoster As Core.Roster
                    ' Core.FASTER only picks the copy method. Either way, both copies are taken
                    ' before SaveRoster, so publishing works from the state as it was at this
                    ' point.
                    If Core.FASTER Then
                        Published_Roster = Core.APIClone(Of Core.Roster)(CurrentRoster)
                        originalRoster = Core.APIClone(Of Core.Roster)(ogpublished_roster)
                    Else
                        Published_Roster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(CurrentRoster))
                        originalRoster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(ogpublished_roster))
                    End If

                    SaveRoster()
                    If RosterUtilsv2_0.modAPIRosterv2_0.Published(Published_Roster) Then
                        ' Changes are pushed first, and the published roster is stored afterwards,
                        ' with the same department list for both calls.
                        App.RosterHelpers.PublishRosterChanges(originalRoster, Published_Roster, publish.PublishedDepartments)
                        modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, Published_Roster, publish.PublishedDepartments, Me.ParentForm)
                        ' isAlreadyPublished was computed before any baseline was stored above, so
                        ' it reflects the state from before this click.
                        modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, _comodFiles.GarviDex.FortnightlyRoster, isAlreadyPublished, modRosterPublishing.RosterPushWhat.Staff, publish.PublishedStaff)
                    End If
                    publish.Dispose()

                Case modEnums.enmRosterPublishOptions.PORTAL_ONLY
                    Dim selectedDepts As New List(Of String)
                    Dim sdeparts As New List(Of String)
                    Dim cancelled As Boolean = False
                    ' Departments are offered only from those in the roster that the user may see.
                    ' Closing the dialog without OK, or choosing no department, counts as a
                    ' cancel.
                    If _comodFiles.Depts.Use Then
                        sdeparts = App.RosterHelpers.FilterDepartmentsForUser(modRosterPublishing.GetAllDeptsInRoster(CurrentRoster))
                        With New frmNewLookDeptSelection(sdeparts)
                            If .ShowDialog() = DialogResult.OK Then
                                cancelled = (.SelectedDepartments.Count = 0)
                                selectedDepts = .SelectedDepartments
                            Else
                                cancelled = True
                            End If
                            .Dispose()
                        End With
                    End If
                    ' When departments are not in use, no dialog is shown, cancelled stays False,
                    ' and selectedDepts stays empty.
                    If cancelled Then Return

                    If _comodFiles.Depts.Use Then
                        With CurrentRoster
                            For cntr As Integer = 0 To selectedDepts.Count - 1
                                Dim dept As String = selectedDepts(cntr)
                                If .PublishedDepts.Contains(dept) = False Then .PublishedDepts.Add(dept)
                            Next
                        End With
                    End If

                    For cntr As Integer = 0 To CurrentRoster.Days.Count - 1
                        Dim day As Date = CurrentRoster.Days.Keys(cntr)
                        CurrentRoster.Days(day).Published = True
                    Next

                    Dim Published_Roster As Core.Roster
                    Dim originalRoster As Core.Roster
                    If Core.FASTER Then
                        Published_Roster = Core.APIClone(Of Core.Roster)(CurrentRoster)
                        originalRoster = Core.APIClone(Of Core.Roster)(ogpublished_roster)
                    Else
                        Published_Roster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(CurrentRoster))
                        originalRoster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(ogpublished_roster))
                    End If

                    SaveRoster()
                    If RosterUtilsv2_0.modAPIRosterv2_0.Published(Published_Roster) Then
                        ' Compares the uncopied snapshot with the published copy. Each key of the
                        ' result is collected below as a staff entry for the notification.
                        Dim differences As SortedList(Of String, String) = Global.RosterComparisons.RosterComparison.GetRosterDifferencesV2_1(ogpublished_roster, Published_Roster, _comodFiles.Access.AccessibleDepartments())
                        App.RosterHelpers.PublishRosterChanges(originalRoster, Published_Roster, selectedDepts)
                        modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, Published_Roster, selectedDepts, Me.ParentForm)
                        ' A notification goes out only when something differs. For example, three
                        ' difference keys produce a three-entry staff list, and an empty result
                        ' sends nothing.
                        If differences.Count > 0 Then
                            Dim changedStaff As New List(Of String)
                            For cntr As Integer = 0 To differences.Count - 1
                                changedStaff.Add(differences.Keys(cntr))
                            Next
                            If changedStaff.Count > 0 Then
                                modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, _comodFiles.GarviDex.FortnightlyRoster, isAlreadyPublished, modRosterPublishing.RosterPushWhat.Staff, changedStaff)
                            End If
                        End If
                    End If

                Case modEnums.enmRosterPublishOptions.SMS
                    ' SMS publishing needs SMS enabled in the settings, and otherwise the user is
                    ' offered a page to enable it instead.
                    If _comodFiles.GarviDex.SMS.Enabled Then
                        Dim publish As New frmNewLookSMSSend(App.RosterHelpers.RosterDate, ConvertRosterForPrinting(App.RosterHelpers.RosterDate, CurrentRoster))
                        publish.ShowDialog(Me)
                        If publish.retCancelled Then publish.Dispose() : Return

                        For cntr As Integer = 0 To CurrentRoster.Days.Count - 1
                            Dim day As Date = CurrentRoster.Days.Keys(cntr)
                            CurrentRoster.Days(day).Published = True
                        Next

                        Dim Published_Roster As Core.Roster
                        Dim originalRoster As Core.Roster
                        If Core.FASTER Then
                            Published_Roster = Core.APIClone(Of Core.Roster)(CurrentRoster)
                            originalRoster = Core.APIClone(Of Core.Roster)(ogpublished_roster)
                        Else
                            Published_Roster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(CurrentRoster))
                            originalRoster = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(ogpublished_roster))
                        End If

                        SaveRoster()
                        If RosterUtilsv2_0.modAPIRosterv2_0.Published(Published_Roster) Then
                            ' Unlike the email and portal paths, this path does not add the form's
                            ' departments to CurrentRoster.PublishedDepts before saving.
                            App.RosterHelpers.PublishRosterChanges(originalRoster, Published_Roster, publish.PublishedDepartments)
                            modRosterPublishing.SetPublishedRoster(Cloud.Session.modSession.Username, Published_Roster, publish.PublishedDepartments, Me.ParentForm)
                            modRosterPublishing.SendPushNotificationRosterPublished(Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, _comodFiles.GarviDex.FortnightlyRoster, isAlreadyPublished, modRosterPublishing.RosterPushWhat.Staff, publish.PublishedStaff)
                        End If
                        publish.Dispose()
                    Else
                        ' DefaultButton2 makes No the default, so pressing Enter declines to open
                        ' the page.
                        If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(784608), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                            Try
                                ' The target is built from two resource strings placed around the
                                ' assembly name. If launching it throws, the user sees a message
                                ' and the roster is left unchanged.
                                Process.Start(GetObjectByIndex(784908) & My.Application.Info.AssemblyName & GetObjectByIndex(17374))
                            Catch ex As Exception
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, GetObjectByIndex(999204), MsgBoxStyle.OkOnly, Nothing)
                            End Try
                        End If
                    End If

                Case Else
                    ' An unknown publish option returns without saving or publishing anything,
                    ' although the baseline above may already have been stored.
                    Return
            End Select
        End Sub

    End Class
End Namespace
