' Builds the compact roster text for one day from its RosterSplits, with every time shifted back
' by the site's SubtractMinutesFromPrintedRoster. Each range is written as start, hyphen, end,
' then a space and the role type when one is set, and ranges are joined with an asterisk. With
' ShowBreaks each split prints on its own; otherwise neighbouring splits that have a short break
' and the same role are merged into one range. The day's EndTimeType, and after it each split's
' EndShiftType, can replace the times with the markers 9999, empty, X or &&. Departments are
' appended to the caller's outDepts list.
Namespace WelroDex
Partial Public Class clHoursRoster
    Partial Public Class clDay

        ''' <summary>
        ''' This function gets the time string of the roster on this day
        ''' </summary>
        ''' <returns>A string containing the time string of this day</returns>
        Public Function GetInternetRosterTimeString(ByVal SiteGarviDex As clGarviDexSettings, ByVal ShowBreaks As Boolean, ByRef outDepts As List(Of String)) As String
            'get the time string for this day
            Dim BS As String = ""

            ' These hold each range's printed text, so a marker can replace either end before the
            ' range is appended.
            Dim StartTime As String
            Dim EndTime As String
            Dim StartTimeShow As String
            Dim EndTimeShow As String
            Dim EndSource As modEnums.enmSplitEnds

            ' When there are no splits, or RosterSplits is Nothing, nothing is appended and the
            ' function returns an empty string.
            If Not RosterSplits Is Nothing Then
                If RosterSplits.Count > 0 Then
                    If ShowBreaks = True Then
                        'Show every split on its own
                        Dim T As Integer = RosterSplits.Count - 1

                        ' Three separate splits give text shaped like a-b*c-d*e-f, because the
                        ' asterisk goes in only once BS already holds a range.
                        For S As Integer = 0 To T
                            If BS <> "" Then
                                BS = BS & "*"
                            End If

                            ' Both ends are shifted back by the same site offset before
                            ' formatting.
                            StartTime = (RosterSplits(S).Span.StartTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)
                            EndTime = (RosterSplits(S).Span.EndTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)

                            'the last split uses the end type of the day
                            If S = RosterSplits.Count - 1 Then
                                ' Only the day's last split takes the day-level end type.
                                ' UNTIL_CLOSE writes 9999, UNTIL_REQUIRED leaves the end empty,
                                ' and any other value keeps the formatted time.
                                Select Case EndTimeType
                                    Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                        EndTime = "9999"
                                    Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                        EndTime = ""
                                End Select
                            End If

                            ' The split's own end type is applied after the day-level one, so it
                            ' wins where both set the end. The FROM_OPEN variants write X as the
                            ' start and the FIRST_PATIENT variants write &&. Apart from plain
                            ' FROM_OPEN, a start marker is used only on split 0, and an
                            ' UNTIL_CLOSE end only on the last split.
                            EndSource = RosterSplits(S).EndShiftType
                            Select Case EndSource
                                Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                    EndTime = "9999"
                                Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                    EndTime = ""
                                Case modEnums.enmSplitEnds.FROM_OPEN
                                    StartTime = "X"
                                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                    If S = 0 Then
                                        StartTime = "X"
                                    End If
                                    If S = RosterSplits.Count - 1 Then
                                        EndTime = "9999"
                                    End If
                                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                    If S = 0 Then
                                        StartTime = "X"
                                    End If
                                    EndTime = ""
                                Case modEnums.enmSplitEnds.FIRST_PATIENT
                                    If S = 0 Then
                                        StartTime = "&&"
                                    End If
                                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                    If S = 0 Then
                                        StartTime = "&&"
                                    End If
                                    If S = RosterSplits.Count - 1 Then
                                        EndTime = "9999"
                                    End If
                                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                    If S = 0 Then
                                        StartTime = "&&"
                                    End If
                                    EndTime = ""
                            End Select

                            ' Only on this path do the start markers reach the output and
                            ' departments get collected.
                            If SiteGarviDex.CombinedIRoster Then
                                BS = BS & StartTime & "-" & EndTime & If(RosterSplits(S).RoleType = "", "", " " & RosterSplits(S).RoleType)
                                ' outDepts is appended to and never cleared, so the caller must
                                ' pass a list that already exists. With ShowBreaks it receives one
                                ' department per split.
                                outDepts.Add(RosterSplits(S).Department)
                            Else
                                ' Here the start is rebuilt from the raw span, so an X or &&
                                ' chosen above is not printed. End markers still apply.
                                BS = BS & (RosterSplits(S).Span.StartTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False) & "-" & EndTime & If(RosterSplits(S).RoleType = "", "", " " & RosterSplits(S).RoleType)
                            End If
                        Next
                    Else
                        'Join splits whose break is short enough and build the string for this guy
                        Dim S As Integer = 0
                        ' S moves through the splits one group at a time. The inner loop pushes S
                        ' on to the last split of the current group.
                        Do While S < RosterSplits.Count
                            Dim SpanStart As clTime = RosterSplits(S).Span.StartTime
                            ' Only the first split of each merged group adds its department. Two
                            ' splits merged into one range add one entry.
                            outDepts.Add(RosterSplits(S).Department)

                            Do While S < RosterSplits.Count - 1
                                ' The next split joins the group only when its start minus the
                                ' current end is within SplitBreakDifferential and both role types
                                ' match. For example, splits 09:00-12:00 and 12:30-17:00 with
                                ' equal roles become one range if that 30-minute gap is within the
                                ' limit. A role change always starts a new range.
                                If RosterSplits(S + 1).Span.StartTime - RosterSplits(S).Span.EndTime <= SiteGarviDex.SplitBreakDifferential AndAlso RosterSplits(S).RoleType = RosterSplits(S + 1).RoleType Then
                                    S += 1
                                Else
                                    Exit Do
                                End If
                            Loop

                            If BS <> "" Then
                                BS = BS & "*"
                            End If

                            ' The printed start comes from the group's first split, saved in
                            ' SpanStart, and the end comes from the group's last split at index S.
                            StartTimeShow = (SpanStart - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)
                            EndTimeShow = (RosterSplits(S).Span.EndTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)

                            'the last split uses the end type of the day
                            If S = RosterSplits.Count - 1 Then
                                ' After a merge, this test is true when the group ends with the
                                ' day's last split.
                                Select Case EndTimeType
                                    Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                        EndTimeShow = "9999"
                                    Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                        EndTimeShow = ""
                                End Select
                            End If

                            ' The end type is read from the group's last split. Because S is that
                            ' last index, the S = 0 tests pass only when the day's first group is
                            ' a single split.
                            EndSource = RosterSplits(S).EndShiftType
                            Select Case EndSource
                                Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                    EndTimeShow = "9999"
                                Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                    EndTimeShow = ""
                                Case modEnums.enmSplitEnds.FROM_OPEN
                                    StartTimeShow = "X"
                                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                    If S = 0 Then
                                        StartTimeShow = "X"
                                    End If
                                    If S = RosterSplits.Count - 1 Then
                                        EndTimeShow = "9999"
                                    End If
                                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                    If S = 0 Then
                                        StartTimeShow = "X"
                                    End If
                                    EndTimeShow = ""
                                Case modEnums.enmSplitEnds.FIRST_PATIENT
                                    If S = 0 Then
                                        StartTimeShow = "&&"
                                    End If
                                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                    If S = 0 Then
                                        StartTimeShow = "&&"
                                    End If
                                    If S = RosterSplits.Count - 1 Then
                                        EndTimeShow = "9999"
                                    End If
                                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                    If S = 0 Then
                                        StartTimeShow = "&&"
                                    End If
                                    EndTimeShow = ""
                            End Select

                            ' The role type comes from the group's last split; merging ensures
                            ' every split in the group has the same role.
                            BS = BS & StartTimeShow & "-" & EndTimeShow & If(RosterSplits(S).RoleType = "", "", " " & RosterSplits(S).RoleType)
                            ' This steps past the group's last split, so the next pass begins a
                            ' new group.
                            S += 1
                        Loop
                    End If
                End If
            End If
            '------
            Return BS
        End Function

    End Class
End Class
End Namespace
