' Handles undo/redo button state and confirmed deletion of the roster or template being edited in
' this roster editor control. UpdateUndoRedoState reads the shared undo/redo cache.
' SaveDepartmentChanges first decides whether the department selection is a subset (a split) and
' builds a matching Yes/No prompt. On Yes it either deletes only the splits for the chosen
' departments, or deletes the roster or template files and data and asks the host to close the
' editor. Either path can then send a change notification and update the editor's labels.
Imports WelroDex._comodFiles
Imports WelroDex._comodMain
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    ''' <summary>
    ''' Undo needs the cache position above 1 and redo needs it below the cache length; finalising
    ''' the roster turns both off. For example, position 1 of 3 gives undo off and redo on.
    ''' </summary>
    Private Sub UpdateUndoRedoState()
        nbtUndo.Enabled = (WelroDex._comodMain.rstUndoRedo.CachePosition > 1) AndAlso Not RosterIsFinalised()
        nbtRedo.Enabled = (WelroDex._comodMain.rstUndoRedo.CachePosition < WelroDex._comodMain.rstUndoRedo.CacheLength) AndAlso Not RosterIsFinalised()
    End Sub

    Private Sub SaveDepartmentChanges(sender As Object, e As EventArgs)
        Dim sMsg As String
        Dim sFileMask As String
        Dim bSplitDepartments As Boolean
        Dim iDeptCount As Integer
        Dim lstDepartments As List(Of String)
        Dim sDeptName As String
        Dim sPublishedDept As String

        bSplitDepartments = False

        ' Split detection only runs when the department combo is shown; otherwise the whole roster
        ' or template is deleted.
        If cboDepartments.Visible Then
            iDeptCount = cboDepartments.Items.Count
            ' One special combo entry is left out of the count, so five items including it match
            ' four real departments and give no split.
            If cboDepartments.Items.Contains(GetObjectByIndex(211430)) Then
                iDeptCount = iDeptCount - 1
            End If

            If iDeptCount <> Depts.Items.Count Then
                bSplitDepartments = True
            ElseIf msNewDepartmentFilter.Count <> 0 AndAlso msNewDepartmentFilter.Count <> Depts.Items.Count Then
                bSplitDepartments = True
            End If
        End If

        sMsg = ""
        sFileMask = ""

        If bSplitDepartments Then
            sMsg = CStr(GetObjectByIndex(779716) & IIf(GarviDex.FortnightlyRoster, GetObjectByIndex(125882), StringTable.StringTable.GetMessageText(125904)) & StringTable.StringTable.GetMessageText(237334) & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(22826)))

            ' For any roster type other than a normal roster, the prompt is rebuilt around the
            ' department filter instead of the fortnightly/weekly wording and date.
            If App.RosterHelpers.RosterType <> WelroDex.modEnums.enumRosterType.NORMAL_ROSTER Then
                sMsg = CStr(GetObjectByIndex(779904) & App.RosterHelpers.DepartmentFilter & GetObjectByIndex(780096))
            End If
        Else
            sMsg = CStr(GetObjectByIndex(780142)) & CStr(If(GarviDex.FortnightlyRoster, GetObjectByIndex(125882), StringTable.StringTable.GetMessageText(125904))) & CStr(GetObjectByIndex(237334)) & Format(App.RosterHelpers.RosterDate, CStr(GetObjectByIndex(22826)))

            If App.RosterHelpers.RosterType <> WelroDex.modEnums.enumRosterType.NORMAL_ROSTER Then
                sMsg = StringTable.StringTable.GetMessageText(780320) & App.RosterHelpers.DepartmentFilter & CStr(GetObjectByIndex(780096))
            End If
        End If

        ' No is the default button, and answering No leaves before anything is deleted.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, sMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, StringTable.StringTable.GetMessageText(780122)) = DialogResult.No Then
            Exit Sub
        End If

        If bSplitDepartments Then
            ' Only the splits for the departments in the new filter are removed; the roster stays
            ' loaded and the editor is not closed.
            ExtDeleteSplitsForDepartment(msNewDepartmentFilter)
        Else
            If App.RosterHelpers.RosterType = WelroDex.modEnums.enumRosterType.NORMAL_ROSTER Then
                ' The file mask comes from the roster date for normal rosters and from the
                ' department filter otherwise; a failed file deletion is ignored and the removal
                ' carries on.
                sFileMask = CStr(Format(App.RosterHelpers.RosterDate, CStr(GetObjectByIndex(12760))) & GetObjectByIndex(779704))
                Try
                    DeleteFiles(Paths.Roster(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username), sFileMask)
                Catch ex As Exception
                End Try
            Else
                sFileMask = App.RosterHelpers.DepartmentFilter & StringTable.StringTable.GetMessageText(764628)
                Try
                    DeleteFiles(Paths.Roster(WelroDex.Cloud.Session.modSession.Host, WelroDex.Cloud.Session.modSession.Username), sFileMask)
                Catch ex As Exception
                End Try
            End If

            Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                If App.RosterHelpers.RosterType = WelroDex.modEnums.enumRosterType.NORMAL_ROSTER Then
                    If WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Published(CurrentRoster) Then
                        DeletePublishedRosterSnapshot(WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate)

                        ' If no accessible departments come back, every department in Depts is
                        ' used, with repeated names added once.
                        lstDepartments = Access.AccessibleDepartments()
                        If lstDepartments.Count = 0 Then
                            For iDept As Integer = 0 To Depts.Items.Count - 1
                                sDeptName = Depts.Items(iDept).Name
                                If Not lstDepartments.Contains(sDeptName) Then
                                    lstDepartments.Add(sDeptName)
                                End If
                            Next
                        End If

                        ' Each department is added to PublishedDepts before PublishRosterChanges
                        ' runs, so the republish covers all of them.
                        For iPublished As Integer = 0 To lstDepartments.Count - 1
                            sPublishedDept = lstDepartments(iPublished)
                            If Not CurrentRoster.PublishedDepts.Contains(sPublishedDept) Then
                                CurrentRoster.PublishedDepts.Add(sPublishedDept)
                            End If
                        Next

                        App.RosterHelpers.PublishRosterChanges(CurrentRoster, Nothing, lstDepartments)
                    End If

                    ' The roster is deleted only after any published snapshot has been removed and
                    ' republished.
                    WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Delete(Me.ParentForm, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, True)
                Else
                    WelroDex.RosterUtilsv2_0._Template.modAPITemplate.Delete(Me.ParentForm, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.DepartmentFilter, True)
                End If

                ' Clearing Days leaves no deleted days in memory; the roster is then unlocked,
                ' marked unchanged and a close is requested.
                CurrentRoster.Days = New ObsaTo.Core.Roster.DayList()

                App.RosterHelpers.IsLocked = False
                SetRosterChanged(False)
                RaiseNeedsCloseEvent()
            End Using
        End If

        ' The change email goes out on both the split path and the full-delete path whenever the
        ' setting is on.
        If GlobalSettings.Roster.EmailOnRosterChanges Then
            NotifyRosterChange(GeneratedRoster, CurrentRoster, StaffAPI, True)
        End If

        ' A split only sets the change flag; a full delete also resets the control text and clears
        ' the published label.
        If bSplitDepartments Then
            mbChangedForNewLook = True
        Else
            SetUserControlText(Me, BuildAppVersionInfo())
            SetLabelText(GetPublishedLabel(Me), "")
            mbChangedForNewLook = False
        End If
    End Sub

End Class
End Namespace
