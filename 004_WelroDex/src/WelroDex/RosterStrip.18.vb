' Handles the roster strip's context-menu actions: setting end-shift types on its splits,
' inserting a period into a split through a dialog, and hit-testing clock marks. The end-type
' handlers share one pattern. Each resets the split at mAction.BreakMinutes to NORMAL and marks
' split 0. Most also mark a second split, chosen by GetLastValidSplitIndex or
' GetNextValidSplitIndex. Each then clears SplitEndType, repaints, and raises SelectionChanged
' followed by BackupRosterStrip. The insert handler reads and saves the last-used minutes through
' two optional callbacks so the dialog defaults to the previous entry, and the hit tests return
' the index of the first clock mark near a point, or -1.
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    'REFACTORING BACKGROUND COLOURS
    ' collection with the clock times that should be marked on the roster strip
    ' 1st-class functions to return last inserted values (for defaulting) and save new last inserted values

#Region " Private Sub tsmiOpenUntilClose_Click(sender As System.Object, e As System.EventArgs)"

    ''' <summary>
    ''' Marks split 0 as FROM_OPEN_UNTIL_CLOSE and, when there is more than one split, the split
    ''' returned by GetLastValidSplitIndex as well; an empty Splits list makes the handler do
    ''' nothing.
    ''' </summary>
    Private Sub tsmiOpenUntilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim selectedIndex As Integer
        If Splits.Count > 0 Then
            'set last during splits to normal 
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL
            Splits(0).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
            'change fixed end 
            selectedIndex = GetLastValidSplitIndex()
            ' With a single split, split 0 already carries the new type, so the second assignment
            ' is made only when another split exists.
            If Splits.Count > 1 Then
                Splits(selectedIndex).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
            End If
            ' SplitEndType goes back to NORMAL after every end-type choice, whichever type was
            ' applied to the splits.
            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            ' SelectionChanged is raised before BackupRosterStrip, so listeners see the updated
            ' splits before the backup is requested.
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

#End Region

#Region " Private Sub tsmiOpenUntilRequired_Click(sender As System.Object, e As System.EventArgs) Handles tsmiOpenUntilRequired.Click"

    ''' <summary>
    ''' Same steps as the open-until-close handler, but the second split comes from
    ''' GetNextValidSplitIndex and the type applied is FROM_OPEN_UNTIL_REQUIRED.
    ''' </summary>
    Private Sub tsmiOpenUntilRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiOpenUntilRequired.Click

        Dim selectedIndex As Integer

        If Splits.Count > 0 Then
            'set last during splits to normal 
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL
            Splits(0).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
            'change fixed end 
            selectedIndex = GetNextValidSplitIndex()
            If Splits.Count > 1 Then
                Splits(selectedIndex).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
            End If
            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If

    End Sub

#End Region

#Region " Private Sub FromFirstPatient_Click(sender As System.Object, e As System.EventArgs)"

    ''' <summary>
    ''' Unlike the other end-type handlers, only split 0 can change, and only when PrintSplitDetails
    ''' returns True for it with FIRST_PATIENT; the reset, repaint and events happen either way.
    ''' </summary>
    Private Sub tsmiFromFirstPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Splits.Count > 0 Then

            'set last during splits to normal 
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL

            If PrintSplitDetails(Splits, 0, enmSplitEnds.FIRST_PATIENT) Then
                'change fixed end 
                Splits(0).EndShiftType = enmSplitEnds.FIRST_PATIENT
            End If

            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

#End Region

#Region " Private Sub tsmiFromPatientUntilClose_Click(sender As System.Object, e As System.EventArgs)"

    ''' <summary>
    ''' Mirrors the open-until-close handler, applying FIRST_PATIENT_UNTIL_CLOSE to split 0 and to
    ''' the last valid split.
    ''' </summary>
    Private Sub tsmiFromPatientUntilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim selectedIndex As Integer
        If Splits.Count > 0 Then

            'set last during splits to normal 
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL
            Splits(0).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE

            'change fixed end 
            selectedIndex = GetLastValidSplitIndex()

            If Splits.Count > 1 Then
                Splits(selectedIndex).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
            End If

            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If

    End Sub

#End Region

#Region " Private Sub tsmiFromPatientUntilRequired_Click(sender As System.Object, e As System.EventArgs)"

    ''' <summary>
    ''' Mirrors the open-until-required handler, applying FIRST_PATIENT_UNTIL_REQUIRED to split 0
    ''' and to the next valid split.
    ''' </summary>
    Private Sub tsmiFromPatientUntilRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim selectedIndex As Integer

        If Splits.Count > 0 Then

            'set last during splits to normal 
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL
            Splits(0).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED

            'change fixed end 
            selectedIndex = GetNextValidSplitIndex()

            If Splits.Count > 1 Then
                Splits(selectedIndex).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
            End If

            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If

    End Sub

#End Region

#Region " Private Sub tsmiInsert_Click(sender As System.Object, e As System.EventArgs)"


    ''' <summary>
    ''' The row itself is inserted by whoever handles InsertRow; the backup request follows that
    ''' event.
    ''' </summary>
    Private Sub tsmiInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        RaiseEvent InsertRow(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub

#End Region

#Region " Private Sub tsmiCopyAcross_Click(sender As System.Object, e As System.EventArgs)"

    ''' <summary>
    ''' Copying is left to the CopyAcrossRosterClicked handler; the backup request is raised after
    ''' it.
    ''' </summary>
    Private Sub tsmiCopyAcross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        RaiseEvent CopyAcrossRosterClicked(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

#End Region

#Region " Private Sub tsmiInsertIntoShift_Click(sender As System.Object, e As System.EventArgs) Handles tsmiInsertIntoShift.Click"

    ''' <summary>
    ''' Carves a period out of the split at mAction.BreakMinutes, either leaving it unassigned or
    ''' giving it to a role chosen in frmInsertInto, then saves the minutes used, repaints and
    ''' raises the change events.
    ''' </summary>
    Private Sub tsmiInsertIntoShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiInsertIntoShift.Click

        Dim RoleList As List(Of frmInsertInto.clRoleInfo)
        Dim x As Integer
        Dim selectedSplit As RosterStrip.SplitInfo
        Dim nextSplit As RosterStrip.SplitInfo
        Dim insertedSplit As RosterStrip.SplitInfo
        Dim dlg As frmInsertInto
        Dim nNumToInsert As Integer

        ' Leaves without doing anything when mAction.BreakMinutes points past the last split.
        If mAction.BreakMinutes > Splits.Count - 1 Then Exit Sub

        'check that the split is longer than 60 minutes
        If Splits(mAction.BreakMinutes).Span.Minutes <= 60 Then
            ' Splits whose Span.Minutes is 60 or less are rejected with a message before any
            ' dialog is shown.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "Not possible to Insert multi patient in a Shift that is less then 60 minutes : ", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        'initialize List
        RoleList = New List(Of frmInsertInto.clRoleInfo)

        ' Only roles flagged visible that also pass RoleMeetsPHRule for this split's span are
        ' offered; name and colours come from parallel arrays indexed by the same x.
        If mbRoleVisible IsNot Nothing Then
            For x = 0 To mbRoleVisible.Length - 1
                If mbRoleVisible(x) Then
                    If RoleMeetsPHRule(x, Splits(mAction.BreakMinutes).Span) Then
                        Dim roleObject = New frmInsertInto.clRoleInfo

                        roleObject.Name = msRoleList(x).Name
                        roleObject.ForeColour = mcolRoleText(x)
                        roleObject.BackColour = mcolRoleFill(x)
                        RoleList.Add(roleObject)
                    End If
                End If
            Next
        End If

        'default minutes is taken from last minutes requested by the user rather than hard coded to 30
        If mcbReadLastInsertIntoMinutes Is Nothing Then
            ' Without a read callback, the dialog opens with a default of 0 minutes.
            nNumToInsert = 0
        Else
            nNumToInsert = mcbReadLastInsertIntoMinutes.Invoke()
        End If

        dlg = New frmInsertInto(RoleList, Splits(mAction.BreakMinutes).Span, nNumToInsert, mInit.EndMinute)
        dlg.ShowDialog(Me)

        ' Cancelling leaves Splits untouched; the dialog is disposed before returning.
        If dlg.RetCancelled = True Then
            dlg.Dispose()
            Exit Sub
        End If

        ' With no role, the split is cut at RetStartTime and a new split with the same dept and
        ' role resumes at RetStartTime + RetMinutes, leaving the chosen period outside any split.
        ' For example, span 480–720 with start 540 and 30 minutes gives 480–540 and 570–720.
        If dlg.RetRoleName = "" Then 'Then rostering time is inserted into no role
            selectedSplit = New RosterStrip.SplitInfo
            selectedSplit.Span = New clPeriod(dlg.RetStartTime + dlg.RetMinutes, Splits(mAction.BreakMinutes).Span.EndTime)
            selectedSplit.DeptIndex = Splits(mAction.BreakMinutes).DeptIndex
            selectedSplit.RoleIndex = Splits(mAction.BreakMinutes).RoleIndex
            Splits(mAction.BreakMinutes).Span = New clPeriod(Splits(mAction.BreakMinutes).Span.StartTime, dlg.RetStartTime)
            Splits.Insert(mAction.BreakMinutes + 1, selectedSplit)
        Else ' Then rostering time is inserted into a nominated role from under the mouse at start of dlg
            ' With a role, the same cut is made and the role's period is then inserted at the same
            ' position, pushing the tail one place later so the order becomes head, inserted
            ' period, tail; for example 480–540, 540–570, 570–720.
            nextSplit = New RosterStrip.SplitInfo
            nextSplit.Span = New clPeriod(dlg.RetStartTime + dlg.RetMinutes, Splits(mAction.BreakMinutes).Span.EndTime)
            nextSplit.DeptIndex = Splits(mAction.BreakMinutes).DeptIndex
            nextSplit.RoleIndex = Splits(mAction.BreakMinutes).RoleIndex
            Splits(mAction.BreakMinutes).Span = New clPeriod(Splits(mAction.BreakMinutes).Span.StartTime, dlg.RetStartTime)
            Splits.Insert(mAction.BreakMinutes + 1, nextSplit)

            insertedSplit = New RosterStrip.SplitInfo
            insertedSplit.DeptIndex = Splits(mAction.BreakMinutes).DeptIndex
            ' The role index is looked up from the name the dialog returned, while the dept is
            ' copied from the original split.
            insertedSplit.RoleIndex = GetRoleIndex(dlg.RetRoleName)
            insertedSplit.Span = New clPeriod(dlg.RetStartTime, dlg.RetStartTime + dlg.RetMinutes)
            Splits.Insert(mAction.BreakMinutes + 1, insertedSplit)
        End If

        ' save the number of minutes entered so it will be the default next time
        nNumToInsert = dlg.RetMinutes
        ' RetMinutes has already been captured, so disposing the dialog here loses nothing the
        ' save step needs.
        dlg.Dispose()
        ' The value is stored only when a save callback is set; the read callback then offers it
        ' as the next default.
        If mcbSaveLastInsertIntoMinutes IsNot Nothing Then mcbSaveLastInsertIntoMinutes.Invoke(nNumToInsert)
        Me.Refresh()
        RaiseEvent SelectionChanged(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub


#End Region


#Region " Public Function PointIsOverMobileClockIndex(ByVal x As Integer, y As Integer) As Integer"

    ''' <summary>
    ''' Returns the index of the first mobile clock mark whose Offset lies within 4 of x, with y
    ''' between 2 and 10 inclusive; it returns -1 when there are no marks or none match. For
    ''' example, a mark at Offset 100 matches x from 96 to 104.
    ''' </summary>
    Public Function PointIsOverMobileClockIndex(ByVal x As Integer, ByVal y As Integer) As Integer

        Dim nTmp As Integer
        Dim nMax As Integer
        Dim i As Integer

        If mClockMarks Is Nothing Then
            nTmp = -1
            GoTo lblReturnNTmp
        End If

        'check quickly whether x is within the clock band of the rolebox
        nMax = mClockMarks.Count - 1
        For i = 0 To nMax
            If mClockMarks(i).IsMobile Then
                ' Both bounds are inclusive, and when ranges of neighbouring marks overlap, the
                ' lower index wins because the loop stops at the first match.
                If x >= (mClockMarks(i).Offset - 4) AndAlso x <= (mClockMarks(i).Offset + 4) AndAlso y >= 2 AndAlso y <= 10 Then
                    nTmp = i
                    GoTo lblReturnNTmp
                Else
                    Continue For
                End If
            Else
                Continue For
            End If
        Next i

        ' Reached only when the loop finishes without a match.
        nTmp = -1 'Could not find a clock under where the user clicked

lblReturnNTmp:
        Return nTmp

    End Function

#End Region

#Region " Public Function PointIsOverClockIndex(ByVal x As Integer) As Integer"

    ''' <summary>
    ''' Uses the same horizontal test as PointIsOverMobileClockIndex, but every mark qualifies
    ''' regardless of IsMobile and y is not checked, so the first mark within 4 of x is returned, or
    ''' -1.
    ''' </summary>
    Public Function PointIsOverClockIndex(ByVal x As Integer) As Integer

        Dim nTmp As Integer
        Dim nMax As Integer
        Dim i As Integer

        If mClockMarks Is Nothing Then
            nTmp = -1
            GoTo lblReturnNTmp
        End If

        'check quickly whether x is within the clock band of the rolebox
        nMax = mClockMarks.Count - 1
        For i = 0 To nMax
            If x >= (mClockMarks(i).Offset - 4) AndAlso x <= (mClockMarks(i).Offset + 4) Then
                nTmp = i
                GoTo lblReturnNTmp
            Else
                Continue For
            End If
        Next i

        nTmp = -1 'Could not find a clock under where the user clicked

lblReturnNTmp:
        Return nTmp

    End Function

#End Region

End Class
End Namespace
