' Computes a roster day's rostered minutes and renders its splits as an HTML fragment for the
' internet roster. The minute totals walk RosterSplits and add each split's Span.Minutes,
' optionally filtered by role. Total and GetTotal both delegate to RosteredMinutes.
' GetCleanInternetRosterTimeString reads the same RosterSplits together with the day's EndTimeType
' and the site settings. It emits one div per split, or one per merged run of splits, and appends
' departments to the caller's list. None of these members change the splits, so they may be called
' in any order.
Namespace WelroDex
Partial Public Class clHoursRoster
    Partial Public Class clDay

        '      Vars
        ' ************************************************************************************************

        '      PROPERTIES
        ' ************************************************************************************************
        Public ReadOnly Property TotalRosteredMinutes() As Integer
            Get
                ' Starts at zero by default, so a day with no splits, or with a Nothing split
                ' list, reports 0 minutes.
                Dim ReturnValue As Integer

                If Not RosterSplits Is Nothing Then
                    For Q = 0 To RosterSplits.Count - 1
                        ' Every split counts whatever its role; RosteredMinutes is the
                        ' role-filtered version.
                        ReturnValue += RosterSplits(Q).Span.Minutes
                    Next
                End If

                Return ReturnValue
            End Get
        End Property
        ''' <summary>The day's rostered minutes in the given roles (roleless splits always count).</summary>
        Default Public ReadOnly Property Total(ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Return RosteredMinutes(RolesToInclude)
            End Get
        End Property

        ''' <summary>
        ''' Gives the same result as the default Total property, exposed as a method.
        ''' </summary>
        Public Function GetTotal(ByVal RolesToInclude As List(Of String)) As Integer
            Return RosteredMinutes(RolesToInclude)
        End Function

        Public ReadOnly Property RosteredMinutes(ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim ReturnValue As Integer = 0

                If Not RosterSplits Is Nothing Then
                    For W = 0 To RosterSplits.Count - 1
                        ' A Nothing role list counts every split, and a split with an empty
                        ' RoleType is always counted; otherwise the split's role must be in the
                        ' list. An empty but non-Nothing list therefore counts only roleless
                        ' splits. Example: splits of 60 minutes as A, 30 with no role and 45 as B,
                        ' with the list {A}, give 60 + 30 = 90.
                        If RolesToInclude Is Nothing OrElse RosterSplits(W).RoleType = "" OrElse RolesToInclude.Contains(RosterSplits(W).RoleType) Then
                            ReturnValue += RosterSplits(W).Span.Minutes
                        End If
                    Next
                End If

                Return ReturnValue
            End Get
        End Property

        '       FUNCTIONS
        ' ************************************************************************************************
        Public Function GetCleanInternetRosterTimeString(ByVal SiteGarviDex As clGarviDexSettings, ByVal ShowBreaks As Boolean, ByRef outDepts As List(Of String)) As String
            ' Builds the split HTML. With ShowBreaks, each split gets its own div; otherwise
            ' consecutive splits are merged first. Times are moved back by
            ' SubtractMinutesFromPrintedRoster before formatting, and OPN, 1ST, CLS or RDO may
            ' replace them. outDepts is only appended to, never cleared, and must be a list
            ' whenever Add is reached. With no splits the result is an empty string.
            Dim ReturnValue As String = ""
            Dim Start As String
            Dim Finish As String
            ' Dept carries the previous split's department between iterations; it starts empty, so
            ' the first split's department is always shown.
            Dim Dept As String = ""
            Dim StartTime As clTime
            Dim Z As Integer
            Dim X As Integer
            Dim StartTimespan As String
            Dim EndTimeSpan As String

            Dim LastSplit As Integer

            If Not RosterSplits Is Nothing AndAlso RosterSplits.Count > 0 Then
                If ShowBreaks Then
                    LastSplit = RosterSplits.Count - 1

                    For X = 0 To LastSplit
                        ' Each split's own start and end, shifted earlier by the site's
                        ' SubtractMinutesFromPrintedRoster before formatting.
                        Start = (RosterSplits(X).Span.StartTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)
                        Finish = (RosterSplits(X).Span.EndTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)

                        'REM SHIFT
                        If X = RosterSplits.Count - 1 Then
                            ' Only on the day's last split can the day-level EndTimeType replace
                            ' the finish with CLS or RDO.
                            If EndTimeType = enmSplitEnds.UNTIL_CLOSE Then
                                Finish = "CLS"
                            ElseIf EndTimeType = enmSplitEnds.UNTIL_REQUIRED Then
                                Finish = "RDO"
                            End If
                        End If

                        'REM OPEN
                        Select Case RosterSplits(X).EndShiftType
                            ' The split's own EndShiftType is applied after the day-level check,
                            ' so it wins when both set the finish. UNTIL_CLOSE, UNTIL_REQUIRED and
                            ' FROM_OPEN apply to whichever split carries them. The other cases set
                            ' OPN or 1ST only on the first split and CLS only on the last, while
                            ' their RDO applies on any split.
                            Case enmSplitEnds.UNTIL_CLOSE
                                Finish = "CLS"
                            Case enmSplitEnds.UNTIL_REQUIRED
                                Finish = "RDO"
                            Case enmSplitEnds.FROM_OPEN
                                Start = "OPN"
                            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                If X = 0 Then
                                    Start = "OPN"
                                End If
                                If X = RosterSplits.Count - 1 Then
                                    Finish = "CLS"
                                End If
                            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                If X = 0 Then
                                    Start = "OPN"
                                End If
                                Finish = "RDO"
                            Case enmSplitEnds.FIRST_PATIENT
                                If X = 0 Then
                                    Start = "1ST"
                                End If
                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                If X = 0 Then
                                    Start = "1ST"
                                End If
                                If X = RosterSplits.Count - 1 Then
                                    Finish = "CLS"
                                End If
                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                If X = 0 Then
                                    Start = "1ST"
                                End If
                                Finish = "RDO"
                        End Select

                        'REM Dept
                        If Dept = RosterSplits(X).Department Then
                            ' Dept still holds the previous split's department, so a repeat is
                            ' blanked and the label appears only when the department changes. For
                            ' example, Ward, Ward, Clinic shows labels on the first and third
                            ' splits only.
                            Dept = ""
                        Else
                            Dept = RosterSplits(X).Department
                        End If

                        If SiteGarviDex.CombinedIRoster Then
                            ' Combined layout: the department, with REM removed, becomes a CSS
                            ' class wrapping the label when one is shown. Nothing is written for
                            ' an empty department.
                            ReturnValue &= "<div class='split'>" & If(RosterSplits(X).Department = "", "", "<span class='" & RosterSplits(X).Department.Replace("REM", "") & "'>" & If(Dept = "", "", "<Span Class=Department> ") & Dept & "</span>" & If(Dept = "", "", "</Span><br/>"))
                            ReturnValue &= "<span class='times'>" & Start & "-" & Finish & "</span><br/>"
                            ' A non-empty RoleType is shown with a trailing asterisk and is also
                            ' used, minus REM, as a CSS class alongside roleName.
                            ReturnValue &= If(RosterSplits(X).RoleType = "", "", "<span class='" & RosterSplits(X).RoleType.Replace("REM", "") & " roleName'>" & RosterSplits(X).RoleType & "*</span> &nbsp; ") & "</div>"
                            ' On this path departments are reported only in the combined layout,
                            ' one entry per split, duplicates included.
                            outDepts.Add(RosterSplits(X).Department)
                        Else
                            ReturnValue &= "<div class='split'>"
                            ReturnValue &= "<span class='times'>" & Start & "-" & Finish & "</span> "
                            ReturnValue &= If(RosterSplits(X).RoleType = "", "", "<span class='" & RosterSplits(X).RoleType.Replace("REM", "") & " roleName'>" & RosterSplits(X).RoleType & "*</span> &nbsp; ") & "</div>"
                        End If

                        ' Resets to the current department so the next split compares against it,
                        ' undoing any blanking above.
                        Dept = RosterSplits(X).Department
                    Next
                Else
                    Z = 0
                    ' Merged mode: each outer pass starts a group at Z and reports that first
                    ' split's department.
                    Do While Z < RosterSplits.Count
                        StartTime = RosterSplits(Z).Span.StartTime
                        outDepts.Add(RosterSplits(Z).Department)

                        Do While Z < RosterSplits.Count - 1
                            ' The group extends while the next split's start minus the current
                            ' split's end is not above SplitBreakDifferential and the RoleType
                            ' stays the same. With a differential of 15, a difference of 10
                            ' merges, while 20 or a role change starts a new group. Z finishes on
                            ' the group's last split.
                            If RosterSplits(Z + 1).Span.StartTime - RosterSplits(Z).Span.EndTime > SiteGarviDex.SplitBreakDifferential OrElse
                                Not RosterSplits(Z).RoleType = RosterSplits(Z + 1).RoleType Then
                                Exit Do
                            Else
                                Z += 1
                            End If
                        Loop

                        ' The group spans from its first split's start to its last split's end,
                        ' both shifted by SubtractMinutesFromPrintedRoster.
                        StartTimespan = (StartTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)
                        EndTimeSpan = (RosterSplits(Z).Span.EndTime - SiteGarviDex.SubtractMinutesFromPrintedRoster).ToString(True, False)

                        'REM SHIFT
                        If Z = RosterSplits.Count - 1 Then
                            ' As on the other path, the day's EndTimeType only applies when the
                            ' group ends on the day's last split.
                            If EndTimeType = enmSplitEnds.UNTIL_CLOSE Then
                                EndTimeSpan = "CLS"
                            ElseIf EndTimeType = enmSplitEnds.UNTIL_REQUIRED Then
                                EndTimeSpan = "RDO"
                            End If
                        End If

                        'REM OPEN
                        Select Case RosterSplits(Z).EndShiftType
                            ' Labels come from the group's last split. The first- and last-split
                            ' checks test Z, which is that last split's index.
                            Case enmSplitEnds.UNTIL_CLOSE
                                EndTimeSpan = "CLS"
                            Case enmSplitEnds.UNTIL_REQUIRED
                                EndTimeSpan = "RDO"
                            Case enmSplitEnds.FROM_OPEN
                                StartTimespan = "OPN"
                            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                If Z = 0 Then
                                    StartTimespan = "OPN"
                                End If
                                If Z = RosterSplits.Count - 1 Then
                                    EndTimeSpan = "CLS"
                                End If
                            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                If Z = 0 Then
                                    StartTimespan = "OPN"
                                End If
                                EndTimeSpan = "RDO"
                            Case enmSplitEnds.FIRST_PATIENT
                                If Z = 0 Then
                                    StartTimespan = "1ST"
                                End If
                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                If Z = 0 Then
                                    StartTimespan = "1ST"
                                End If
                                If Z = RosterSplits.Count - 1 Then
                                    EndTimeSpan = "CLS"
                                End If
                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                If Z = 0 Then
                                    StartTimespan = "1ST"
                                End If
                                EndTimeSpan = "RDO"
                        End Select

                        'REM Dept
                        If Dept <> RosterSplits(Z).Department Then
                            ' Same department blanking as the ShowBreaks path, applied once per
                            ' group.
                            Dept = RosterSplits(Z).Department
                        Else
                            Dept = ""
                        End If

                        If SiteGarviDex.CombinedIRoster Then
                            ' outDepts was already filled at the group start whatever the layout,
                            ' so nothing is added here, unlike the ShowBreaks path.
                            ReturnValue &= "<div class='split'>" & If(RosterSplits(Z).Department <> "", "<span class='" & RosterSplits(Z).Department.Replace("REM", "") & "'>" & If(Dept = "", "", "<Span Class=Department> ") & Dept & "</span>" & If(Dept = "", "", "</Span><br/>"), "")
                            ReturnValue &= "<span class='times'>" & StartTimespan & "-" & EndTimeSpan & "</span><br/>"
                            ReturnValue &= If(RosterSplits(Z).RoleType = "", "", "<span class='" & RosterSplits(Z).RoleType.Replace("REM", "") & " roleName'>" & RosterSplits(Z).RoleType & "*</span> &nbsp; ") & "</div>"
                        Else
                            ReturnValue &= "<div class='split'>"
                            ReturnValue &= "<span class='times'>" & StartTimespan & "-" & EndTimeSpan & "</span> "
                            ReturnValue &= If(RosterSplits(Z).RoleType = "", "", "<span class='" & RosterSplits(Z).RoleType.Replace("REM", "") & " roleName'>" & RosterSplits(Z).RoleType & "*</span> &nbsp; ") & "</div>"
                        End If

                        ' Keeps the group's last department for the next group's comparison.
                        Dept = RosterSplits(Z).Department

                        ' Moves past the group's last split so the next pass starts a new group.
                        Z += 1
                    Loop
                End If
            End If

            Return ReturnValue
        End Function

    End Class

End Class
End Namespace
