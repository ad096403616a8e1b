' Collects report entries into a two-level structure of site groups, each holding allocations
' keyed by split code, and then sums them per column. AddEntry finds or creates the matching group
' and allocation and passes the values to ForwardAllocate. TotalMinutes and GetTotalWage then walk
' every allocation in every group to produce column totals.
Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits frmRGBaseReport

    Partial Private Class ReallocationContext
        ''' <summary>
        ''' Site groups in the order they were first added; AddEntry keeps at most one group per
        ''' site name.
        ''' </summary>
        Public Groups As New List(Of EntryGroup)

        ''' <summary>
        ''' Adds GetHours(ColIndex) from every allocation in every group; with no groups or no
        ''' allocations the loops do not run and the result is 0.
        ''' </summary>
        Public Function TotalMinutes(ByVal ColIndex As Integer) As Integer
            Dim R As Integer
            Dim C As Integer
            Dim TotalGroups As Integer
            Dim TotalAllocations As Integer
            TotalMinutes = 0
            TotalGroups = Groups.Count - 1
            For R = 0 To TotalGroups
                TotalAllocations = Groups(R).Allocations.Count - 1
                For C = 0 To TotalAllocations
                    TotalMinutes = TotalMinutes + Groups(R).Allocations(C).GetHours(ColIndex)
                Next
            Next
        End Function

        ''' <summary>
        ''' Same walk as TotalMinutes but adds GetAmount(ColIndex) into a Single; an empty Groups
        ''' list gives 0.
        ''' </summary>
        Public Function GetTotalWage(ByVal ColIndex As Integer) As Single
            Dim R As Integer
            Dim C As Integer
            Dim TotalGroups As Integer
            Dim TotalAllocations As Integer
            GetTotalWage = 0
            TotalGroups = Groups.Count - 1
            For R = 0 To TotalGroups
                TotalAllocations = Groups(R).Allocations.Count - 1
                For C = 0 To TotalAllocations
                    GetTotalWage = GetTotalWage + Groups(R).Allocations(C).GetAmount(ColIndex)
                Next
            Next
        End Function

        ''' <summary>
        ''' Adding ("A","X"), then ("A","Y"), then ("B","X") gives group A with allocations X and Y,
        ''' and group B with X.
        ''' </summary>
        Public Sub AddEntry(ByVal Site As String, ByVal SplitCode As String, ByVal WageHourlyRate As Integer, ByVal ColIndex As Integer, ByVal Hours As Single)
            Dim gclr As EntryGroup
            Dim gcls As EntryGroup.EmployeeAllocation
            Dim R As Integer
            Dim C As Integer
            For R = 0 To Groups.Count - 1
                If Groups(R).GroupName = Site Then
                    For C = 0 To Groups(R).Allocations.Count - 1
                        If Groups(R).Allocations(C).EmployeeName = SplitCode Then
                            ForwardAllocate(Groups(R).Allocations(C), WageHourlyRate, ColIndex, Hours)
                            Exit Sub
                        End If
                    Next
                    ' The site exists but the split code does not, so a new allocation is filled
                    ' through ForwardAllocate before being appended to that group.
                    gcls = New EntryGroup.EmployeeAllocation
                    gcls.EmployeeName = SplitCode
                    ForwardAllocate(gcls, WageHourlyRate, ColIndex, Hours)
                    Groups(R).Allocations.Add(gcls)
                    Exit Sub
                End If
            Next
            ' No group matched the site, so a new group is created with this entry as its first
            ' allocation.
            gclr = New EntryGroup
            gclr.GroupName = Site
            gcls = New EntryGroup.EmployeeAllocation
            gcls.EmployeeName = SplitCode
            ForwardAllocate(gcls, WageHourlyRate, ColIndex, Hours)
            gclr.Allocations.Add(gcls)
            Groups.Add(gclr)
        End Sub

    End Class

End Class
End Namespace
