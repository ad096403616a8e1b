' Holds a staff member's daily roster and pay data and a staff list that records who appeared on
' the roster and who on the pay side. A day keeps two split lists, rostered and paid, and derives
' paid minutes and roster break totals from them. The split list builds and appends splits, and
' the staff list merges entries by StaffCode so each code appears once.
Namespace WelroDex

    Partial Public Class clHoursRoster

        Partial Public Class clDay

#Region "Properties"

            ''' <summary>
            ''' Splits as rostered; break totals come from the gaps between consecutive entries.
            ''' </summary>
            Public RosterSplits As clHoursRoster.clSplits
            ''' <summary>
            ''' Splits as paid; only these feed PaidMinutes.
            ''' </summary>
            Public PaidSplits As clHoursRoster.clSplits

            ''' <summary>
            ''' Adds up Span.Minutes of every paid split whose role is wanted. Passing Nothing
            ''' includes every role, and a split with a blank RoleType is always counted. With roles
            ''' {"A"}, splits A=60, B=30 and ""=15 give 75. Returns 0 when PaidSplits is Nothing.
            ''' </summary>
            Public ReadOnly Property PaidMinutes(ByVal RolesToInclude As List(Of String)) As Integer
                Get
                    Dim lngMinutes As Integer = 0
                    If PaidSplits IsNot Nothing Then
                        For idx As Integer = 0 To PaidSplits.Count - 1
                            If RolesToInclude Is Nothing OrElse PaidSplits(idx).RoleType = "" OrElse RolesToInclude.Contains(PaidSplits(idx).RoleType) Then
                                lngMinutes += PaidSplits(idx).Span.Minutes
                            End If
                        Next
                    End If
                    Return lngMinutes
                End Get
            End Property

            ''' <summary>
            ''' Adds up the gap from each split's end to the next split's start, so it relies on
            ''' RosterSplits being in time order. With zero or one split the loop bound is -2 or -1,
            ''' the loop never runs and the result is 0.
            ''' </summary>
            Public ReadOnly Property RosterBreakMinutes() As Integer
                Get
                    Dim lngTotRB As Integer 'The total of the Roster Breaks
                    Dim lngCounter As Integer 'Working var

                    If RosterSplits IsNot Nothing Then
                        'Loop through breaks
                        lngCounter = RosterSplits.Count - 2
                        For lngIDX1 As Integer = 0 To lngCounter
                            lngTotRB += RosterSplits(lngIDX1 + 1).Span.StartTime - RosterSplits(lngIDX1).Span.EndTime
                        Next
                    Else
                        Return 0
                    End If

                    'Return result
                    Return lngTotRB

                End Get
            End Property


#End Region


        End Class


        <Serializable()> _
        Public Class clSplits
            Inherits List(Of clHoursRoster.clSplit)

#Region "Properties"

            ''' <summary>
            ''' True for an empty list. Otherwise every RoleType must equal the first one, and a
            ''' blank RoleType counts as a role of its own.
            ''' </summary>
            Public ReadOnly Property AllSameRole() As Boolean
                Get
                    Dim strCandidate As String
                    'Test for no splits
                    If Me.Count = 0 Then Return True
                    strCandidate = Me(0).RoleType
                    For idx As Integer = 0 To Me.Count - 1
                        If Me(idx).RoleType <> strCandidate Then
                            Return False
                        End If
                    Next
                    Return True
                End Get

            End Property

#End Region

#Region "Methods"

            ''' <summary>
            ''' Builds a split from the arguments and appends it through the base List Add. The new
            ''' split is returned so the caller can keep changing it after it is stored.
            ''' </summary>
            Public Overloads Function Add(ByVal Department As String, ByVal Span As clPeriod, ByVal RoleType As String, ByVal IsLastSplitForDay As Boolean, ByVal SendOnSMS As Boolean, Optional ByVal EndShiftType As enmSplitEnds = enmSplitEnds.NORMAL) As clHoursRoster.clSplit
                Dim objSplit As New clHoursRoster.clSplit
                objSplit.Department = Department
                ' The split gets its own clPeriod built from the argument rather than holding the
                ' caller's instance.
                objSplit.Span = New clPeriod(Span)
                objSplit.RoleType = RoleType
                objSplit.IsLastSplitForDay = IsLastSplitForDay
                objSplit.SendOnSMS = SendOnSMS
                objSplit.EndShiftType = EndShiftType
                MyBase.Add(objSplit)
                Return objSplit
            End Function

#End Region


        End Class

        <Serializable()> _
        Public Class clSplit
#Region "Fields"

            Public Department As String

            Public Span As clPeriod

            Public RoleType As String 'Could be ""

            Public SendOnSMS As Boolean

            Public EndShiftType As enmSplitEnds

            Public IsLastSplitForDay As Boolean

#End Region

        End Class

        <Serializable()> _
        Public Class clDeptNotes
            Public Dept As String
            Public Notes As String
        End Class

    End Class

    <Serializable()> _
    Public Class clsInterpret
        Inherits List(Of clsInterpret.clsEntry)
#Region "Properties"

        ''' <summary>
        ''' Set by callers; nothing in this class reads it.
        ''' </summary>
        Public SoftwareVersion As String

#End Region

#Region "Methods"

        ''' <summary>
        ''' Scans the list for StaffCode. A match only gets WasRostered set, and its name and
        ''' WasDeleted stay as first recorded. Otherwise a new entry is appended. Each call costs a
        ''' linear search.
        ''' </summary>
        Public Sub AddRosteredIfNew(ByVal StaffCode As String, ByVal Surname As String, ByVal FirstName As String, ByVal WasDeleted As Boolean)
            Dim objNew As clsInterpret.clsEntry
            For idx As Integer = 0 To Count - 1
                If Me(idx).StaffCode = StaffCode Then
                    Me(idx).WasRostered = True
                    Exit Sub
                End If
            Next
            'If here, then doesn't exist
            objNew = New clsInterpret.clsEntry
            objNew.StaffCode = StaffCode
            objNew.Surname = Surname
            objNew.FirstName = FirstName
            objNew.WasDeleted = WasDeleted
            objNew.WasRostered = True
            Me.Add(objNew)
        End Sub

        ''' <summary>
        ''' Same merge as AddRosteredIfNew but sets WasPaid. An entry found by both methods ends
        ''' with both flags true.
        ''' </summary>
        Public Sub AddPaidIfNew(ByVal StaffCode As String, ByVal Surname As String, ByVal FirstName As String, ByVal WasDeleted As Boolean)
            Dim temp As clsInterpret.clsEntry
            For idx As Integer = 0 To Count - 1
                If Me(idx).StaffCode = StaffCode Then
                    Me(idx).WasPaid = True
                    Exit Sub
                End If
            Next
            'If here, then doesn't exist
            temp = New clsInterpret.clsEntry
            temp.StaffCode = StaffCode
            temp.Surname = Surname
            temp.FirstName = FirstName
            temp.WasDeleted = WasDeleted
            temp.WasPaid = True
            Me.Add(temp)
        End Sub

#End Region

#Region "Child classes"

        ''' <summary>
        ''' One staff member, keyed by StaffCode. The name and WasDeleted come from whichever Add
        ''' call created the entry.
        ''' </summary>
        <Serializable()> _
        Public Class clsEntry
#Region "Properties"
            Public WasDeleted As Boolean
            Public StaffCode As String
            Public Surname As String
            Public FirstName As String
            Public WasRostered As Boolean
            Public WasPaid As Boolean
#End Region

        End Class

#End Region

    End Class

End Namespace
