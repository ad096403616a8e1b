Namespace WelroDex.Resources
''' <summary>
''' Labels and formats of the printed roster by day (_comodMain.PrintRosterByDay and the staff rows
''' it adds), read through Imports WelroDex.Resources.
''' </summary>
Public Module PrintLabels

    Public Const LABEL_EMPTY As String = ""
    Public Const LABEL_SPACE As String = " "
    Public Const LABEL_LEFT_BRACKET As String = " ("
    Public Const LABEL_ROSTER_FOR As String = "Roster for "
    Public Const LABEL_TO As String = " to "
    Public Const DATE_FORMAT_TITLE As String = "ddd d MMM yyyy"
    Public Const DATE_FORMAT_LOCH As String = "d-MMM"
    Public Const LABEL_STAFF_MEMBER As String = "Staff Member"
    Public Const LABEL_COVERED As String = "Covered"
    Public Const LABEL_TOTAL As String = "Total"
    Public Const LABEL_WAGE As String = "Wage"
    Public Const LABEL_TOTAL_COVERED As String = "Total Covered"
    Public Const LABEL_DOLLAR_SYMBOL As String = "$"
    Public Const LABEL_WAGE_TOTAL As String = LABEL_DOLLAR_SYMBOL
    Public Const FORMAT_DISPLAY_DECIMAL2 As String = "0.00"
    Public Const LABEL_HOURS_POST As String = "h"
    ''' <summary>The text of an hours total of nought (a Single 0 written as text).</summary>
    Public Const LABEL_ZERO_HOURS As String = "0"
    Public Const LABEL_NO_REQUIREMENT As String = "-"

End Module
End Namespace
