Imports WelroDex

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>Orders availability entries by start date, oldest first.</summary>
    Friend Function CompareStartDateAscending(ByVal x As clAvailability.Entry, ByVal y As clAvailability.Entry) As Integer
        Return Date.Compare(x.StartDate, y.StartDate)
    End Function

    ''' <summary>Orders availability entries by start date, newest first.</summary>
    Friend Function CompareStartDateDescending(ByVal x As clAvailability.Entry, ByVal y As clAvailability.Entry) As Integer
        Return Date.Compare(y.StartDate, x.StartDate)
    End Function

    Friend Function FindStaffMember(ByVal staff As clStaff, ByVal staffCode As String) As Integer
        Return FindStaffIndex(staff, staffCode, True)
    End Function

End Module

''' <summary>Number formats of the roster summary grids.</summary>
Friend Module General
    ''' <summary>Hours and amounts in the grid cells, to two decimal places.</summary>
    Public Const Number_Format As String = "0.00"
End Module

''' <summary>Formats of the fortnight summary report.</summary>
Friend NotInheritable Class clBrariVik2Calculations
    ''' <summary>The week's start date in the section title.</summary>
    Public Const cnFortnightSummaryDateFormat As String = "dd/MM/yyyy"
End Class
End Namespace
