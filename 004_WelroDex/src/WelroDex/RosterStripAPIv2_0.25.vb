Imports WelroDex.ShiftStripUserControl
Imports ObsaTo.Core
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports System.Drawing.Imaging
Imports C1.C1Zip
Imports System.Windows
Imports ObsaTo.Core.Timesheet
Imports ObsaTo


Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl


#Region "Form Variables"

    ' Keep a reference to propogation between rosters.

#End Region

#Region "Form Data Variables"

#End Region

#Region "Delegates"

#End Region

#Region "Insert"


#End Region




    Private Sub tsmiInsertIntoShift_Click(sender As System.Object, e As System.EventArgs)
        ' . Create an array of roles valid against the span.

        Dim stSpan As clPeriod
        Dim lsRoleInfo As List(Of frmInsertInto.clRoleInfo)
        Dim iMinutes As Integer

        Dim TZK As frmInsertInto

        If ShiftRef Is Nothing Then Exit Sub
        ' FirstMinute is used as an index into Shifts, so anything past the last shift is ignored.
        If mAction.FirstMinute > ShiftRef.Shifts.Count - 1 Then Exit Sub

        stSpan = GetSpan(mAction.FirstMinute, mInit.Date)

        ' Spans of 60 minutes or less are refused before the dialog opens.
        If stSpan.Minutes <= 60 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(304126), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        lsRoleInfo = New List(Of frmInsertInto.clRoleInfo)

        If mbRoleVisible IsNot Nothing Then

            For i As Integer = 0 To mbRoleVisible.Length - 1

                If mbRoleVisible(i) = True Then

                    ' Should not be split into a role
                    If RoleMeetsPHRule(i, GetSpan(mAction.FirstMinute, mInit.Date)) = True Then

                        ' Then we can see it.
                        Dim clRI As New frmInsertInto.clRoleInfo

                        ' Add this to the list.
                        With clRI
                            .Name = msRoleList(i).Name
                            .ForeColour = mcolRoleText(i)
                            .BackColour = mcolRoleFill(i)
                        End With

                        lsRoleInfo.Add(clRI)

                    End If

                End If

            Next

        End If


        Dim iDefault As Integer
        If mcbReadLastInsertIntoMinutes IsNot Nothing Then
            ' Without a callback the dialog defaults to 0 minutes.
            iDefault = mcbReadLastInsertIntoMinutes.Invoke()
        Else
            iDefault = 0
        End If

        TZK = New frmInsertInto(lsRoleInfo, stSpan, iDefault, mInit.LastSlot)
        TZK.ShowDialog(Me)
        ' Nothing is changed before this point, so cancelling leaves the strip untouched.
        If TZK.RetCancelled = True Then
            TZK.Dispose()
            Exit Sub
        End If


        Dim sNS As Object
        ' .. create the new shift.
        If mShiftType = GetType(ObsaTo.Core.Roster.Split) Then
            sNS = New ObsaTo.Core.Roster.Split
        Else
            sNS = New ObsaTo.Core.Timesheet.Split
        End If

        ' When empty, the list is first padded to one entry per existing shift, then grown by one
        ' for the split about to be inserted.
        If msInvalid.Count = 0 Then
            For i As Integer = 0 To ShiftRef.Shifts.Count - 1
                msInvalid.Add("")
            Next
        End If

        msInvalid.Add("")

        ' The new shift picks up where the inserted time ends.
        sNS.StartTime = (TZK.RetStartTime + TZK.RetMinutes).ToDate(mInit.Date, False)
        CallByName(sNS, StringTable.StringTable.GetMessageText(304380), CallType.Let,
                   CallByName(ShiftRef.Shifts(mAction.FirstMinute), StringTable.StringTable.GetMessageText(304380), CallType.Get))
        CallByName(ShiftRef.Shifts(mAction.FirstMinute), StringTable.StringTable.GetMessageText(304380), CallType.Let,
                   TZK.RetStartTime.ToDate(mInit.Date, False))

        ' Only roster splits carry the property named by string 304626. The new split inherits the
        ' old value and the shortened shift is set to NORMAL.
        If mShiftType = GetType(ObsaTo.Core.Roster.Split) Then
            CallByName(sNS, StringTable.StringTable.GetMessageText(304626), CallType.Let,
                       CallByName(ShiftRef.Shifts(mAction.FirstMinute), StringTable.StringTable.GetMessageText(304626), CallType.Get))
            CallByName(ShiftRef.Shifts(mAction.FirstMinute), StringTable.StringTable.GetMessageText(304626), CallType.Let,
                       ObsaTo.Core.ShiftEndType.NORMAL)
        End If


        ' Split the shift in the desired location.
        '---------------
        While mAction.FirstMinute + 1 >= msInvalid.Count
            msInvalid.Add("")
        End While

        ' .... add a shift...
        ShiftRef.Shifts.Insert(mAction.FirstMinute + 1, sNS)
        msInvalid(mAction.FirstMinute + 1) = ""
        DeptIndex(mAction.FirstMinute + 1) = DeptIndex(mAction.FirstMinute)
        ' The new split copies the department and default-indexer values of the shift it came
        ' from.
        Me(mAction.FirstMinute + 1) = Me(mAction.FirstMinute)
        '---------------

        If TZK.RetRoleName <> "" Then

            ' Insert the chosen role into the gap.
            Dim sRole As Object
            If mShiftType = GetType(ObsaTo.Core.Roster.Split) Then
                sRole = New ObsaTo.Core.Roster.Split
            Else
                sRole = New ObsaTo.Core.Timesheet.Split
            End If

            sRole.StartTime = TZK.RetStartTime.ToDate(mInit.Date, False)
            CallByName(sRole, StringTable.StringTable.GetMessageText(304380), CallType.Let,
                       (TZK.RetStartTime + TZK.RetMinutes).ToDate(mInit.Date, False))

            ' Inserting at the same index pushes the split made above one place further on, so the
            ' role sits between the two halves, e.g. 12:00–13:00.
            ShiftRef.Shifts.Insert(mAction.FirstMinute + 1, sRole)
            DeptIndex(mAction.FirstMinute + 1) = DeptIndex(mAction.FirstMinute)
            ' Only the role entry gets the chosen role's index; the later split keeps the copied
            ' value.
            Me(mAction.FirstMinute + 1) = GetRoleIndex(TZK.RetRoleName)
            msInvalid.Insert(mAction.FirstMinute + 1, "")

        End If

        iMinutes = TZK.RetMinutes
        TZK.Dispose()
        If mcbSaveLastInsertIntoMinutes IsNot Nothing Then
            ' Stores the chosen length so the next insert can offer it as the default.
            mcbSaveLastInsertIntoMinutes.Invoke(iMinutes)
        End If

        Me.Refresh()

        ' Raised only after the strip has been redrawn with the new splits.
        RaiseEvent SelectionChanged(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub


#Region "Mobile"


    ''' <summary>
    ''' Returns the first mobile mark within 4 pixels either side of x, with y from 2 to 10.
    ''' Otherwise returns -1.
    ''' </summary>
    Private Function PointIsOverMobileClockIndex(x As Integer, y As Integer) As Integer
        ' . Looks past the segment boundaries to see if a mobile clock exists within the segment and within tolerance 
        ' of the click. If so, we refer to this instead, to help prevent errors. 

        Dim i As Integer

        ' . Set highest search value
        Dim iHighest As Integer

        ' - Get the clock index
        If mClockMarks Is Nothing Then Return -1

        ' Find the highest of all the clocks, if there are none return -1.
        iHighest = mClockMarks.Count - 1

        ' exit if the search has been passed.
        While i <= iHighest

            ' - If this clock isn't mobile there is no need to check any further...
            If mClockMarks(i).IsMobile = False Then GoTo lContinueWhile

            ' . is our click within 4 pixels either side.
            If x >= mClockMarks(i).Offset - 4 AndAlso
                x <= mClockMarks(i).Offset + 4 Then

                ' - Is it inside tolerance... (Hardcoded vertical bounds currently.... )
                If y >= 2 AndAlso y <= 10 Then

                    Return i

                End If

            End If

lContinueWhile:
            ' next clock index.
            i += 1

        End While

        ' - no value has been found and nothing was returned, just return an error.
        Return -1


    End Function

    Public Function SafeCheck(ByVal Item As Object) As String

        ' Nothing becomes an empty string, so callers never get Nothing back.
        If Item Is Nothing Then
            Return ""
        Else
            Return Item.ToString
        End If

    End Function


    ''' <summary>
    ''' Returns the lowest-index mark within 4 pixels either side of x, whether mobile or not.
    ''' Returns -1 when there are no marks or none match.
    ''' </summary>
    Public Function PointIsOverClockIndex(x As Integer) As Integer


        ' Find the clock at a given point on the strip.
        Dim iItem As Integer

        ' - Get the clock index


        If mClockMarks Is Nothing Then

            iItem = -1

        Else

            ' ignore the bounds.
            Dim i As Integer
            Dim iHighest As Integer

            ' Find the highest of all the clocks, if there are none return -1.
            iHighest = mClockMarks.Count - 1

            iItem = -1

            While i <= iHighest

                If x >= mClockMarks(i).Offset - 4 AndAlso
                    x <= mClockMarks(i).Offset + 4 Then
                    iItem = i
                    Exit While
                End If

                i += 1

            End While

        End If

        Return iItem

    End Function

#End Region

    ''' <summary>
    ''' Returns 0 when no item name starts with "Role - ".
    ''' </summary>
    Public Function Last_Role_Menu_Index() As Integer
        ' - Finds the last menuitem that belongs to the roles list. 

        Dim iFirstItem As Integer, iLastItem As Integer

        Dim intItem As Integer

        iFirstItem = 0


        For intItem = iFirstItem To mnuRightClick.Items.Count - 1

            If mnuRightClick.Items(intItem).Name.StartsWith("Role - ") = True Then
                ' - this is our point
                iLastItem = intItem
            End If

        Next

        Return iLastItem

    End Function

    Private Sub mnuRightClick_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        ' Only acts while the menu is shown as a drop-down. A zero delta counts as scrolling down.
        If Not mnuRightClick.IsDropDown Then Exit Sub

        If e.Delta > 0 Then

            ' If mouse scroll up, then move to the previous item.
            SendKeys.SendWait("+{TAB}")

        Else

            ' If mouse scroll down, then move to the next item.
            SendKeys.SendWait("{TAB}")

        End If

    End Sub

    Public Sub UpdateInitDate(ByVal tDate As Date)

        ' Only affects how later inserts turn times into dates.
        mInit.Date = tDate

    End Sub

End Class
End Namespace
