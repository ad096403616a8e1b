' Lets the user drag one edge of a split within the strip, holds the result inside limits set by
' neighbouring splits and by the fixed blocks of the previous and next day, and handles the clear
' and copy menu actions. MicroResizeSplit turns a mouse X position into a new start or end, then
' passes the span through MaxSpanSize, which can only pull its limits inward. The split at
' mAction.BreakMinutes is the one being resized. The split at mAction.SelectedIndex, when set, is
' trimmed so that it still meets it. Each stored change redraws the control and raises
' SelectionChanged. The copy action writes the editable splits to the clipboard as one
' tilde-separated string.
Imports WelroDex.clGeneral

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds a new period from NewSpan's own times and only ever raises limStart or lowers limEnd,
    ''' so the result never extends past NewSpan. ForceCheckBothSides makes both neighbouring-day
    ''' checks run whatever mAction.Previous is.
    ''' </summary>
    Private Function MaxSpanSize(ByVal NewSpan As clPeriod, Optional ByVal ForceCheckBothSides As Boolean = False) As clPeriod

        Dim limStart As clTime
        Dim limEnd As clTime
        Dim EndGap As Integer
        Dim StartGap As Integer
        Dim endblock As Integer
        Dim Trav As Integer

        Dim PreviousBlock As clPeriod
        Dim PreviousDayBlock As clPeriod
        Dim FollowingDayBlock As clPeriod

        limStart = New clTime(NewSpan.StartTime)
        limEnd = New clTime(NewSpan.EndTime)
        EndGap = 0
        StartGap = 0

        'Keep a minimum gap from the adjoining split that moves with this one
        If mAction.SelectedIndex <> -1 Then
            ' When mAction.Next is nonzero, the adjoining split keeps its start and ends where
            ' this span starts, so this span must start at least mInit.EndMinute after it.
            ' Otherwise the adjoining split keeps its end, and this span must end that much before
            ' it.
            If mAction.Next <> 0 Then
                StartGap = mInit.EndMinute
                If limStart < Splits(mAction.SelectedIndex).Span.StartTime + StartGap Then
                    limStart = Splits(mAction.SelectedIndex).Span.StartTime + StartGap
                End If
            Else
                EndGap = mInit.EndMinute
                If limEnd > Splits(mAction.SelectedIndex).Span.EndTime - EndGap Then
                    limEnd = Splits(mAction.SelectedIndex).Span.EndTime - EndGap
                End If
            End If
        End If

        'Check against the other blocks, grabbing the ones that constrain the split
        endblock = Splits.Count - 1
        ' Skips the split being resized and the adjoining split, so neither clamps against itself.
        ' Splits with no Span are ignored.
        For Trav = 0 To endblock
            If Trav <> mAction.BreakMinutes Then
                If Trav <> mAction.SelectedIndex Then
                    If Splits(Trav).Span IsNot Nothing Then
                        PreviousBlock = New clPeriod(Splits(Trav).Span)
                        ' Only one side is tested per move, chosen by mAction.Previous. For
                        ' example, when it is not ActionMode.Create, a split starting at 600 with
                        ' mInit.FirstIndex 5 and EndGap 0 caps limEnd at 595.
                        If mAction.Previous <> ActionMode.Create Then
                            'Check for following blocks
                            If PreviousBlock.StartTime > limStart Then
                                If limEnd > PreviousBlock.StartTime - mInit.FirstIndex - EndGap Then
                                    limEnd = PreviousBlock.StartTime - mInit.FirstIndex - EndGap
                                End If
                            End If
                        Else
                            'Check for previous blocks
                            If PreviousBlock.EndTime < limEnd Then
                                If limStart < PreviousBlock.EndTime + mInit.FirstIndex + StartGap Then
                                    limStart = PreviousBlock.EndTime + mInit.FirstIndex + StartGap
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        'Check that the new span does not run into the previous day
        If mFixedPrevDay.Count > 0 Then
            ' Only the last entry of mFixedPrevDay is tested, and only when NewSpan starts at or
            ' before its end. That end plus FirstIndex and StartGap then becomes the lowest
            ' allowed start.
            If ForceCheckBothSides OrElse mAction.Previous = ActionMode.Create Then
                PreviousDayBlock = mFixedPrevDay(mFixedPrevDay.Count - 1)
                If NewSpan.StartTime <= PreviousDayBlock.EndTime Then
                    If limStart < PreviousDayBlock.EndTime + mInit.FirstIndex + StartGap Then
                        limStart = PreviousDayBlock.EndTime + mInit.FirstIndex + StartGap
                    End If
                End If
                PreviousDayBlock = Nothing
            End If
        End If

        'Check that the new span does not run into the next day
        If mFixedNextDay.Count > 0 Then
            ' Mirrors the previous-day check using the first entry of mFixedNextDay, when NewSpan
            ' reaches its start.
            If ForceCheckBothSides OrElse mAction.Previous = ActionMode.Resize Then
                FollowingDayBlock = mFixedNextDay(0)
                If NewSpan.EndTime >= FollowingDayBlock.StartTime Then
                    If limEnd > FollowingDayBlock.StartTime - mInit.FirstIndex - EndGap Then
                        limEnd = FollowingDayBlock.StartTime - mInit.FirstIndex - EndGap
                    End If
                End If
                FollowingDayBlock = Nothing
            End If
        End If

        Return New clPeriod(limStart, limEnd)

    End Function

    ''' <summary>
    ''' The drag distance from mAction.Index is divided by 15 using integer division and taken off
    ''' mAction.StartTime. For example, Index 300 and X 345 give ChangeProposed -45, then -3, so the
    ''' edge becomes StartTime + 3, and any drag shorter than 15 changes nothing. The work is done
    ''' on a copy, so the stored span stays unchanged until the result differs.
    ''' </summary>
    Private Sub MicroResizeSplit(ByVal X As Integer)

        Dim tSpan As clPeriod
        Dim ChangeProposed As Integer

        tSpan = New clPeriod(Splits(mAction.BreakMinutes).Span)

        ChangeProposed = mAction.Index - X

        If mAction.Previous <> ActionMode.Create Then
            'Move the end point of the block
            tSpan.EndTime = mAction.StartTime - ChangeProposed \ 15

            ' Because this is an ElseIf, a span cut back to mBlocks.EndTime skips the
            ' minimum-length snap in this step.
            If tSpan.EndTime > mBlocks.EndTime Then 'Reset to blocks end
                tSpan.EndTime = mBlocks.EndTime
            ElseIf tSpan.Minutes < mInit.EndMinute Then
                'Snap to minimum block size
                tSpan.EndTime = tSpan.StartTime + mInit.EndMinute
            End If
        Else
            'Move the start point of the block
            tSpan.StartTime = mAction.StartTime - ChangeProposed \ 15

            ' Mirrors the end-point case for the start.
            If tSpan.StartTime < mBlocks.StartTime Then 'Reset to blocks start
                tSpan.StartTime = mBlocks.StartTime
            ElseIf tSpan.Minutes < mInit.EndMinute Then
                'Snap to minimum block size
                tSpan.StartTime = tSpan.EndTime - mInit.EndMinute
            End If
        End If

        'Snap to the end of the above/below block
        tSpan = MaxSpanSize(tSpan)

        ' Storing, redrawing and raising events happen only when the clamped span really changed,
        ' so mouse moves inside the same step do nothing.
        If tSpan <> Splits(mAction.BreakMinutes).Span Then

            Splits(mAction.BreakMinutes).Span = New clPeriod(tSpan)

            ' The adjoining split takes the moved edge exactly, so the two stay touching.
            ' MaxSpanSize has already kept that split at least mInit.EndMinute long.
            If mAction.SelectedIndex <> -1 Then
                If mAction.Next <> 0 Then
                    Splits(mAction.SelectedIndex).Span = New clPeriod(Splits(mAction.SelectedIndex).Span.StartTime, tSpan.StartTime)
                Else
                    Splits(mAction.SelectedIndex).Span = New clPeriod(tSpan.EndTime, Splits(mAction.SelectedIndex).Span.EndTime)
                End If
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

        End If

    End Sub


    ''' <summary>
    ''' One handler serves two menu items, told apart by their Text. The item matching msActionText
    ''' raises ActionClicked, and any other item clears the split at mAction.BreakMinutes.
    ''' BackupRosterStrip is raised in both cases.
    ''' </summary>
    Private Sub tsmiClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If CType(sender, ToolStripMenuItem).Text = msActionText Then
            RaiseEvent ActionClicked(Me)
        Else
            'Remove the most recent block
            Splits(Me.mAction.BreakMinutes).Span = Nothing

            ' Runs after the span is cleared and before Refresh, so the redraw follows it.
            SetShiftEndType()

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
        End If

        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Keeps the control's background matching each new parent. When the control is removed from
    ''' its parent, the colour is left as it was.
    ''' </summary>
    Private Sub RosterStrip_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            If Me.Parent IsNot Nothing Then
                Me.BackColor = Me.Parent.BackColor
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles tsmiCopy.Click

        CopyToClipboard()

    End Sub

    Private Sub CopyToClipboard()

        ' Each copied split becomes start~end~dept~role~endShiftType, with times in minutes since
        ' midnight, and the splits are joined by "~". For example 480~720~DeptA~RoleB~0.
        Dim sOut As String = ""
        Dim Trav As Integer
        Dim UserDepts As Boolean
        Dim DeptName As String

        Dim LastTrav As Integer

        LastTrav = Me.Splits.Count - 1

        For Trav = 0 To LastTrav

            DeptName = Me.GetDeptName(Me.Splits(Trav).DeptIndex)

            ' With department restriction off, for a system engineer, or for a user whose
            ' AccessibleDepartments list is empty, every department counts. Otherwise the name
            ' from GetDeptName must appear in that list.
            If _comodFiles.Access.RestrictDepartments Then
                If _comodFiles.Access.IsSystemEngineer Then
                    UserDepts = True
                ElseIf _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 Then
                    UserDepts = True
                Else
                    UserDepts = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(DeptName)
                End If
            Else
                UserDepts = True
            End If

            If UserDepts Then
                ' Locked splits and splits without a span are never copied.
                If Not Me.Splits(Trav).SplitLocked Then
                    If Me.Splits(Trav).Span IsNot Nothing Then

                        If sOut <> "" Then
                            sOut = sOut & "~"
                        End If

                        sOut = sOut & Me.Splits(Trav).Span.StartTime.MinutesSinceMidnight.ToString
                        sOut = sOut & "~" & Me.Splits(Trav).Span.EndTime.MinutesSinceMidnight.ToString
                        sOut = sOut & "~"

                        ' A department or role index of -1 leaves that field empty, so each split
                        ' always gives five fields, for example 480~720~~~0. Because splits use
                        ' the same separator, a reader must take fields in groups of five.
                        If Me.Splits(Trav).DeptIndex <> -1 Then
                            sOut = sOut & Me.msDeptList(Me.Splits(Trav).DeptIndex)
                        End If

                        sOut = sOut & "~"

                        If Me.Splits(Trav).RoleIndex <> -1 Then
                            sOut = sOut & Me.msRoleList(Me.Splits(Trav).RoleIndex).Name
                        End If

                        sOut = sOut & "~"
                        sOut = sOut & CStr(Me.Splits(Trav).EndShiftType)

                    End If
                End If
            End If
        Next

        ' If no split qualified, the clipboard is left unchanged and no message appears. A failed
        ' SetText shows a message instead of raising an error.
        If sOut <> "" Then
            Try
                My.Computer.Clipboard.SetText(sOut)
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Scheduling data has not been put on the clipboard", MsgBoxStyle.OkOnly, Nothing)
            End Try
        End If

    End Sub
End Class
End Namespace
