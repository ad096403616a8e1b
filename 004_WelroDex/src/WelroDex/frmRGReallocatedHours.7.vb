' Accumulates hours and amounts per employee, keyed by job code index, with employees collected
' under named groups. Each employee keeps a list of entries whose position is the job code index.
' Writes extend the list as needed. Reads past its end give zero rather than failing.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits frmRGBaseReport


    Partial Private Class ReallocationContext
        Public Class EntryGroup
            Public GroupName As String
            Public Allocations As New List(Of EmployeeAllocation)

            Public Class EmployeeAllocation
                Public EmployeeName As String
                Public Entries As New List(Of AllocationEntry)

                ''' <summary>
                ''' Adds to an existing slot, or grows the list so the new entry lands exactly at
                ''' JobCodeIndex. For example, with 1 entry and index 3, slots 1 and 2 are added
                ''' empty and slot 3 gets the values, leaving 4 entries.
                ''' </summary>
                Public Sub AddAllocation(ByVal JobCodeIndex As Integer, ByVal HoursToAdd As Integer, ByVal AmountToAdd As Single)
                    If JobCodeIndex < Entries.Count Then
                        Entries(JobCodeIndex).Hours += HoursToAdd
                        Entries(JobCodeIndex).Amount += AmountToAdd
                    Else
                        ' Padding keeps list position equal to job code index, so later lookups by
                        ' index hit the right entry.
                        Do While Entries.Count < JobCodeIndex
                            Entries.Add(New AllocationEntry)
                        Loop
                        Dim entry As New AllocationEntry
                        entry.Hours = HoursToAdd
                        entry.Amount = AmountToAdd
                        Entries.Add(entry)
                    End If
                End Sub

                ''' <summary>
                ''' An index past the end reads as zero without growing the list, so unrecorded job
                ''' codes count as no hours.
                ''' </summary>
                Public Function GetHours(ByVal JobCodeIndex As Integer) As Integer
                    If JobCodeIndex < Entries.Count Then
                        Return Entries(JobCodeIndex).Hours
                    Else
                        Return 0
                    End If
                End Function

                Public Function GetAmount(ByVal JobCodeIndex As Integer) As Single
                    If JobCodeIndex < Entries.Count Then
                        Return Entries(JobCodeIndex).Amount
                    Else
                        Return 0
                    End If
                End Function

                ''' <summary>
                ''' Padding entries keep the default zero hours and amount until a later add writes
                ''' to them.
                ''' </summary>
                Public Class AllocationEntry
                    Public Hours As Integer
                    Public Amount As Single
                End Class

            End Class

        End Class

    End Class
End Class
End Namespace
