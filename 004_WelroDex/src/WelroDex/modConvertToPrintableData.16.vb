' Builds the printed cells for one employee's day from that day's roster splits. CreateNormalSplit
' first drops splits whose role is marked NoRosterPrint. It then joins neighbouring splits of the
' same role and department across short gaps, and can keep only chosen departments. What remains
' decides the layout: a single role marked StretchWholeDay fills the whole cell, otherwise the
' number of splits and which of them carry a role. Text, fonts, colours and stretch flags go into
' the caller's pre-break and post-break CellDetail objects. Time text comes from
' FirstSplitStartText and LastSplitEndText, colours from SetColoursForDepartmentAndRole and
' Colours.GetDeptColours.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

#Region " Departmental "


    ''' <summary>
    ''' Fills the two cells of one day and returns True, or returns False when no split survives
    ''' cleaning. cdPreBreak and cdPostBreak each have Header, Body and Footer rows, and the
    ''' caller's objects are changed in place; the post cell's Stretch flags let a row span the pre
    ''' column too. pg and pt together pick role definitions through IndexOfRole. breaksThisShift
    ''' only chooses between layouts with two or three splits. outReverseBackColor is read here but
    ''' never assigned.
    ''' </summary>
    Private Function CreateNormalSplit( _
                    ByVal pg As clGroups.clPayGroup, _
                    ByVal pt As String, _
                    ByVal breaksThisShift As Integer, _
                    ByVal splitID As Integer, _
                    ByVal actualDayName As String, _
                    ByVal dayPointer As clHoursRoster.clDay, _
                    ByRef cdPreBreak As clPrintData.CellDetail, _
                    ByRef cdPostBreak As clPrintData.CellDetail, _
                    ByRef outReverseBackColor As Boolean, _
                    ByVal breakType As enmBreakPrinting, _
                    ByVal showHoursForBreaksWhenApplicable As Boolean, _
                    ByVal showTheseDepartmentsOnly As List(Of String)) As Boolean

        'First we need to clean up the splits
        'If we have a split break with a different role then remove it from the list
        'If the user wants to see only a specific department, clean up the splits so that the
        '  hours displayed only relate to the specific department (department manager wants to
        '  see everybody's hours in their department even though worked hours might span multiple 
        '  departments (incl. other departments))

        Dim splits As clHoursRoster.clSplits = Clone(dayPointer.RosterSplits)
        ' The pass runs from the last split down, so RemoveAt only shifts splits that have already
        ' been visited. The bound is fixed when the loop starts, which is sound only because the
        ' index goes down.
        For f = splits.Count - 1 To 0 Step -1
            ' A split whose role IndexOfRole finds for pt and that is flagged NoRosterPrint is
            ' dropped before any merge test. A blank role type, or one IndexOfRole cannot find
            ' (-1), keeps the split. A merge needs equal role types, so a span folded into such a
            ' split from the one after it is dropped along with it on the following pass.
            If splits(f).RoleType <> "" Then
                Dim i = pg.IndexOfRole(splits(f).RoleType, pt)
                If i <> -1 Then

                    If pg.Roles(i).NoRosterPrint Then
                        splits.RemoveAt(f)
                        Continue For
                    End If
                End If
            End If


            ' Index 0 has no predecessor, so the merge test below would otherwise read splits(-1).
            If f = 0 Then Exit For

            ' Merges this split into the one before it when both have the same role type (two
            ' blanks count as equal) and the same department. The absolute gap between the earlier
            ' end and this start must also be within GarviDex.SplitBreakDifferential. Example:
            ' 08:00–12:00 and 12:00–16:00 in one role and department have a gap of zero, which
            ' passes whenever the differential is not negative. The first split becomes
            ' 08:00–16:00 and the second is removed. The next pass compares the widened split with
            ' its own predecessor, so a chain of such splits folds into one.
            If splits(f).RoleType = splits(f - 1).RoleType AndAlso _
                splits(f).Department = splits(f - 1).Department AndAlso _
                Math.Abs(splits(f).Span.StartTime - splits(f - 1).Span.EndTime) <= GarviDex.SplitBreakDifferential Then

                'If the role is part of a continuous break but different end shift types for the splits
                Select Case splits(f).EndShiftType
                    ' The merged split ends where this later one ends, so an end type that
                    ' describes how the shift ends moves onto the earlier split. An end type not
                    ' listed in either Case leaves both splits untouched.
                    Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                        splits(f - 1).EndShiftType = splits(f).EndShiftType
                    Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FIRST_PATIENT
                        'What type of shift this one is does not matter since we have a continuous break 
                        'so just change to the role type of the previous one (in its entirety)
                        splits(f).EndShiftType = splits(f - 1).EndShiftType
                End Select

                ' Only the end time moves; the earlier split keeps its start, so the merged span
                ' covers both pieces and the gap between them.
                splits(f - 1).Span.EndTime = New clTime(splits(f).Span.EndTime)
                splits.RemoveAt(f)

            End If
        Next

        'Remove the non-pertinent department (so that only required department's hours are shown
        If Not showTheseDepartmentsOnly Is Nothing AndAlso showTheseDepartmentsOnly.Count > 0 Then
            ' This filter runs after merging, so splits of one department are joined before other
            ' departments are taken out, and the survivors may then be separated by hours worked
            ' elsewhere. Contains compares department names exactly. A Nothing or empty list keeps
            ' every department.
            For f As Integer = splits.Count - 1 To 0 Step -1
                If Not showTheseDepartmentsOnly.Contains(splits(f).Department) Then
                    splits.RemoveAt(f)
                End If
            Next
        End If

        'Are we done?
        If splits.Count <= 0 Then
            ' Nothing above touches either cell, so returning here leaves both exactly as the
            ' caller passed them.
            CreateNormalSplit = False
            Exit Function
        End If

        ' Black on white is only the starting value. Each colour lookup below is given these two
        ' variables and the SetColours calls after it read them, so whichever lookup ran last
        ' decides a row's colours.
        Dim defaultFore As Color = Color.Black
        Dim defaultBack As Color = Color.White
        'Now start populating data based on this split (cleaned) up data.

        'If we are printing a tricky pre-break(start of shift) then
        If outReverseBackColor Then
            'We need to clean up the back color somehow so that the title section does not clip
            ' the preceding similar cell (which is probably the previous department).
            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
            ' The first split's department name goes into the post header, stretched over the pre
            ' column. Layouts below that write their own post header text replace it. Those that
            ' never touch the post header, such as a single split, leave the department name on
            ' top.
            cdPostBreak.StretchHeaderToPreviousColumn = True
            cdPostBreak.Header.Text = splits(0).Department
            Colours.GetDeptColours(splits(0).Department, defaultFore, defaultBack)
            cdPostBreak.Header.SetColours(defaultBack, defaultFore)     'Reversed back color because we back that off
            '  again a bit later so to get the right color we print a reversed one

        End If


        ' Set some defaults
        cdPreBreak.Header.AdjustFont(11, FontStyle.Regular)
        cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
        ' Base sizes are 11 regular for headers and footers and 12 bold for bodies. Branches below
        ' raise a row to 12 bold when it holds a plain start and end pair, and lower it to 11
        ' regular when it holds a three-line role block.
        cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
        cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
        cdPreBreak.Footer.AdjustFont(11, FontStyle.Regular)
        cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
        ' Only the body stretch flag is reset here. The header and footer stretch flags keep what
        ' the caller or the reversal block above set until a branch changes them.
        cdPostBreak.StretchBodyToPreviousColumn = False


        ' And get to it
        'Special case:
        'If we allow full days for roles and employee working full day use that role
        'MODIFIED: so that we display print multiple role full days as well (like modified (possible) Weekends

        'Don't allow the case of a missing role at the start of the day for this full day case
        Dim stretchWholeDayRoleType = ""
        ' Collects each distinct non-blank role type in split order; role-less splits are skipped
        ' and so do not stop the whole-day case. Example: roles "A", "", "A" give one entry, which
        ' qualifies if role A has StretchWholeDay. Roles "A" and "B" give two entries and fall
        ' through to the layouts by split count.
        Dim rolesEncountered As New List(Of String)
        For f = 0 To splits.Count - 1
            If splits(f).RoleType <> "" AndAlso Not rolesEncountered.Contains(splits(f).RoleType) Then
                rolesEncountered.Add(splits(f).RoleType)
            End If
        Next
        ' The whole-day print needs exactly one distinct role, found in pg, with StretchWholeDay
        ' set. An unknown role (index -1) leaves stretchWholeDayRoleType blank.
        If rolesEncountered.Count = 1 Then
            Dim role = rolesEncountered(0)
            Dim i = pg.IndexOfRole(role, pt)
            If i <> -1 AndAlso pg.Roles(i).StretchWholeDay Then
                stretchWholeDayRoleType = role
            End If
        End If

        'Print once if we have a full day splitter
        If stretchWholeDayRoleType <> "" Then
            ' Colours come from the single role collected above. The pre cell is blanked and all
            ' three post sections stretch over it, so the role name prints once across both
            ' columns.
            modConvertToPrintableData.SetColoursForDepartmentAndRole(stretchWholeDayRoleType, defaultFore, defaultBack, pg, pt)
            ' No times from the splits are printed in this mode, only the role name.
            cdPreBreak.Body.Text = ""
            cdPreBreak.Header.Text = ""
            cdPreBreak.Footer.Text = ""
            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
            cdPostBreak.Body.Text = stretchWholeDayRoleType
            cdPostBreak.Header.Text = ""
            cdPostBreak.Header.SetColours(defaultBack, defaultFore)
            cdPostBreak.Footer.Text = ""
            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

            cdPostBreak.StretchHeaderToPreviousColumn = True
            cdPostBreak.StretchBodyToPreviousColumn = True
            cdPostBreak.StretchFooterToPreviousColumn = True
            CreateNormalSplit = True
            'Print the rest as usual
        Else

            ' Layout depends on how many splits remain after cleaning. Throughout, the day's first
            ' start goes through FirstSplitStartText, starts after a break are printed as bare
            ' times, and only the end printed last in the cell passes True to LastSplitEndText.
            ' Lines inside one section are separated by vbCr.
            Select Case splits.Count()
                ' One split. With a role, the split goes into a stretched post row: the body when
                ' reversing, the header otherwise, with the times in the row below. Without a
                ' role, only the two times are written to the bodies and no colours are set.
                Case 1
                    If splits(0).RoleType <> "" Then
                        If outReverseBackColor Then
                            'This is important so that we include the color of the preceding 
                            'splitter into this one. Else it seems as if the data belongs to
                            'then previous department
                            cdPostBreak.StretchBodyToPreviousColumn = True
                            'This is important so that neighbouring cells availble for stretching do
                            'not stretch into this cell since we have already stretched into them
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                            ' Colours come from the split's role. The stretched body shows only
                            ' the role name. The start and end go into the separate pre and post
                            ' footers at 12 bold, so the end sits in the lowest row and is the one
                            ' marked as last.
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            'This is important since we are doing a reversal
                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.Text = splits(0).RoleType
                            cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.StretchFooterToPreviousColumn = False
                            cdPreBreak.Footer.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Footer.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), True)
                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)

                        Else

                            ' Without reversal the role name sits in a header stretched over both
                            ' columns, and the start and end fill the two body cells below it in
                            ' the role's colours.
                            cdPostBreak.StretchHeaderToPreviousColumn = True

                            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                            cdPostBreak.Header.Text = splits(0).RoleType

                            'This is important since we are doing a reversal
                            cdPreBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)

                            cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), True)

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                        End If
                    Else
                        ' A role-less single split keeps the base fonts and whatever colours the
                        ' cells already carry. When reversing, the post header still shows the
                        ' department name set above.
                        cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                        cdPostBreak.Body.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), True)
                    End If
                ' Two splits branch first on which of them has a role, then on
                ' outReverseBackColor. A split with a role becomes a three-line block "start, end,
                ' role" in a stretched post row. A role-less split becomes a start and end pair
                ' across the pre and post cells of one row.
                Case 2

                    ' If we have roles in both we can split between the two. Unless the operator does not want to split
                    ' them.
                    If splits(0).RoleType <> "" AndAlso splits(1).RoleType <> "" Then
                        If outReverseBackColor Then
                            'This is important so that we include the color of the preceding 
                            'splitter into this one. Else it seems as if the data belongs to
                            'then previous department
                            cdPostBreak.StretchBodyToPreviousColumn = True
                            'This is important so that neighbouring cells availble for stretching do
                            'not stretch into this cell since we have already stretched into them
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)

                            'This is important since we are doing a reversal
                            SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)

                            ' The first split's block goes into the stretched body. Its end is not
                            ' the last printed, so LastSplitEndText gets False here and True only
                            ' for the second split in the footer.
                            cdPostBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False)) & _
                                                    vbCr & LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                    splits(0).RoleType

                            cdPostBreak.StretchFooterToPreviousColumn = True
                            cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)

                            ' Only the first split's role is looked up in this branch, so the
                            ' footer holding the second split also takes the first role's colours.
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False) & vbCr & _
                                                      LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True) & vbCr & _
                                                      splits(1).RoleType

                        ElseIf breaksThisShift > GarviDex.SplitBreakDifferential AndAlso splits.AllSameRole Then
                            ' Reached only when not reversing, both splits have roles,
                            ' breaksThisShift is strictly greater than
                            ' GarviDex.SplitBreakDifferential, and the splits report AllSameRole.
                            ' An equal value falls to the Else below. The shared role prints once
                            ' in the stretched header. The first split's times fill the body pair
                            ' and the second split's times fill the footer pair.
                            cdPostBreak.StretchHeaderToPreviousColumn = True
                            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                            cdPostBreak.Header.Text = splits(0).RoleType
                            cdPostBreak.StretchBodyToPreviousColumn = False

                            cdPreBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)

                            cdPostBreak.StretchFooterToPreviousColumn = False
                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPreBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False)
                            cdPostBreak.Footer.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)


                        Else

                            ' Each split gets its own three-line block here: the first in the
                            ' stretched header, the second in the stretched body. Both use the
                            ' first role's colours because no second lookup is made. The footers
                            ' get colours but no text from this branch.
                            cdPostBreak.StretchHeaderToPreviousColumn = True
                            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                            cdPostBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False)) & vbCr & _
                                                      LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                      splits(0).RoleType

                            cdPostBreak.StretchBodyToPreviousColumn = True
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)

                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False) & vbCr & _
                                                    LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True) & vbCr & _
                                                    splits(1).RoleType


                            cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                        End If
                    ElseIf splits(0).RoleType <> "" Then
                        ' Only the first split has a role. When reversing, its block fills the
                        ' stretched body, and the second split's bare start and final end sit in
                        ' the footers at 12 bold. Otherwise the block moves up to the stretched
                        ' header and the second split's times fill the bodies.
                        If outReverseBackColor Then
                            cdPostBreak.StretchBodyToPreviousColumn = True
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)

                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False)) & vbCr & _
                                                    LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                    splits(0).RoleType


                            cdPostBreak.StretchFooterToPreviousColumn = False
                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            ' The second split starts after a break, so its start prints as a bare
                            ' time. Its end, lowest in the cell, is the one marked last.
                            cdPreBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False)
                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)

                            cdPostBreak.Footer.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)
                        Else
                            cdPostBreak.StretchHeaderToPreviousColumn = True
                            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                            cdPostBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False)) & vbCr & _
                                                      LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                      splits(0).RoleType

                            cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)
                            cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)
                        End If

                    ElseIf splits(1).RoleType <> "" Then
                        ' Only the second split has a role. The first split's times form a plain
                        ' pair above it: in the bodies when reversing, in the headers at 12 bold
                        ' otherwise. The second split's block takes the stretched row below in its
                        ' role's colours.
                        If outReverseBackColor Then
                            cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)
                            'There is 1 alternative to this design: If the roles in the next splitter are one, use that role.
                            '   Don't bother with that optimization now.
                            cdPostBreak.StretchFooterToPreviousColumn = True
                            cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                            ' The second role's colours go only to the stretched post footer; the
                            ' body pair above keeps whatever colours the cells already have.
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False) & vbCr & _
                                                      LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True) & vbCr & _
                                                      splits(1).RoleType

                        Else
                            cdPostBreak.StretchHeaderToPreviousColumn = False
                            cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)

                            cdPostBreak.StretchBodyToPreviousColumn = True
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False) & vbCr & _
                                                    LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True) & vbCr & _
                                                    splits(1).RoleType

                        End If
                    Else

                        ' Neither split has a role, so both appear as plain time pairs. When
                        ' reversing they go into body and footer, leaving the department name in
                        ' the header.
                        If outReverseBackColor Then

                            cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)

                            cdPostBreak.StretchFooterToPreviousColumn = False
                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)

                            cdPreBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False)
                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Footer.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)

                            'We need to reverse the department color assignment in this case since the BackColor has already been upset
                            ' in the code above which we need to adjust for now (that is why we reverse the colour)
                            If splits(0).Department <> splits(1).Department Then
                                ' Separate variables leave defaultFore and defaultBack unchanged.
                                ' When both splits share a department, this block is skipped and
                                ' the footers keep the colours they already have.
                                Dim defaultFore2, defaultBack2 As Color
                                Colours.GetDeptColours(splits(1).Department, defaultFore2, defaultBack2)
                                cdPreBreak.Footer.SetColours(defaultBack2, defaultFore2)
                                cdPostBreak.Footer.SetColours(defaultBack2, defaultFore2)
                            End If

                        Else

                            ' Without reversal the two pairs go into header and body and neither
                            ' header stretches. ForceColourOverride on the post header is switched
                            ' off, as in the three-split layout whose first split has no role.
                            cdPostBreak.StretchHeaderToPreviousColumn = False
                            cdPreBreak.StretchHeaderToPreviousColumn = False

                            cdPostBreak.Header.ForceColourOverride = False
                            cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                            cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)

                            cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)
                            cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)
                        End If
                    End If


                ' Three splits map one to a row: split 0 to the header, split 1 to the body, split
                ' 2 to the footer. A split with a role becomes a three-line block in a stretched
                ' post row coloured by its role; a role-less split becomes a plain start and end
                ' pair at 12 bold. Each role lookup runs just before its row's SetColours calls,
                ' so moving a lookup changes which row gets which colours.
                Case 3
                    ' If we have roles in all 3 
                    If splits(0).RoleType <> "" AndAlso splits(1).RoleType <> "" AndAlso splits(2).RoleType <> "" Then
                        ' Colouring the pre header as well as the post header keeps the stretched
                        ' block one colour across both columns. The body and footer rows below are
                        ' handled the same way.
                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPostBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                        cdPostBreak.Header.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Header.Text &= vbCr & LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)
                        cdPostBreak.Header.Text &= vbCr & splits(0).RoleType


                        cdPostBreak.StretchHeaderToPreviousColumn = True
                        ' Looking up the second role before the body's SetColours calls gives the
                        ' middle row its own colour; the header row has already taken the first
                        ' role's colours.
                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Body.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                        cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Body.Text &= vbCr & LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)
                        cdPostBreak.Body.Text &= vbCr & splits(1).RoleType


                        cdPostBreak.StretchBodyToPreviousColumn = True
                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(2).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                        cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Footer.Text &= vbCr & LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)
                        cdPostBreak.Footer.Text &= vbCr & splits(2).RoleType

                        cdPostBreak.StretchFooterToPreviousColumn = True

                        cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                        'If role in 1 and noRole in 2 and role in 3
                    ElseIf splits(0).RoleType <> "" AndAlso splits(1).RoleType = "" AndAlso splits(2).RoleType <> "" Then

                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPostBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                        cdPostBreak.Header.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Header.Text &= vbCr & LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)
                        cdPostBreak.Header.Text &= vbCr & splits(0).RoleType

                        cdPostBreak.StretchHeaderToPreviousColumn = True
                        cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                        cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)


                        cdPostBreak.StretchBodyToPreviousColumn = False

                        ' The role-less middle split's body row gets no SetColours call and keeps
                        ' the cell's existing colours. The third split's role is looked up only
                        ' for the footer row.
                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(2).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                        cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Footer.Text &= vbCr & LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)
                        cdPostBreak.Footer.Text &= vbCr & splits(2).RoleType

                        cdPostBreak.StretchFooterToPreviousColumn = True

                        cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                        'If no role in 1 and no role in 2 and role in 3
                    ElseIf splits(0).RoleType = "" AndAlso splits(1).RoleType = "" AndAlso splits(2).RoleType <> "" Then
                        ' The first two splits have no role and become plain pairs in header and
                        ' body, with no colour calls. Only the footer row is coloured, by the
                        ' third split's role.
                        cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                        cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)


                        cdPostBreak.StretchHeaderToPreviousColumn = False

                        cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                        cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)

                        cdPostBreak.StretchBodyToPreviousColumn = False

                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(2).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                        cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Footer.Text &= vbCr & LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)
                        cdPostBreak.Footer.Text &= vbCr & splits(2).RoleType

                        cdPostBreak.StretchFooterToPreviousColumn = True

                        cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                        'If role in 1 and no role in 2 and no role in 3
                    ElseIf splits(0).RoleType <> "" AndAlso splits(1).RoleType = "" AndAlso splits(2).RoleType = "" Then

                        ' Only the header row takes the first role's colours. The role-less second
                        ' and third splits are plain pairs in body and footer, and the footer end
                        ' is the one marked last.
                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(0).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPostBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                        cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Header.Text &= vbCr & LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)
                        cdPostBreak.Header.Text &= vbCr & splits(0).RoleType

                        cdPostBreak.StretchHeaderToPreviousColumn = True
                        cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                        cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)


                        cdPostBreak.StretchBodyToPreviousColumn = False

                        cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                        cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Footer.Text = LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)

                        cdPostBreak.StretchFooterToPreviousColumn = False


                        'If no role in 1 and role in 2 and no role in 3
                    ElseIf splits(0).RoleType = "" AndAlso splits(1).RoleType <> "" AndAlso splits(2).RoleType = "" Then
                        'Reverse text for Night breaks ==> Line below can be used to reverse (or not) the colour of the department
                        If breaksThisShift < GarviDex.SplitBreakDifferential Then
                            ' One solution is to space the heading and then just do another line of header of the reversed "schedule" to show up 
                            ' the information properly, but for now go with below.
                            cdPostBreak.StretchBodyToPreviousColumn = False

                            ' When breaksThisShift is below the differential, the body pair shows
                            ' the whole day, from the first split's start to the third split's
                            ' end. The middle split's role block goes into the stretched footer,
                            ' and the role-less splits' inner times are not printed. Example: none
                            ' 20:00–23:00, role N 23:00–02:00, none 02:00–06:00 gives a body
                            ' running 20:00 to 06:00 and a footer block of 23:00, 02:00 and N.
                            cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Body.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Body.Text = LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), False)


                            cdPostBreak.StretchBodyToPreviousColumn = False

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Footer.Text = splits(1).Span.StartTime.ToString(False, False)

                            cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                            cdPostBreak.Footer.Text &= vbCr & LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), True)
                            cdPostBreak.Footer.Text &= vbCr & splits(1).RoleType

                            cdPostBreak.StretchFooterToPreviousColumn = True

                            cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                        Else


                            ' With breaksThisShift equal to or above the differential, the three
                            ' splits take the row-by-row layout, with the role block in the
                            ' stretched body.
                            cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                            cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)


                            cdPostBreak.StretchHeaderToPreviousColumn = False

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPreBreak.Body.SetColours(defaultBack, defaultFore)
                            cdPostBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                            cdPostBreak.Body.Text &= vbCr & LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)
                            cdPostBreak.Body.Text &= vbCr & splits(1).RoleType

                            cdPostBreak.StretchBodyToPreviousColumn = True

                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)

                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPreBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            cdPostBreak.Footer.Text = LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)

                            cdPostBreak.StretchFooterToPreviousColumn = False
                        End If
                        'if no role in 1 and role in 2 and role in 3
                    ElseIf splits(0).RoleType = "" AndAlso splits(1).RoleType <> "" AndAlso splits(2).RoleType <> "" Then

                        ' The role-less first split is coloured by its department through
                        ' GetDeptColours, and ForceColourOverride on the post header is switched
                        ' off. The two role splits then take body and footer as stretched blocks
                        ' in their own roles' colours.
                        cdPostBreak.Header.ForceColourOverride = False
                        Colours.GetDeptColours(splits(0).Department, defaultFore, defaultBack)
                        cdPreBreak.Header.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                        cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))

                        cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)

                        cdPostBreak.StretchHeaderToPreviousColumn = False

                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(1).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Body.SetColours(defaultBack, defaultFore)

                        cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)

                        cdPostBreak.Body.Text &= vbCr & LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)
                        cdPostBreak.Body.Text &= vbCr & splits(1).RoleType

                        cdPostBreak.StretchBodyToPreviousColumn = True
                        cdPostBreak.Body.SetColours(defaultBack, defaultFore)


                        modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(2).RoleType, defaultFore, defaultBack, pg, pt)
                        cdPreBreak.Footer.SetColours(defaultBack, defaultFore)
                        cdPostBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)

                        cdPostBreak.Footer.AdjustFont(11, FontStyle.Regular)
                        cdPostBreak.Footer.Text &= vbCr & LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)
                        cdPostBreak.Footer.Text &= vbCr & splits(2).RoleType

                        cdPostBreak.StretchFooterToPreviousColumn = True
                        cdPostBreak.Footer.SetColours(defaultBack, defaultFore)

                    Else

                        ' Catches the two role patterns the branches above leave out: no split has
                        ' a role, or only the first two do. In both, every row is a plain start
                        ' and end pair coloured by its own split's department, so the second
                        ' pattern's role names are not printed.
                        Colours.GetDeptColours(splits(0).Department, defaultFore, defaultBack)
                        cdPreBreak.Header.SetColours(defaultBack, defaultFore)

                        cdPreBreak.Header.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Header.AdjustFont(12, FontStyle.Bold)

                        cdPreBreak.Header.Text = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                        cdPostBreak.Header.Text = LastSplitEndText(splits(0).EndShiftType, splits(0).Span.EndTime.ToString(False, False), False)


                        cdPostBreak.Header.SetColours(defaultBack, defaultFore)
                        cdPostBreak.StretchHeaderToPreviousColumn = False

                        Colours.GetDeptColours(splits(1).Department, defaultFore, defaultBack)
                        cdPreBreak.Body.SetColours(defaultBack, defaultFore)

                        cdPreBreak.Body.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Body.AdjustFont(12, FontStyle.Bold)

                        cdPreBreak.Body.Text = splits(1).Span.StartTime.ToString(False, False)
                        cdPostBreak.Body.Text = LastSplitEndText(splits(1).EndShiftType, splits(1).Span.EndTime.ToString(False, False), False)

                        cdPostBreak.Body.SetColours(defaultBack, defaultFore)
                        cdPostBreak.StretchBodyToPreviousColumn = False


                        Colours.GetDeptColours(splits(2).Department, defaultFore, defaultBack)

                        cdPreBreak.Footer.SetColours(defaultBack, defaultFore)

                        cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                        cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)

                        cdPreBreak.Footer.Text = splits(2).Span.StartTime.ToString(False, False)
                        cdPostBreak.Footer.Text = LastSplitEndText(splits(2).EndShiftType, splits(2).Span.EndTime.ToString(False, False), True)
                        cdPostBreak.Footer.SetColours(defaultBack, defaultFore)
                        cdPostBreak.StretchFooterToPreviousColumn = False

                    End If

                ' Four or more splits; zero was ruled out above. Only the first split with a role
                ' is shown in full, and the bottom row carries the day's overall start and the
                ' last split's end. Example: roles "", "A", "", "B" give Index 1. The block reads
                ' split 1's start, end and "A", role B is not printed, and the pair below runs
                ' from split 0's start to split 3's end.
                Case Else
                    Dim Index As Integer = -1
                    For f = 0 To splits.Count - 1
                        If splits(f).RoleType <> "" Then
                            Index = f
                            Exit For
                        End If
                    Next

                    If Index > -1 Then
                        If outReverseBackColor Then
                            cdPostBreak.Body.AdjustFont(11, FontStyle.Regular)
                            cdPostBreak.StretchBodyToPreviousColumn = True

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(Index).RoleType, defaultFore, defaultBack, pg, pt)

                            cdPostBreak.Body.SetColours(defaultBack, defaultFore)

                            Dim temp As String = splits(Index).Span.StartTime.ToString(False, False)
                            ' The block's start goes through FirstSplitStartText only when the
                            ' role split is the day's first; otherwise it is a bare time.
                            If Index = 0 Then temp = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Body.Text = temp & vbCr & _
                                                    LastSplitEndText(splits(Index).EndShiftType, splits(Index).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                    splits(Index).RoleType

                            cdPostBreak.StretchFooterToPreviousColumn = False
                            cdPreBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            ' Unlike the smaller layouts, the day's first start in this row is a
                            ' bare time and does not pass through FirstSplitStartText.
                            cdPreBreak.Footer.Text = splits(0).Span.StartTime.ToString(False, False)

                            cdPostBreak.Footer.AdjustFont(12, FontStyle.Bold)
                            ' The end always comes from the final split, whatever its role, and it
                            ' is the only end passed True.
                            cdPostBreak.Footer.Text = LastSplitEndText(splits(splits.Count() - 1).EndShiftType, splits(splits.Count - 1).Span.EndTime.ToString(False, False), True)
                        Else

                            cdPostBreak.Header.AdjustFont(11, FontStyle.Regular)
                            cdPostBreak.StretchHeaderToPreviousColumn = True

                            modConvertToPrintableData.SetColoursForDepartmentAndRole(splits(Index).RoleType, defaultFore, defaultBack, pg, pt)
                            cdPostBreak.Header.SetColours(defaultBack, defaultFore)

                            Dim temp As String = splits(Index).Span.StartTime.ToString(False, False)
                            If Index = 0 Then temp = FirstSplitStartText(splits(0).EndShiftType, splits(0).Span.StartTime.ToString(False, False))
                            cdPostBreak.Header.Text = temp & vbCr & _
                                                      LastSplitEndText(splits(Index).EndShiftType, splits(Index).Span.EndTime.ToString(False, False), False) & vbCr & _
                                                      splits(Index).RoleType


                            cdPreBreak.Body.Text = splits(0).Span.StartTime.ToString(False, False)
                            cdPostBreak.Body.Text = LastSplitEndText(splits(splits.Count() - 1).EndShiftType, splits(splits.Count - 1).Span.EndTime.ToString(False, False), True)

                        End If
                    Else
                        ' No split has a role, so only the overall span from the first start to
                        ' the last end is printed, with no colours set.
                        cdPreBreak.Body.Text = splits(0).Span.StartTime.ToString(False, False)
                        cdPostBreak.Body.Text = LastSplitEndText(splits(splits.Count() - 1).EndShiftType, splits(splits.Count - 1).Span.EndTime.ToString(False, False), True)
                    End If


            End Select
            ' Every layout chosen by split count ends here with True, including those that set no
            ' colours.
            CreateNormalSplit = True
        End If
    End Function




#End Region


#Region " Divisional "

#End Region

#Region " Reports "

#Region " Single Week Roles Report "


#End Region


#Region " Roster Report "

#Region " Divisional "

#End Region


#End Region


#End Region

#Region " Resources "


#End Region

End Module
End Namespace
