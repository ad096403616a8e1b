' Asks the user to confirm before roster or timesheet work is restored, saved, discarded or
' replaced, and returns True when the caller may go on. ProcessRosterSelection looks for an
' auto-save image for the chosen roster type; it offers to restore the image only when it was read
' from the cloud. A restore puts the image's roster into _rosterV2 and reloads the view.
' ValidateRoster offers to save roster changes through a chain of checks, any of which can stop
' the save, and warns about the budget when nothing changed. ConfirmRosterReplace does the same
' save-or-discard prompt for timesheet changes, and RemoveControls empties a control tree from the
' leaves up.
Imports WelroDex.Cloud
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits Form


    ''' <summary>
    ''' Returns False only when the user answers Cancel. It returns True when no auto-save file
    ''' exists, the image was not read from the cloud, the user restored it, or the user confirmed
    ''' discarding it.
    ''' </summary>
    Private Function ProcessRosterSelection(ByVal intRosterType As enumRosterType) As Boolean

        Dim strRoster As String
        Dim imgSave As AutoSaveImage
        Dim dtePayPeriodStartDate As Date
        Dim intRotationWeek As Integer

        Dim strTemplateName As String

        Dim strQuestion As String

        Dim response As System.Windows.Forms.DialogResult

        Dim readFromCloud As Boolean

        Dim result As Boolean

        strRoster = ""

        strQuestion = ""

        ' Picks the auto-save name for the roster type. A value outside these three cases leaves
        ' strRoster empty, so the existence check below tests the folder path with only the
        ' message text appended.
        Select Case intRosterType

            Case enumRosterType.NORMAL_ROSTER

                strRoster = CStr(GetResourceByIndex(780408))

            Case enumRosterType.ROTATING_ROSTER

                strRoster = CStr(GetResourceByIndex(780436))

            Case enumRosterType.TEMPLATE

                strRoster = StringTable.StringTable.GetMessageText(780464)

        End Select

        ' If the file is missing there is nothing to recover, so the caller proceeds at once.
        If Not My.Computer.FileSystem.FileExists(Paths.Roster(CStr(GetSessionHost()), Session.modSession.Username) & StringTable.StringTable.GetMessageText(17466) & strRoster) Then

            result = True

            Return result

        End If

        readFromCloud = False
        imgSave = Nothing
        ' readFromCloud starts False and is checked after this call. The restore question appears
        ' only when the call leaves it True.
        imgSave = ReadAPIObject(Of AutoSaveImage)(False, Me, Paths.Roster(CStr(GetSessionHost()), Session.modSession.Username), strRoster, New AutoSaveImage, True, True, readFromCloud, True, False)

        ' These values are taken from the image once, so the question text and the reload after
        ' Yes use the same date, week or template name.
        dtePayPeriodStartDate = imgSave.StartDate
        intRotationWeek = imgSave.RotationWeek
        strTemplateName = imgSave.TemplateName

        If Not readFromCloud Then

            result = True

            Return result

        End If

        ' The question names what would be restored. For a normal roster that is the pay-period
        ' start date, formatted with a message-text pattern. For a rotating roster it is the
        ' rotation week number, and for a template it is the template name.
        ' GarviDex.FortnightlyRoster chooses between two wordings in the first two cases.
        Select Case intRosterType

            Case enumRosterType.NORMAL_ROSTER

                strQuestion = StringTable.StringTable.GetMessageText(780492) &
                              If(GarviDex.FortnightlyRoster, CStr(GetResourceByIndex(125882)), StringTable.StringTable.GetMessageText(125904)) &
                              CStr(GetResourceByIndex(237334)) &
                              Format(dtePayPeriodStartDate, StringTable.StringTable.GetMessageText(22826))

            Case enumRosterType.ROTATING_ROSTER

                strQuestion = CStr(GetResourceByIndex(780538)) &
                              CStr(If(GarviDex.FortnightlyRoster, GetResourceByIndex(125882), GetResourceByIndex(125904))) &
                              StringTable.StringTable.GetMessageText(4832) &
                              CStr(intRotationWeek)

            Case enumRosterType.TEMPLATE

                strQuestion = StringTable.StringTable.GetMessageText(780582) & strTemplateName & StringTable.StringTable.GetMessageText(32296)

        End Select

        ' The loop repeats only when the user answers No and then declines the second
        ' confirmation, which brings back the first question.
        Do

            response = MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(780620)) & strQuestion & StringTable.StringTable.GetMessageText(780718), MsgBoxStyle.YesNoCancel, Nothing)

            Select Case response

                Case System.Windows.Forms.DialogResult.Cancel

                    result = False

                    Exit Do

                Case System.Windows.Forms.DialogResult.Yes

                    HasChanges = True

                    ' _rosterV2 is replaced before the reload call, so RefreshRoster,
                    ' ShowRosterMonth or LoadRosterFile works on the restored roster.
                    _rosterV2 = imgSave.Rosterv2_0

                    Select Case intRosterType

                        Case enumRosterType.NORMAL_ROSTER

                            RefreshRoster(dtePayPeriodStartDate, True)

                        Case enumRosterType.ROTATING_ROSTER

                            ShowRosterMonth(intRotationWeek, True)

                        Case enumRosterType.TEMPLATE

                            LoadRosterFile(strTemplateName, True)

                    End Select

                    ' The roster files are deleted only after the reload call for the chosen type
                    ' has returned.
                    App.RosterHelpers.DeleteRosterFiles(False)

                    result = True

                    Exit Do

                Case System.Windows.Forms.DialogResult.No

                    ' DefaultButton2 makes No the default answer, so pressing Enter keeps the
                    ' auto-save image and goes back to the first question.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(780774)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.Yes Then

                        App.RosterHelpers.DeleteRosterFiles(False)

                        result = True

                        Exit Do

                    End If

            End Select

        Loop

        Return result

    End Function

    ''' <summary>
    ''' Returns True when the roster is read-only, the changes were saved, the user discarded them,
    ''' or nothing changed and the user accepted any over-budget warning. It returns False on Cancel
    ''' or when any save step fails.
    ''' </summary>
    Private Function ValidateRoster() As Boolean

        Dim result As Boolean

        Dim strOverBudget As String
        Dim strStaff As String
        Dim strRepublish As String
        Dim strRosterName As String
        Dim strBudget As String

        Dim response As System.Windows.Forms.DialogResult

        If App.RosterHelpers.IsReadOnly Then

            result = True

            Return result

        End If

        ' This name is inserted into every prompt below. The default covers normal rosters and any
        ' type not listed.
        strRosterName = CStr(GetResourceByIndex(37594))

        Select Case App.RosterHelpers.RosterType

            Case enumRosterType.ROTATING_ROSTER

                strRosterName = StringTable.StringTable.GetMessageText(881104)

            Case enumRosterType.TEMPLATE

                strRosterName = CStr(GetResourceByIndex(782056))

        End Select

        ' The overlay is disposed on every exit from this block, including the early Returns in
        ' the republish branch.
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            If HasChangedForNewLook(GetLeaveTemplateList(Me)) Then

                Beep()

                TriggerUpdate(waiting)

                strOverBudget = ""

                ' OverBudget fills strOverBudget when it returns True. In that case the save
                ' question is prefixed with that text and names the roster twice; otherwise a
                ' shorter question is shown.
                response = MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                    CStr(If(CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).OverBudget(strOverBudget),
                            strOverBudget & CStr(GetResourceByIndex(881170)) & strRosterName & CStr(GetResourceByIndex(881248)) & strRosterName & StringTable.StringTable.GetMessageText(23088),
                            CStr(GetResourceByIndex(881124)) & strRosterName & CStr(GetResourceByIndex(23088)))),
                    MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Nothing)

                Select Case response

                    Case System.Windows.Forms.DialogResult.Yes

                        ' FinishOperation is called only on the Yes path. On No or Cancel the
                        ' overlay is simply disposed at End Using.
                        FinishOperation(waiting)

                        ' The republish step applies only when the roster is published and its
                        ' shifts changed. If RepublishOptionalRoster returns False, the user is
                        ' told and the save stops. If it returns True, the user may still decline.
                        If IsRosterPublished(GetLeaveTemplateList(Me)) AndAlso HasShiftsChanged(GetLeaveTemplateList(Me)) Then

                            If RepublishOptionalRoster(Session.modSession.Username) Then

                                strRepublish = CStr(GetResourceByIndex(881526))
                                strRepublish = strRepublish & CStr(GetResourceByIndex(881756))

                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, strRepublish, MsgBoxStyle.YesNo, Nothing) = System.Windows.Forms.DialogResult.No Then

                                    result = False

                                    Return result

                                End If

                            Else

                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(881340)), MsgBoxStyle.OkOnly, Nothing)

                                result = False

                                Return result

                            End If

                        End If

                        ' The checks run in order: staff start dates, staff validation, the roster
                        ' editor, then the save. The first failure gives False and the later steps
                        ' do not run.
                        strStaff = ""

                        If CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).CheckStaffStartAfter(strStaff) Then

                            MessageDialogs.MessageBoxCompat.ShowMessage(CType(GetParentForm(Me), IWin32Window), CStr(GetResourceByIndex(881850)) & strStaff & CStr(GetResourceByIndex(881866)), MsgBoxStyle.OkOnly, Nothing)

                            result = False

                        ElseIf Not RosterCalculations.RosterHelpers.ValidateRosterStaff(Me, CurrentRoster, _rosterV1, _rosterV2) Then

                            result = False

                        ElseIf Not OpenRosterEditor(Me, GetRosterData(GetLeaveTemplateList(Me)), GetRosterApiV1(GetLeaveTemplateList(Me)), CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).GetRosterAPIv2_0()) Then

                            result = False

                        ElseIf Not SaveRosterOf(GetRosterView()) Then

                            result = False

                        Else

                            result = True

                        End If

                    Case System.Windows.Forms.DialogResult.No

                        ' No discards the changes by clearing the changed flag and the static
                        ' flag, so the caller may proceed without saving.
                        SetChangedForNewLook(GetLeaveTemplateList(Me), False)

                        SetStaticFlag(False)

                        result = True

                    Case Else

                        result = False

                End Select

            Else

                ' There are no unsaved changes, so only the budget is checked.
                waiting.ClearImage()

                strBudget = ""

                If Not CType(GetLeaveTemplateList(Me), RosterForms.RosterForm.ILeaveView).OverBudget(strBudget) Then

                    result = True

                ElseIf modMessageBox.Show(Me, strBudget & CStr(GetResourceByIndex(882022)) & strRosterName & CStr(GetResourceByIndex(23088)),
                                          CStr(GetResourceByIndex(778458)), MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.No Then

                    ' Any answer other than No counts as accepting the over-budget roster.
                    result = True

                Else

                    result = False

                End If

            End If

        End Using

        Return result

    End Function

    ''' <summary>
    ''' Walks the tree depth first. A control with no children is disposed and the ByRef variable is
    ''' set to Nothing. A parent is emptied but not disposed itself, and an argument that is not a
    ''' Control is ignored.
    ''' </summary>
    Public Sub RemoveControls(ByRef FromRoot As Object)
        Dim i As Integer

        If TypeOf FromRoot Is Control Then

            If CType(FromRoot, Control).Controls.Count = 0 Then

                CType(FromRoot, Control).Dispose()
                FromRoot = Nothing

                Return

            End If

            ' Children are visited from the last index down, so removals never shift an index that
            ' has not been visited yet.
            For i = CType(FromRoot, Control).Controls.Count - 1 To 0 Step -1

                RemoveControls(CType(FromRoot, Control).Controls(i))

                ' Disposing a child control also removes it from its parent's collection. Checking
                ' the index first avoids RemoveAt going out of range or removing a different
                ' control.
                If i < CType(FromRoot, Control).Controls.Count Then

                    CType(FromRoot, Control).Controls.RemoveAt(i)

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns True when there is no budget list, the timesheet has not changed, the save
    ''' succeeded, or the user discarded the changes. In the discard case the auto-save is deleted.
    ''' It returns False on Cancel or a failed save.
    ''' </summary>
    Private Function ConfirmRosterReplace() As Boolean

        Dim result As Boolean

        Dim response As System.Windows.Forms.DialogResult

        If GetBudgetList(Me) Is Nothing Then

            result = True

        ElseIf Not IsTimesheetChanged(GetBudgetList(Me)) Then

            result = True

        Else

            Beep()

            response = MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(882102)), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Nothing)

            Select Case response

                Case System.Windows.Forms.DialogResult.Yes

                    Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

                        If SaveTimesheetDayOf(GetBudgetList(Me)) Then

                            result = True

                        Else

                            result = False

                        End If

                    End Using

                Case System.Windows.Forms.DialogResult.No

                    DeleteAutoSave()

                    result = True

                Case Else

                    result = False

            End Select

        End If

        Return result

    End Function


End Class
End Namespace
