' Summarises one roster day's splits for display and lookup. It builds a time-range label from
' either the paid or the rostered splits, tests whether the rostered splits cover a given
' interval, and picks out the first department, the first and last SMS-flagged splits and the
' first non-blank role type. Every member only reads the split lists; the label also reads
' EndTimeType to decide how each end is written. The label's two branches differ only in which
' list they read, so a change to one usually needs the same change in the other.
Namespace WelroDex

    Partial Public Class clHoursRoster

        Partial Public Class clDay


            ''' <summary>
            ''' Gives " - " when the chosen list is Nothing, empty, or runs from a start back to the
            ''' same end time. Otherwise it joins the first split's start and the last split's end,
            ''' replacing one or both ends with a marker according to EndTimeType. An EndTimeType
            ''' value not listed in either Select Case leaves only the start time, with no
            ''' separator.
            ''' </summary>
            Public Function GetTimeDetail(ByVal ForPaidTimes As Boolean) As String

                Dim EndString As String = " - "

                If ForPaidTimes = True Then
                    If PaidSplits Is Nothing Then Return EndString
                    If PaidSplits.Count = 0 Then Return EndString
                    ' For example, a first split starting at 9:00 and a last split ending at 9:00
                    ' yields " - ", however many splits lie between.
                    If PaidSplits(0).Span.StartTime = PaidSplits(PaidSplits.Count - 1).Span.EndTime Then Return EndString

                    EndString = PaidSplits(0).Span.StartTime.ToString(True, True)

                    Dim EndType As enmSplitEnds = Me.EndTimeType

                    Select Case EndType

                        Case enmSplitEnds.NORMAL
                            EndString = EndString & " - " & PaidSplits(PaidSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FIRST_PATIENT
                            ' The first-patient and from-open cases discard the start time built
                            ' above and put their marker in its place.
                            EndString = "FP> - " & PaidSplits(PaidSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                            EndString = "FP> - <UC>"

                        Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            EndString = "FP> - REQ"

                        Case enmSplitEnds.FROM_OPEN
                            EndString = "^ - " & PaidSplits(PaidSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                            EndString = "^ - <UC>"

                        Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            EndString = "^ - REQ"

                        Case enmSplitEnds.UNTIL_CLOSE
                            EndString = EndString & " - " & "<UC>"

                        Case enmSplitEnds.UNTIL_REQUIRED
                            EndString = EndString & " - " & "REQ"

                    End Select

                Else


                    ' Same rules as the paid branch, applied to RosterSplits.
                    If RosterSplits Is Nothing Then Return EndString
                    If RosterSplits.Count = 0 Then Return EndString
                    If RosterSplits(0).Span.StartTime = RosterSplits(RosterSplits.Count - 1).Span.EndTime Then Return EndString

                    EndString = RosterSplits(0).Span.StartTime.ToString(True, True)

                    Dim EndType As enmSplitEnds = Me.EndTimeType

                    Select Case EndType

                        Case enmSplitEnds.NORMAL
                            EndString = EndString & " - " & RosterSplits(RosterSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FIRST_PATIENT
                            EndString = "FP> - " & RosterSplits(RosterSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                            EndString = "FP> - <UC>"

                        Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            EndString = "FP> - REQ"

                        Case enmSplitEnds.FROM_OPEN
                            EndString = "^ - " & RosterSplits(RosterSplits.Count - 1).Span.EndTime.ToString(True, True)

                        Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                            EndString = "^ - <UC>"

                        Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            EndString = "^ - REQ"

                        Case enmSplitEnds.UNTIL_CLOSE
                            EndString = EndString & " - " & "<UC>"

                        Case enmSplitEnds.UNTIL_REQUIRED
                            EndString = EndString & " - " & "REQ"

                    End Select

                End If

                Return EndString

            End Function


            ''' <summary>
            ''' Adds up each rostered split's overlap with the queried interval and compares the
            ''' total with EndTime - StartTime. For example, if that difference is 180 and splits
            ''' overlap by 90 and 90, the total is 180 and the result is True. outRole and
            ''' outDepartment come from the last overlapping split and are left unchanged when no
            ''' split overlaps.
            ''' </summary>
            Public Function IsRosteredBetween(ByVal StartTime As clTime, ByVal EndTime As clTime, ByRef outRole As String, ByRef outDepartment As String) As Boolean

                If RosterSplits Is Nothing Then Return False

                Dim WorkMinutes As Integer = 0
                Dim I As Integer

                For I = 0 To RosterSplits.Count - 1
                    Dim Minutes As Integer = RosterSplits(I).Span.OverlapMinutes(New clPeriod(StartTime, EndTime))
                    WorkMinutes = WorkMinutes + Minutes
                    If Minutes > 0 Then
                        outRole = RosterSplits(I).RoleType
                        outDepartment = RosterSplits(I).Department
                    End If
                Next I

                ' The out values may already be set even when this returns False, after a partial
                ' overlap.
                Return (WorkMinutes >= EndTime - StartTime)

            End Function


            ''' <summary>
            ''' Returns "" for an empty list but expects RosterSplits to be non-Nothing.
            ''' </summary>
            Public ReadOnly Property FirstSplitDept() As String
                Get

                    If RosterSplits.Count > 0 Then
                        Return RosterSplits(0).Department
                    Else
                        Return ""
                    End If

                End Get
            End Property


            ''' <summary>
            ''' Scans forward to the first split flagged SendOnSMS and returns its span, or Nothing
            ''' when no split is flagged or the list is empty.
            ''' </summary>
            Public ReadOnly Property FirstSMSSplit() As clPeriod
                Get

                    Dim I As Integer
                    Dim LastSplit As Integer

                    LastSplit = RosterSplits.Count - 1

                    I = 0

                    Do While I <= LastSplit
                        If RosterSplits(I).SendOnSMS = True Then Exit Do
                        I = I + 1
                    Loop

                    If I <= LastSplit Then
                        Return RosterSplits(I).Span
                    End If

                    Return Nothing

                End Get
            End Property

            ''' <summary>
            ''' Scans backward for the last flagged split. With flags False, True, False, True,
            ''' FirstSMSSplit returns split 1 and this returns split 3, giving the outer bounds of
            ''' the SMS-flagged splits.
            ''' </summary>
            Public ReadOnly Property LastSMSSplit() As clPeriod
                Get

                    Dim I As Integer = RosterSplits.Count - 1

                    Do While I >= 0
                        If RosterSplits(I).SendOnSMS = True Then
                            Return RosterSplits(I).Span
                        End If
                        I = I - 1
                    Loop

                    Return Nothing

                End Get
            End Property


            ''' <summary>
            ''' Unlike the other accessors, this tolerates a Nothing list, returning "" just as for
            ''' an empty list. A RoleType of Nothing compares equal to "" in Visual Basic, so it is
            ''' skipped too.
            ''' </summary>
            Public ReadOnly Property AllowanceName() As String
                Get
                    ' Return the role type for the first split that has a non-blank role type.

                    If RosterSplits IsNot Nothing Then
                        Dim I As Integer
                        Dim LastSplit As Integer = RosterSplits.Count - 1

                        For I = 0 To LastSplit
                            If RosterSplits(I).RoleType <> "" Then
                                Return RosterSplits(I).RoleType
                            End If
                        Next I
                    End If

                    Return ""

                End Get
            End Property
        End Class

    End Class

End Namespace
