' Part of a Windows Forms control that draws one shift's splits along a time strip. Departments
' and their colours are held in parallel arrays and rebuilt as right-click menu items whose names
' start with "-". Initialise stores the day's span and minute settings and builds the block grid
' from the control's width. PrepareForUpdate points ShiftRef at the caller's Shift, and
' GetTotalMinutes, RoleType and Department read that Shift's splits. Clock marks keep both their
' time and an X offset computed by GetTimeX, so the offsets can be recomputed later.
Imports SolriNia.Core

Namespace WelroDex

    Partial Public Class RosterStripAPIv1_0
        Inherits System.Windows.Forms.UserControl

#Region " Variables and stuff "

#Region " mInit structure "
        ' * BEGIN mInit structure routine * 
#End Region ' * END mInit structure routine * 

        ''NEW - so that when come back to it, no records have been lost.

#End Region

#Region " Public Events "
#End Region

#Region " Public Data "
#End Region

#Region " RefreshDeptDetails "
        ''' <summary>
        ''' A Nothing department array leaves the list, colours and menu as they were. Missing
        ''' colours fall back to black text on white, so three departments with one text colour give
        ''' indexes 1 and 2 black text.
        ''' </summary>
        Private Sub RefreshDeptDetails(ByVal Depts() As String, ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color)
            If Depts Is Nothing = True Then Exit Sub

            msDeptList.Clear()
            For i = 0 To Depts.Length - 1
                msDeptList.Add(Depts(i))
            Next

            ' ReDim without Preserve drops the old visibility and colours, so every department
            ' becomes visible again after a refresh.
            ReDim mbDeptVisible(Depts.Length - 1)
            ReDim mcolDeptText(Depts.Length - 1)
            ReDim mcolDeptFill(Depts.Length - 1)

            For i = 0 To Depts.Length - 1
                mbDeptVisible(i) = True
                msDeptList(i) = Depts(i)

                If DeptTextColours IsNot Nothing AndAlso i < DeptTextColours.Length Then
                    mcolDeptText(i) = DeptTextColours(i)
                Else
                    mcolDeptText(i) = Color.Black
                End If

                If DeptFillColours IsNot Nothing AndAlso i < DeptFillColours.Length Then
                    mcolDeptFill(i) = DeptFillColours(i)
                Else
                    mcolDeptFill(i) = Color.White
                End If
            Next

            '' - remove the old department items from the menu
            For i = mnuRightClick.Items.Count - 1 To 0 Step -1
                ' Department items and their separator are the menu entries whose names start with
                ' "-". The loop runs backward so each removal doesn't shift the items it has not
                ' yet checked.
                If mnuRightClick.Items(i).Name.Substring(0, 1) = "-" Then
                    mnuRightClick.Items.RemoveAt(i)
                End If
            Next

            ' The separator is named "-" so that the next refresh removes it along with the
            ' department items.
            Dim Separator As New ToolStripSeparator
            Separator.Name = "-"
            mnuRightClick.Items.Add(Separator)

            For i = 0 To Depts.Length - 1
                ' Tag holds the department's index in the parallel arrays, and
                ' GetFirstVisibleDeptIndex reads it back with CInt. The "-" plus index name marks
                ' the item for removal on the next refresh.
                Dim DeptItem As New ToolStripMenuItem(Depts(i), Nothing, AddressOf tsmiDept_Click)
                DeptItem.ForeColor = mcolDeptText(i)
                DeptItem.BackColor = mcolDeptFill(i)
                DeptItem.Tag = i
                DeptItem.Name = "-" & i.ToString
                mnuRightClick.Items.Add(DeptItem)
            Next
        End Sub
#End Region

#Region " RosterStrip Interaction "

#Region " Preparing Data Interaction "

#Region " PrepareForUpdate "
        ''' <summary>
        ''' Shift is a reference type, since ShiftRef is compared with IsNot. Split edits made
        ''' through ShiftRef therefore land on the caller's Shift object.
        ''' </summary>
        Public Sub PrepareForUpdate(ByVal DayPHParts As List(Of clPeriod), ByRef Shift As Shift, _
        ByVal FixedPrevDay As Shift, ByVal FixedNextDay As Shift)
            '' - sets the Roster Strip up, ready to take new data
            mDayPHParts = Clone(Of List(Of clPeriod))(DayPHParts) 'eg, used by Clock Functions of employee past the end of the day (which have been automatically added.
            mFixedPrevDay = FixedPrevDay
            mFixedNextDay = FixedNextDay

            ' Resetting the action stops a drag or edit that was in progress from carrying over
            ' onto the new shift.
            mAction.Kind = RosterAction.ActionKind.Nothing_Happening 'reset it
            ShiftRef = Shift
            msInvalid = New List(Of String)
            ' Clock marks are dropped here, so SetClockTimes must be called after this to show
            ' them for the new data.
            mClockMarks = Nothing

            HideUnavailableDepts(msDeptList)
            HideUnavailableRoles(GetRoleListNames, mDayPHParts)
            msDefaultDepartment = ""
            Me.Refresh()
        End Sub
#End Region

#Region " Clear "
        Public Sub Clear(ByVal DayPHParts As List(Of clPeriod), _
        Optional ByVal DoNotClearStaffInfo As Boolean = False, Optional ByVal RaiseChangedEvent As Boolean = False)
            '' - for if want to erase it all, and start again.
            ClearInternal(True, DayPHParts, DoNotClearStaffInfo, RaiseChangedEvent)
        End Sub
#End Region

#Region " ClearInternal "
        ''' <summary>
        ''' With ClearLockedSplitsAsWell False, only splits that IsLocked rejects are removed,
        ''' scanning backward so indexes stay valid. Clear always passes True. A Nothing ShiftRef
        ''' leaves the splits untouched, but the rest of the state is still reset.
        ''' </summary>
        Private Sub ClearInternal(ByVal ClearLockedSplitsAsWell As Boolean, ByVal DayPHParts As List(Of clPeriod), _
        Optional ByVal DoNotClearStaffInfo As Boolean = False, Optional ByVal RaiseChangedEvent As Boolean = False)
            '' - for if want to erase it all, and start again.
            mDayPHParts = Clone(Of List(Of clPeriod))(DayPHParts) 'eg, used by Clock Functions of employee past the end of the day (which have been automatically added.
            mAction.Kind = RosterAction.ActionKind.Nothing_Happening
            ' StartIndex is set to -1 alongside the action reset.
            mAction.StartIndex = -1

            If ShiftRef IsNot Nothing Then
                If ClearLockedSplitsAsWell = True Then
                    ShiftRef.Splits = New APIIDGroupList(Of Split)
                Else
                    For i = ShiftRef.Splits.Count - 1 To 0 Step -1
                        If IsLocked(ShiftRef.Splits.Item(i)) = False Then
                            ShiftRef.Splits.RemoveAt(i)
                        End If
                    Next
                End If
            End If

            msInvalid = New List(Of String)

            ' With DoNotClearStaffInfo True, the clock marks, department and role visibility and
            ' default department survive the clear.
            If DoNotClearStaffInfo = False Then
                mClockMarks = Nothing

                HideUnavailableDepts(msDeptList)
                HideUnavailableRoles(GetRoleListNames, DayPHParts)

                msDefaultDepartment = ""
            End If

            Me.Refresh()
            ' SelectionChanged is raised only on request, after the redraw.
            If RaiseChangedEvent = True Then
                RaiseEvent SelectionChanged(Me)
            End If
        End Sub
#End Region

#End Region

#Region " Initialise (set up of Roster Strip) "
        ''' <summary>
        ''' The mInit fields are reused for other settings: StartX takes BlockMinutes, EndX takes
        ''' MinimumSplitMins and RowIndex takes MinimumMinutesBetweenSplits.
        ''' </summary>
        Public Sub Initialise(ByVal DateTime As Date, ByVal Span As clPeriod, _
        ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, _
        ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color, _
        ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color), _
        ByVal Depts() As String, ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color, _
        ByVal SkipDeptRoleLinkingStuff As Boolean)
            mInit.ShiftDate = DateTime
            mInit.Period = Span
            mInit.StartX = BlockMinutes
            mInit.EndX = MinimumSplitMins
            mInit.RowIndex = MinimumMinutesBetweenSplits

            ' Layout is suspended so that rebuilding the role and department menu items costs a
            ' single layout pass.
            mnuRightClick.SuspendLayout()
            ' True uses the plain role and department refresh. False first calls SetupLinkDeptRole
            ' and then the linked refresh variants.
            If SkipDeptRoleLinkingStuff = True Then
                RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)
                RefreshDeptDetails(Depts, DeptTextColours, DeptFillColours)
            Else
                SetupLinkDeptRole()
                RefreshRoleDetailsLinked(Roles, RoleTextColours, RoleFillColours)
                RefreshDeptDetailsLinked(Depts, DeptTextColours, DeptFillColours)
            End If
            mnuRightClick.ResumeLayout()

            mAction.Kind = RosterAction.ActionKind.Nothing_Happening

            mcolNormText = NormalTextColour
            mcolNormFill = NormalFillColour

            mcolInvalidText = InvalidTextColour
            mcolInvalidFill = InvalidFillColour

            ' The block grid comes from the span, the block length and the control's current
            ' width.
            mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)

            mFixedPrevDay = New Shift
            mFixedNextDay = New Shift

            ' IsValid is set only after every field above is filled.
            mInit.IsValid = True
            Me.Refresh()
        End Sub
#End Region

        ''' <summary>
        ''' This overload leaves the role and department lists, colours and menu items as they
        ''' already were.
        ''' </summary>
        Public Sub Initialise(ByVal DateTime As Date, ByVal Span As clPeriod, _
        ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, _
        ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color)
            mInit.ShiftDate = DateTime
            mInit.Period = Span
            mInit.StartX = BlockMinutes
            mInit.EndX = MinimumSplitMins
            mInit.RowIndex = MinimumMinutesBetweenSplits

            mAction.Kind = RosterAction.ActionKind.Nothing_Happening

            mcolNormText = NormalTextColour
            mcolNormFill = NormalFillColour

            mcolInvalidText = InvalidTextColour
            mcolInvalidFill = InvalidFillColour

            mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)

            mFixedPrevDay = New Shift
            mFixedNextDay = New Shift

            mInit.IsValid = True
            Me.Refresh()
        End Sub


#Region " GetTotalMinutes "
        ''' <summary>
        ''' Returns 0 when there are no splits. Each split's duration is a Double that is converted
        ''' back to Integer on each addition, so fractional minutes are rounded per split. For
        ''' example, 9:00–9:30 and 10:00–12:15 give 30 + 135 = 165.
        ''' </summary>
        Public Function GetTotalMinutes() As Integer
            '' - adds up the minutes of each split of the shift
            Dim TotalMinutes As Integer = 0
            For i = 0 To ShiftRef.Splits.Count - 1
                TotalMinutes += ShiftRef.Splits.Item(i).EndTime.Subtract(ShiftRef.Splits.Item(i).StartTime).TotalMinutes
            Next
            Return TotalMinutes
        End Function
#End Region


#End Region

#Region " RosterStripAPIv1File Private Subs/Functions "

#Region " RoleType "
        ''' <summary>
        ''' Splits are sorted first, so Index refers to the sorted order. An index at or past the
        ''' split count raises an error that reports the index and the count.
        ''' </summary>
        Public ReadOnly Property RoleType(ByVal Index As Integer) As String
            Get
                SortSplits()
                If Index >= ShiftRef.Splits.Count Then
                    Err.Raise(vbObjectError + 1, , "Invalid Index! (" & Index.ToString & "/" & ShiftRef.Splits.Count.ToString & ")")
                End If
                Return GetRoleName(Me(Index))
            End Get
        End Property
#End Region


#Region " Department "
        Public ReadOnly Property Department(ByVal Index As Integer) As String
            Get
                SortSplits()
                If Index >= ShiftRef.Splits.Count Then
                    Err.Raise(vbObjectError + 1, , "Invalid Index! (" & Index.ToString & "/" & ShiftRef.Splits.Count.ToString & ")")
                End If
                ' A department index that is negative or past the list, or a missing list, yields
                ' an empty string instead of an error.
                Dim i As Integer = Me.DeptIndex(Index)
                If i < 0 Then Return ""
                If msDeptList Is Nothing = True Then Return ""
                If i >= msDeptList.Count Then Return ""
                Return msDeptList(i)
            End Get
        End Property
#End Region

#Region " SetClockTimes "
        '' - puts in different display modes

        Public Sub SetClockTimes(ByVal ClockTimes As List(Of clSetTimes))
            ' Nothing clears the marks. An empty list leaves an empty array.
            If ClockTimes Is Nothing = True Then
                mClockMarks = Nothing
            Else
                ReDim mClockMarks(ClockTimes.Count - 1)
                For i = 0 To ClockTimes.Count - 1
                    With ClockTimes(i)
                        ' Each mark keeps its original Time next to its X offset, which lets
                        ' RefreshClockTimes recompute the offset without the source list.
                        mClockMarks(i) = New ClockMark(GetTimeX(.Time), .Modified, .IsMobile, .IsMobileManual, .GPSx, .GPSy, .MobileTimeDiffMins, .Time, _
                        .MobileManualLocation, .Department, .Role, .IsClockIn)
                    End With
                Next
            End If
            Me.Refresh()
        End Sub


        ''' <summary>
        ''' Recomputes every mark's offset from its stored time through GetTimeX, then redraws.
        ''' </summary>
        Private Sub RefreshClockTimes()
            If mClockMarks IsNot Nothing Then
                For i = 0 To mClockMarks.Count - 1
                    mClockMarks(i).Offset = GetTimeX(mClockMarks(i).Time)
                Next
            End If
            Me.Refresh()
        End Sub
#End Region

#Region " GetRoleIndex "
        ''' <summary>
        ''' Case-sensitive exact match on the role name; the first match wins. Returns -1 when the
        ''' list is Nothing or no name matches.
        ''' </summary>
        Private Function GetRoleIndex(ByVal RoleType As String) As Integer
            '' - for identifying numbers for each type
            If msRoleList Is Nothing = True Then Return -1
            For i = 0 To msRoleList.Count - 1
                If msRoleList(i).Name = RoleType Then  '' - caps sensitive
                    Return i
                End If
            Next
            Return -1
        End Function
#End Region

#Region " GetDeptIndex "
        ''' <summary>
        ''' Same rules as GetRoleIndex: case-sensitive, first match, -1 when the list is Nothing or
        ''' there is no match.
        ''' </summary>
        Private Function GetDeptIndex(ByVal Department As String) As Integer
            '' - for identifying numbers for each dept
            If msDeptList Is Nothing = True Then Return -1
            For i = 0 To msDeptList.Count - 1
                If msDeptList(i) = Department Then  '' - caps sensitive
                    Return i
                End If
            Next
            Return -1
        End Function
#End Region

#Region " GetFirstVisibleDeptIndex "
        ''' <summary>
        ''' Walks the menu in display order and looks only at ToolStripMenuItems, which passes over
        ''' the "-" separator. Returns the Tag of the first department still marked visible, or -1
        ''' if there is none.
        ''' </summary>
        Private Function GetFirstVisibleDeptIndex() As Integer
            For i = 0 To mnuRightClick.Items.Count - 1
                If TypeOf mnuRightClick.Items(i) Is ToolStripMenuItem = True Then
                    If mnuRightClick.Items(i).Name.Substring(0, 1) = "-" Then
                        If mnuRightClick.Items(i).Name <> "RightClickForDept" Then
                            ' The Tag is the department's index into mbDeptVisible, as set by
                            ' RefreshDeptDetails.
                            If mbDeptVisible(CInt(mnuRightClick.Items(i).Tag)) = True Then
                                Return CInt(mnuRightClick.Items(i).Tag)
                            End If
                        End If
                    End If
                End If
            Next

            Return -1
        End Function
#End Region

#End Region

    End Class

End Namespace
