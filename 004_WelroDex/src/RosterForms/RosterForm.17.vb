' Recovers, writes and steps through saved copies of the roster shown on this form. OnAutoSaveTick
' writes an AutoSaveImage to a file whose name depends on the roster type. TryLoadRoster looks for
' that same file and asks the user whether to restore it. Both sides share _currentRoster2 and
' StaffRoster, and the tick writes only while _autoSavePending is set. The undo and redo handlers
' instead replace _currentRoster2 from files in the Archives folder and then redraw the roster
' control.
Imports ObsaTo
Imports SolriNia
Imports WelroDex
Imports WelroDex.modEnums


Namespace RosterForms


Partial Class RosterForm
    Inherits Form


    ''' <summary>
    ''' Returns False only when the user picks Cancel. Having no auto save, restoring it or
    ''' discarding it all return True.
    ''' </summary>
    Private Function TryLoadRoster(ByVal rosterType As enumRosterType) As Boolean

        Dim autoSaveFilename As String = ""
        Dim msg As String = ""

        Select Case rosterType
            Case enumRosterType.NORMAL_ROSTER
                autoSaveFilename = "_Roster.Auto.Save.xml"
            Case enumRosterType.ROTATING_ROSTER
                autoSaveFilename = "_Roster_Rotating.Auto.Save.xml"
            Case enumRosterType.TEMPLATE
                autoSaveFilename = StringTable.StringTable.GetMessageText(780464)
        End Select

        Dim autoSaveRead As Boolean = False

        ' If no auto save file exists under the current host and user's roster path, the method
        ' returns True and loads nothing.
        If Not My.Computer.FileSystem.FileExists(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\" & autoSaveFilename) Then Return True

        'Define Object
        Dim readAutoSave As AutoSaveImage = Nothing

        'Read Auto Saved Roster
        readAutoSave = ReadAPIObject(Of AutoSaveImage)(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), autoSaveFilename, New AutoSaveImage, True, True, autoSaveRead, True, False)

        Dim startDate As Date = readAutoSave.StartDate
        Dim rotationWeek As Integer = readAutoSave.RotationWeek
        Dim templateName As String = readAutoSave.TemplateName

        ' A failed read counts as having no auto save. The three values above are then never used.
        If Not autoSaveRead Then Return True

        'Show saved roster?
        Select Case rosterType
            Case enumRosterType.NORMAL_ROSTER
                ' With FortnightlyRoster set, the text reads "Biweekly Roster," followed by the
                ' start date in "dd MMMM, yyyy" form. Otherwise it reads "Roster" followed by that
                ' date.
                msg = "There is an auto save for " & If(_comodFiles.GarviDex.FortnightlyRoster, "Biweekly Roster,", "Roster") & " " & Format(startDate, "dd MMMM, yyyy")

            Case enumRosterType.ROTATING_ROSTER
                ' For example, rotation week 3 without FortnightlyRoster gives "There is an auto
                ' save for Roster Week 3".
                msg = "There is an auto save for " & If(_comodFiles.GarviDex.FortnightlyRoster, "Biweekly Roster,", "Roster") & " Week " & rotationWeek

            Case enumRosterType.TEMPLATE
                msg = "There is an auto save for '" & templateName & "'"

        End Select

' The question is asked again through GoTo until the user gives an answer that ends the method.
askUser:
        Select Case MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(780620) & msg & "." & vbCrLf & vbCrLf _
                      & "Do you want to open this saved roster?", MsgBoxStyle.YesNoCancel, Nothing)

            Case DialogResult.Cancel
                Return False

            Case DialogResult.Yes
                If Not autoSaveRead Then GoTo askUser

                ' _isLoading is set before the rosters are swapped in and is left set on this
                ' path.
                _isLoading = True
                ' These two assignments restore the same pair that OnAutoSaveTick stored: the
                ' edited roster and StaffRoster.
                _currentRoster2 = readAutoSave.Rosterv2_0
                StaffRoster = readAutoSave.RosterOrigv2_0

                'Re-apply weekEnding date
                SetRosterDate(rosterType, startDate)

                ' Only the rotating case passes the saved week, and only the template case passes
                ' the saved template name.
                Select Case rosterType
                    Case enumRosterType.NORMAL_ROSTER
                        LoadRosterView(rosterType, False, 0, "", False)
                    Case enumRosterType.ROTATING_ROSTER
                        LoadRosterView(rosterType, False, rotationWeek, "", False)
                    Case enumRosterType.TEMPLATE
                        LoadRosterView(rosterType, False, 0, templateName, False)
                End Select

                Return True

            Case DialogResult.No
                ' The confirmation defaults to No, and any answer other than Yes goes back to the
                ' first question.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure.." & vbCrLf & vbCrLf _
                       & "Auto save will be erased.", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes Then
                    GoTo askUser
                End If

                ' After DeleteRosterFile runs, the form carries on as if no auto save had been
                ' found.
                DeleteRosterFile(False)
                Return True

            ' Any other dialog result repeats the question.
            Case Else
                GoTo askUser

        End Select

    End Function

    ''' <summary>
    ''' Runs only when departments are defined. It stops at the first staff member who is not
    ''' terminated and for whom HasNoDepartments is true for the logged-in user. It then shows one
    ''' warning that names the first department.
    ''' </summary>
    Private Sub CheckDepartmentAccess()

        If _comodFiles.GarviDex.Departments.Count > 0 Then

            Dim count As Integer = App.RosterHelpers.CurrentStaff.Count - 1

            For t As Integer = 0 To count

                If Not App.RosterHelpers.CurrentStaff(t).IsTerminated Then

                    If RosterRules2.StaffRosterHelpers.HasNoDepartments(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(t).Code) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please log in as '" & _comodFiles.GarviDex.Departments(0).Name & "' (DM Level Required) to alter Max Consultants for this department.", MsgBoxStyle.Exclamation, Nothing)
                        Exit Sub
                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Both helpers pass the index straight on to shared tab selection helpers, looked up from this
    ''' form.
    ''' </summary>
    Private Sub SetPageIndex(ByVal index As Integer)
        SelectTabIndex(GetFormInstance(Me), index)
    End Sub

    Private Sub SetSelectedTab(ByVal index As Integer)
        SelectPaysTab(GetPaysTabControl(Me), index)
    End Sub

    ''' <summary>
    ''' Skips the tick while a capture is in progress or while neither roster is loaded.
    ''' </summary>
    Private Sub OnAutoSaveTick(sender As Object, e As EventArgs)

        Dim autoSave As AutoSaveImage

        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        If _legacyRoster Is Nothing AndAlso _currentRoster2 Is Nothing Then Exit Sub

        ' The lock on _pageState keeps this write from overlapping other code that locks the same
        ' object.
        SyncLock _pageState

            If _autoSavePending Then

                ' The flag is cleared before writing, so later ticks write nothing until something
                ' sets it again.
                _autoSavePending = False

                autoSave = New AutoSaveImage(_currentRoster2, StaffRoster)

                ' Each roster type writes to the same file name that TryLoadRoster checks. It also
                ' stores the one field that the restore prompt shows: the start date, the rotation
                ' week, or DepartmentFilter as the template name.
                Select Case App.RosterHelpers.RosterType
                    Case enumRosterType.NORMAL_ROSTER

                        autoSave.StartDate = App.RosterHelpers.RosterDate

                        WriteAPIObject(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), "_Roster.Auto.Save.xml", autoSave, True, True, "", False)

                    Case enumRosterType.ROTATING_ROSTER
                        autoSave.RotationWeek = App.RosterHelpers.RotationWeek2

                        WriteAPIObject(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), "_Roster_Rotating.Auto.Save.xml", autoSave, True, True, "", False)

                    Case enumRosterType.TEMPLATE
                        autoSave.TemplateName = App.RosterHelpers.DepartmentFilter

                        WriteAPIObject(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username), StringTable.StringTable.GetMessageText(780464), autoSave, True, True, "", False)

                End Select

            End If

        End SyncLock

    End Sub

    Private Sub OpenCoverageForm(sender As Object, e As EventArgs)

        ' Rebuilds _currentRoster from _currentRoster2 for the current roster date before the
        ' coverage dialog uses it.
        _currentRoster = ConvertRosterForPrinting(App.RosterHelpers.RosterDate, _currentRoster2)

        ' The Using block disposes the modal dialog once it closes.
        Using coverage As New frmCoverage(App.RosterHelpers.RosterDate, _comodFiles.GarviDex.FortnightlyRoster, _currentRoster)
            coverage.ShowDialog(Me)
        End Using

    End Sub


#Region "Ribbon controls"


    'Undo?
    Private Sub OnUndoRedoClick(sender As Object, e As System.EventArgs)

        Dim previousFile As String

        ' The undo/redo state supplies the name of the previous archive file.
        previousFile = GetPreviousSaveFile(_comodMain.rstUndoRedo)

        ' Redo becomes available once the Archives folder holds more than one file.
        If IO.Directory.GetFiles(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\Archives\").Count > 1 Then
            btnRedo.Enabled = True
        End If

        If My.Computer.FileSystem.FileExists(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\Archives\" & previousFile) Then

            ' After the archived roster replaces _currentRoster2, RefreshRosterReferences and
            ' Refresh bring the rest of the form and the drawing in line with it.
            _currentRoster2 = ReadAPIObject(Of ObsaTo.Core.Roster)(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & StringTable.StringTable.GetMessageText(258956), previousFile, New ObsaTo.Core.Roster, True, False, False, True, True)

            RefreshRosterReferences(False)

            ctlRosterAPIv2_0.Refresh() 'Redraws

        End If

    End Sub


    ''' <summary>
    ''' Steps forward to the next archive file named by the undo/redo state, mirroring
    ''' OnUndoRedoClick.
    ''' </summary>
    Private Sub OnRestoreAutoSaveClick(sender As Object, e As System.EventArgs)

        Dim nextFile As String
        Dim latestFile As String
        Dim files() As String

        nextFile = GetNextSaveFile(_comodMain.rstUndoRedo)

        files = IO.Directory.GetFiles(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\Archives\")

        ' After sorting with FileDateComparer, the last entry is taken as the latest file. If the
        ' folder is empty, the index -1 throws.
        Array.Sort(files, New FileDateComparer)

        latestFile = IO.Path.GetFileName(files(files.Length - 1))

        ' Redo is disabled once the next file is the latest one, because there is nothing further
        ' to step to.
        If nextFile = latestFile Then
            btnRedo.Enabled = False
        End If

        ' Redo has already been updated above even when this early exit leaves the roster
        ' unchanged.
        If Not My.Computer.FileSystem.FileExists(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\Archives\" & nextFile) Then Exit Sub

        _currentRoster2 = ReadAPIObject(Of ObsaTo.Core.Roster)(False, Me, _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\Archives\", nextFile, New ObsaTo.Core.Roster, True, False, False, True, True)

        RefreshRosterReferences(False)

        ctlRosterAPIv2_0.Refresh() 'Redraws

    End Sub

#End Region

End Class
End Namespace
