Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex
Partial Public Class clHoursRoster
    Partial Public Class clDay

        Public Function LongPrintedSplitCount(ByVal payUse As clGroups.clPayGroup, ByVal SplitBreakDifferential As Integer, Optional StaffIndex As Integer = -1, Optional gStaff As clStaff = Nothing) As Integer

            Dim SplitCount As Integer

            Dim X As Integer
            Dim RoleIndex As Integer

            If RosterSplits.Count = 0 Then
                Return 0
            End If

            SplitCount = 1

            For X = 0 To RosterSplits.Count - 1
                If RosterSplits(X).RoleType <> "" Then
                    If StaffIndex <> -1 Then
                        RoleIndex = payUse.IndexOfRole(RosterSplits(X).RoleType, gStaff(StaffIndex).PayGroup)
                        If RoleIndex <> -1 Then
                            If payUse.Roles(RoleIndex).NoRosterPrint = True Then
                                SplitCount -= 1
                                Continue For
                            End If
                        End If
                    End If
                End If

                If X > 0 Then
                    If RosterSplits(X).RoleType <> RosterSplits(X - 1).RoleType Then
                        SplitCount += 1
                    ElseIf RosterSplits(X).Department <> RosterSplits(X - 1).Department Then
                        SplitCount += 1
                    ElseIf RosterSplits(X).Span.StartTime - RosterSplits(X - 1).Span.EndTime > SplitBreakDifferential Then
                        SplitCount += 1
                    End If
                End If
            Next

            Return SplitCount
        End Function

        Public Function LongPrintedSplits(ByVal payUse As clGroups.clPayGroup, ByVal SplitBreakDifferential As Integer, Optional StaffIndex As Integer = -1, Optional gStaff As clStaff = Nothing) As clHoursRoster.clSplits

            Dim AllocatedSplits As New clHoursRoster.clSplits

            Dim X As Integer
            Dim RoleIndex As Integer = -1

            If RosterSplits.Count > 0 Then
                If StaffIndex <> -1 Then
                    RoleIndex = payUse.IndexOfRole(RosterSplits(0).RoleType, gStaff(StaffIndex).PayGroup)
                End If
                If RoleIndex = -1 OrElse payUse.Roles(RoleIndex).NoRosterPrint = False Then
                    With RosterSplits(0)
                        AllocatedSplits.Add(.Department, New clPeriod(.Span), .RoleType, .IsLastSplitForDay, .SendOnSMS, .EndShiftType)
                    End With
                End If
            End If

            For X = 1 To RosterSplits.Count - 1
                If StaffIndex <> -1 Then
                    RoleIndex = payUse.IndexOfRole(RosterSplits(X).RoleType, gStaff(StaffIndex).PayGroup)
                End If

                Dim S As clSplit = RosterSplits(X)
                If RosterSplits(X - 1).RoleType = S.RoleType AndAlso RosterSplits(X - 1).Department = S.Department AndAlso S.Span.StartTime - RosterSplits(X - 1).Span.EndTime <= SplitBreakDifferential Then
                    If RoleIndex <> -1 Then
                        If payUse.Roles(RoleIndex).NoRosterPrint = True Then
                            Continue For
                        End If
                    End If
                    Select Case RosterSplits(X).EndShiftType
                        Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FIRST_PATIENT
                            If AllocatedSplits.Count > 1 Then AllocatedSplits(AllocatedSplits.Count - 1).EndShiftType = S.EndShiftType
                        Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            AllocatedSplits(AllocatedSplits.Count - 1).EndShiftType = S.EndShiftType
                    End Select
                    AllocatedSplits(AllocatedSplits.Count - 1).Span.EndTime = New clTime(S.Span.EndTime)
                Else
                    If RoleIndex = -1 OrElse payUse.Roles(RoleIndex).NoRosterPrint = False Then
                        AllocatedSplits.Add(S.Department, New clPeriod(S.Span), S.RoleType, S.IsLastSplitForDay, S.SendOnSMS, S.EndShiftType)
                    End If
                End If
            Next

            Return AllocatedSplits
        End Function

        Public Function LongPrintedSplits(ByVal payUse As ObsaTo.Core.PayGroup, ByVal SplitBreakDifferential As Integer, Optional ByVal StaffPayGroup As String = "") As clHoursRoster.clSplits

            Dim AllocatedSplits As New clHoursRoster.clSplits

            Dim X As Integer
            Dim RoleIndex As Integer = -1

            If RosterSplits.Count > 0 Then
                If Not StaffPayGroup = "" Then
                    RoleIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(payUse, RosterSplits(0).RoleType, StaffPayGroup)
                End If
                If RoleIndex = -1 OrElse payUse.Roles(RoleIndex).NoRosterPrint = False Then
                    With RosterSplits(0)
                        AllocatedSplits.Add(.Department, New clPeriod(.Span), .RoleType, .IsLastSplitForDay, .SendOnSMS, .EndShiftType)
                    End With
                End If
            End If

            For X = 1 To RosterSplits.Count - 1
                If Not StaffPayGroup = "" Then
                    RoleIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(payUse, RosterSplits(X).RoleType, StaffPayGroup)
                End If

                Dim S As clSplit = RosterSplits(X)
                If RosterSplits(X - 1).RoleType = S.RoleType AndAlso RosterSplits(X - 1).Department = S.Department AndAlso S.Span.StartTime - RosterSplits(X - 1).Span.EndTime <= SplitBreakDifferential Then
                    If RoleIndex <> -1 Then
                        If payUse.Roles(RoleIndex).NoRosterPrint = True Then
                            Continue For
                        End If
                    End If
                    AllocatedSplits(AllocatedSplits.Count - 1).Span.EndTime = New clTime(S.Span.EndTime)
                    Select Case RosterSplits(X).EndShiftType
                        Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FIRST_PATIENT
                            If AllocatedSplits.Count > 1 Then AllocatedSplits(AllocatedSplits.Count - 1).EndShiftType = S.EndShiftType
                        Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            AllocatedSplits(AllocatedSplits.Count - 1).EndShiftType = S.EndShiftType
                    End Select
                Else
                    If RoleIndex = -1 OrElse payUse.Roles(RoleIndex).NoRosterPrint = False Then
                        AllocatedSplits.Add(S.Department, New clPeriod(S.Span), S.RoleType, S.IsLastSplitForDay, S.SendOnSMS, S.EndShiftType)
                    End If
                End If
            Next

            Return AllocatedSplits
        End Function

        Public Function LongPrintedSplits(ByVal ExcludeRolesFromPrinting As List(Of String), ByVal SplitBreakDifferential As Integer, ByVal PrintBreaks As Boolean) As clHoursRoster.clSplits
            Dim result As New clHoursRoster.clSplits

            If RosterSplits.Count > 0 Then
                If ExcludeRolesFromPrinting.Contains(RosterSplits(0).RoleType) = False Then
                    With RosterSplits(0)
                        result.Add(.Department, New clPeriod(.Span), .RoleType, .IsLastSplitForDay, .SendOnSMS, .EndShiftType)
                    End With
                End If
            End If

            Dim forceCheck As Boolean = If(RosterBreakMinutes < SplitBreakDifferential AndAlso RosterBreakMinutes > 0 AndAlso SplitBreakDifferential > 0, PrintBreaks, False)

            For sploop As Integer = 1 To RosterSplits.Count - 1
                Dim S As clSplit = RosterSplits(sploop)
                If RosterSplits(sploop - 1).RoleType <> S.RoleType OrElse RosterSplits(sploop - 1).Department <> S.Department OrElse (S.Span.StartTime - RosterSplits(sploop - 1).Span.EndTime) > SplitBreakDifferential OrElse forceCheck Then
                    If ExcludeRolesFromPrinting.Contains(S.RoleType) = False Then
                        result.Add(S.Department, New clPeriod(S.Span), S.RoleType, S.IsLastSplitForDay, S.SendOnSMS, S.EndShiftType)
                    End If
                Else
                    If ExcludeRolesFromPrinting.Contains(S.RoleType) = False Then
                        result(result.Count - 1).Span.EndTime = New clTime(S.Span.EndTime)
                        Select Case RosterSplits(sploop).EndShiftType
                            Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FIRST_PATIENT
                                If result.Count > 1 Then result(result.Count - 1).EndShiftType = S.EndShiftType
                            Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                result(result.Count - 1).EndShiftType = S.EndShiftType
                        End Select
                    End If
                End If
            Next

            Return result
        End Function
    End Class
End Class
End Namespace
