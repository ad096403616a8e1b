' Edits the optional allowances of one shift day and builds the roster strip's right-click menu.
' showOptAllowScreen takes the day indexed by the current action's first minute and filters the
' user's configured allowances down to the allowed roles. It edits that day's allowance inputs in
' a modal popup and, on OK, fills in hours for duration-type allowances, stores the list back on
' the day and raises SelectionChanged and BackupRosterStrip. InitializeMnuRightClick rebuilds
' mnuRightClick from scratch on each call, choosing entries by its flags and by settings, and adds
' to FIRST_ROLE_MENU_INDEX as it goes.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Menu click handler. The cast throws if Sender is not a ToolStripMenuItem, and nothing
    ''' happens when ShiftRef is Nothing.
    ''' </summary>
    Public Sub showOptAllowScreen(ByVal Sender As Object, ByVal e As EventArgs)
        Dim s As ToolStripMenuItem = CType(Sender, ToolStripMenuItem)

        Dim Result As List(Of OptAllowance.Input)
        Dim CurrentAllowances As List(Of OptAllowance)
        Dim CurrentAllowancesInput As List(Of OptAllowance.Input)
        Dim frmPopup As frmOptAllowancePopup

        Dim i, j, k, OptId As Integer
        Dim id As Integer

        Dim RoleString As String
        Dim item As OptAllowance.Input

        If ShiftRef IsNot Nothing Then
            ' The action's first minute is the index into ShiftRef.Days, so every read and write
            ' below targets that one day.
            id = mAction.FirstMinute

            'read the list of already entered allowances for the current shift
            Result = ShiftRef.Days(id).OptAllowancesInput
            ' A day with no allowances yet gets an empty list, so the popup and the loop below
            ' never see Nothing.
            If Result Is Nothing Then
                Result = New List(Of OptAllowance.Input)
            End If

            'only keep the allowances whose role is allowed
            CurrentAllowances = AllowanceHelpers.AllowanceUtils.CloneAllAllowances(_comodFiles.UserSettings.OptAllow)
            ' Walking backwards keeps RemoveAt from shifting items not yet visited: with 3 items,
            ' removing index 1 moves index 2 into slot 1, which has already been checked.
            For i = CurrentAllowances.Count - 1 To 0 Step -1
                RoleString = CurrentAllowances(i).Role
                If Not mAllowedOptAllowRoles.Contains(RoleString) Then
                    CurrentAllowances.RemoveAt(i)
                End If
            Next

            ' This is the day's own list object, not a copy, that goes to the popup.
            CurrentAllowancesInput = Result
            frmPopup = New frmOptAllowancePopup(CurrentAllowances, CurrentAllowancesInput, False)
            If frmPopup.ShowDialog() = DialogResult.OK Then
                ' The popup's returned list replaces the input list from here on and is what gets
                ' stored on the day.
                CurrentAllowancesInput = frmPopup.ReturnAllowances

                ' Each returned input is matched to its allowance by API_ID. A Ptype 0 match has
                ' its Val overwritten with the shift length in hours, for example 09:00 to 17:30
                ' giving 8.5 stored as "8.5". Inputs with no matching allowance keep their own
                ' Val.
                For j = 0 To CurrentAllowancesInput.Count - 1
                    item = CurrentAllowancesInput(j)
                    OptId = CInt(item.OptId)
                    For k = 0 To CurrentAllowances.Count - 1
                        If CurrentAllowances(k).API_ID = OptId Then
                            If CurrentAllowances(k).Ptype = 0 Then
                                item.Val = CStr((ShiftRef.Days(id).FinishTime - ShiftRef.Days(id).StartTime).TotalHours)
                            End If
                            ' Only the first allowance with a matching API_ID is used.
                            Exit For
                        End If
                    Next
                Next

                'update the shift with the changed allowances
                ShiftRef.Days(id).OptAllowancesInput = CurrentAllowancesInput

                ' Repaint, then notify listeners of the changed selection and ask for a backup of
                ' the strip.
                Me.Refresh()
                RaiseEvent SelectionChanged(Me)
                RaiseEvent BackupRosterStrip(Me, Nothing)
            End If
            ' A form shown with ShowDialog is not disposed on close, so it is released here on
            ' both the OK and the cancel path.
            frmPopup.Dispose()
        End If

    End Sub

    Private Sub InitializeMnuRightClick(ByVal ShowInsertRow As Boolean, ByVal ShowCopyAcross As Boolean, _
                                        ByVal ShowUntilCloseAndRequired As Boolean)

        ' Layout stays suspended until the whole item set has been added in one AddRange.
        mnuRightClick.SuspendLayout()

        Dim mnuRightClickItems As New List(Of ToolStripItem)

        ' Clear first so a rebuild does not append a second set of entries, and count the entries
        ' before the roles again from zero.
        mnuRightClick.Items.Clear()
        FIRST_ROLE_MENU_INDEX = 0

        ' The fourth argument sets the item's Name, so each entry is named by its key text.
        tsmiCut = New ToolStripMenuItem("Cu&t", Nothing, AddressOf tsmiCut_Click, "^X")
        mnuRightClickItems.Add(tsmiCut)

        tsmiCopy = New ToolStripMenuItem("Co&py", Nothing, AddressOf tsmiCopy_Click, "^C")
        mnuRightClickItems.Add(tsmiCopy)

        ' Entries only exist when their flag is set, so handlers elsewhere may find these fields
        ' unset or holding items from a previous build.
        If ShowCopyAcross Then
            tsmiCopyAcross = New ToolStripMenuItem("C&opy Across", Nothing, AddressOf tsmiCopyAcross_Click, "^B")
            mnuRightClickItems.Add(tsmiCopyAcross)
        End If

        tsmiPaste = New ToolStripMenuItem("Pa&ste", Nothing, AddressOf tsmiPaste_Click, "^V")
        mnuRightClickItems.Add(tsmiPaste)

        tsmiInsertIntoShift = New ToolStripMenuItem("Insert into Shift", Nothing, AddressOf tsmiInsertIntoShift_Click, _
                                                    "^I")
        mnuRightClickItems.Add(tsmiInsertIntoShift)

        If ShowInsertRow Then
            tsmiInsertRow = New ToolStripMenuItem("Insert Row", Nothing, AddressOf tsmiInsertRow_Click, "^INSERT")
            mnuRightClickItems.Add(tsmiInsertRow)
        End If

        tsmiClear = New ToolStripMenuItem("&Clear", Nothing, AddressOf tsmiClear_Click, "DEL")
        mnuRightClickItems.Add(tsmiClear)

        If ShowUntilCloseAndRequired Then
            tssUntil = New ToolStripSeparator()
            tssUntil.Name = "tssUntil"
            mnuRightClickItems.Add(tssUntil)

            tsmiUntilTime = New ToolStripMenuItem("Until &time", Nothing, AddressOf tsmiUntilTime_Click, "^8")
            mnuRightClickItems.Add(tsmiUntilTime)

            ' These three extra entries add 3 to the role index.
            If _comodFiles.GarviDex.AllowFromOpenExtendedTypes Then
                tsmiFromOpen = New ToolStripMenuItem("From &open", Nothing, AddressOf tsmiFromOpen_Click, "F1")
                mnuRightClickItems.Add(tsmiFromOpen)

                tsmiOpenUntilClose = New ToolStripMenuItem("Open until close", Nothing, AddressOf tsmiOpenUntilClose_Click, _
                                                           "+F2")
                mnuRightClickItems.Add(tsmiOpenUntilClose)

                tsmiOpenUntilRequired = New ToolStripMenuItem("Open until required", Nothing, AddressOf tsmiOpenUntilRequired_Click, _
                                                              "+F3")
                mnuRightClickItems.Add(tsmiOpenUntilRequired)
                FIRST_ROLE_MENU_INDEX += 3
            End If

            tsmiUntilClose = New ToolStripMenuItem("Until &close", Nothing, AddressOf tsmiUntilClose_Click, "^9")
            mnuRightClickItems.Add(tsmiUntilClose)

            tsmiUntilRequired = New ToolStripMenuItem("Until &required", Nothing, AddressOf tsmiUntilRequired_Click, "^0")
            mnuRightClickItems.Add(tsmiUntilRequired)
            ' The separator and the three Until entries.
            FIRST_ROLE_MENU_INDEX += 4

            ' Only reachable inside the Until block. The separator and three entries add 4, so
            ' with both settings on the index reaches 3 + 4 + 4 = 11.
            If _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes Then
                tstbCustom = New ToolStripSeparator()
                tstbCustom.Name = "tstbCustom"
                mnuRightClickItems.Add(tstbCustom)

                tsmiFromFirstPatient = New ToolStripMenuItem("From first patient", Nothing, AddressOf tsmiFromFirstPatient_Click, _
                                                             "F2")
                mnuRightClickItems.Add(tsmiFromFirstPatient)

                tsmiFromPatientUntilClose = New ToolStripMenuItem("From first patient until close", Nothing, _
                                                                  AddressOf tsmiFromPatientUntilClose_Click, "+F5")
                mnuRightClickItems.Add(tsmiFromPatientUntilClose)

                tsmiFromPatientUntilRequired = New ToolStripMenuItem("From first patient until required", Nothing, _
                                                                     AddressOf tsmiFromPatientUntilRequired_Click, "+F6")
                mnuRightClickItems.Add(tsmiFromPatientUntilRequired)
                FIRST_ROLE_MENU_INDEX += 4
            End If
        End If

        ' The search separator and text box are not counted in FIRST_ROLE_MENU_INDEX.
        If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
            tstbSearchSeperator = New ToolStripSeparator()
            tstbSearchSeperator.Name = "tstbSearchSeperator"
            mnuRightClickItems.Add(tstbSearchSeperator)

            tstbSearch = New ToolStripTextBox("tstbSearch")
            mnuRightClickItems.Add(tstbSearch)

            ' Removing before adding keeps each handler attached to this text box exactly once.
            RemoveHandler tstbSearch.GotFocus, AddressOf tstbSearch_GotFocus
            RemoveHandler tstbSearch.KeyUp, AddressOf tstbSearch_KeyUp
            RemoveHandler tstbSearch.LostFocus, AddressOf tstbSearch_LostFocus
            AddHandler tstbSearch.GotFocus, AddressOf tstbSearch_GotFocus
            AddHandler tstbSearch.KeyUp, AddressOf tstbSearch_KeyUp
            AddHandler tstbSearch.LostFocus, AddressOf tstbSearch_LostFocus
        End If

        ' The order of the list is the order of the menu, which the index count depends on.
        mnuRightClick.Items.AddRange(mnuRightClickItems.ToArray)

        mnuRightClick.ResumeLayout()

    End Sub

End Class
End Namespace
