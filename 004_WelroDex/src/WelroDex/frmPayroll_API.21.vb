' Holds the helper types a payroll form uses to sort shift entries and to build timesheet grid
' totals. ShiftSorter orders its entries by the server of each entry's primary site.
' TimesheetData2 groups values by employee, then item code, then column index; RecordShift is how
' values go in, and TotalMinutes and TotalPay read one column back across every employee and item.
Imports System.ServiceModel
Imports WelroDex.frmBaseMDI
Imports System.Globalization
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits Form

    Partial Private Class ShiftSorter

        Public Class ShiftEntry
            Public PrimarySite As clGarviDexSettings.clSite
            Public SecondarySite As clGarviDexSettings.clSite
            Public ShiftDate As Date
            Public IsApproved As Boolean
            Public SortKey As Integer = -1
        End Class

        Public Sub SortRows()
            ' Sorts the entry list in place, ascending by the primary site's Server value;
            ' List.Sort is not stable, so entries sharing a server may end up in any relative
            ' order.
            Me.Entries.Sort(New ServerComparer())
        End Sub
        Private Class ServerComparer
            Implements IComparer(Of ShiftEntry)
            Public Function Compare(ByVal Emp1 As ShiftEntry, ByVal Emp2 As ShiftEntry) As Integer Implements System.Collections.Generic.IComparer(Of ShiftEntry).Compare
                ' Only PrimarySite decides the order; SecondarySite, ShiftDate and IsApproved play
                ' no part in it.
                Return Emp1.PrimarySite.Server.CompareTo(Emp2.PrimarySite.Server)
            End Function
        End Class
    End Class

#Region "Smart Grid"
    Private Class TimesheetData2
        ''' <summary>
        ''' Each element is one employee, matched by Name, holding that employee's shifts.
        ''' </summary>
        Public Days As List(Of Employee2)

        Sub New()
            Me.Days = New List(Of Employee2)
        End Sub

        ''' <summary>
        ''' Sums one column over every shift of every employee; a shift with too few segments adds 0
        ''' through GetMinutes.
        ''' </summary>
        Public Function TotalMinutes(ByVal ColIndex As Integer) As Integer
            TotalMinutes = 0
            For j = 0 To Me.Days.Count - 1
                For i = 0 To Me.Days(j).Shifts.Count - 1
                    TotalMinutes += Me.Days(j).Shifts(i).GetMinutes(ColIndex)
                Next i
            Next j
        End Function

        ''' <summary>
        ''' Same walk as TotalMinutes, but over amounts.
        ''' </summary>
        Public Function TotalPay(ByVal ColIndex As Integer) As Single
            TotalPay = 0
            For j = 0 To Me.Days.Count - 1
                For i = 0 To Me.Days(j).Shifts.Count - 1
                    TotalPay += Me.Days(j).Shifts(i).GetAmount(ColIndex)
                Next i
            Next j
        End Function

        ''' <summary>
        ''' Finds the employee by an exact, case-sensitive name match, then the shift by item code;
        ''' repeating a name, code and column adds to the existing segment rather than creating
        ''' another row.
        ''' </summary>
        Public Sub RecordShift(ByVal EmpName As String, ByVal ItemCode As String, ByVal ColIndex As Integer, ByVal Minutes As Integer, ByVal Value As Single)
            Dim Employee As Employee2
            Dim Shift As Employee2.Shift2
            Dim i, j As Integer

            For j = 0 To Me.Days.Count - 1
                If Me.Days(j).Name = EmpName Then
                    For i = 0 To Me.Days(j).Shifts.Count - 1
                        If Me.Days(j).Shifts(i).ItemCode = ItemCode Then
                            Me.Days(j).Shifts(i).AddSegment(ColIndex, Minutes, Value)
                            Exit Sub
                        End If
                    Next i

                    ' The employee has no shift with this item code yet, so a new one is appended
                    ' after the existing shifts.
                    Shift = New Employee2.Shift2
                    Shift.ItemCode = ItemCode
                    Shift.AddSegment(ColIndex, Minutes, Value)
                    Me.Days(j).Shifts.Add(Shift)
                    Exit Sub
                End If
            Next j

            ' Name not found, so a new employee with this single shift goes to the end, keeping
            ' rows in first-seen order.
            Employee = New Employee2
            Employee.Name = EmpName
            Shift = New Employee2.Shift2
            Shift.ItemCode = ItemCode
            Shift.AddSegment(ColIndex, Minutes, Value)
            Employee.Shifts.Add(Shift)
            Me.Days.Add(Employee)
        End Sub

        Public Class Employee2
            Public Name As String
            Public Shifts As New List(Of Shift2)

            Public Class Shift2
                Public ItemCode As String
                Public Segments As New List(Of Segment)

                Public Class Segment
                    Public Minutes As Integer = 0
                    Public Amount As Single = 0
                End Class

                Public Sub AddSegment(ByVal ColIndex As Integer, ByVal Minutes As Integer, ByVal Value As Single)
                    Dim NewSegment As Segment

                    ' Segments is indexed by column. Example: with 1 segment and ColIndex 3, the
                    ' loop adds empty segments at indexes 1 and 2, then the new segment lands at
                    ' index 3.
                    If ColIndex >= Me.Segments.Count Then
                        While Me.Segments.Count < ColIndex
                            Me.Segments.Add(New Segment)
                        End While
                        NewSegment = New Segment
                        NewSegment.Minutes = Minutes
                        NewSegment.Amount = Value
                        Me.Segments.Add(NewSegment)
                    Else
                        ' The column already exists, possibly as an empty padding segment, so
                        ' values accumulate.
                        Me.Segments(ColIndex).Minutes += Minutes
                        Me.Segments(ColIndex).Amount += Value
                    End If
                End Sub

                Public Function GetMinutes(ByVal ColIndex As Integer) As Integer
                    ' Columns past the end read as zero, so callers summing a column need no
                    ' bounds check.
                    If ColIndex < Me.Segments.Count Then
                        Return Me.Segments(ColIndex).Minutes
                    Else
                        Return 0
                    End If
                End Function

                Public Function GetAmount(ByVal ColIndex As Integer) As Single
                    If ColIndex < Me.Segments.Count Then
                        Return Me.Segments(ColIndex).Amount
                    Else
                        Return 0
                    End If
                End Function

            End Class
        End Class

    End Class

#End Region

    Partial Protected Class PayRateDifferences
        Public FirstName As String
        Public Surname As String
        Public BaseHourlyRate As Single
        Public XeroBaseHourlyRate As Single
    End Class

End Class
End Namespace
