Namespace WelroDex

''' <summary>
''' Column headings shared by the report forms' tables (frmRGBOOTReport).
''' </summary>
Public NotInheritable Class colRGBaseHeadings
    Public Const STAFF As String = "Staff"
    Public Const STAFFCODE As String = "Staff Code"
    Public Const SITE As String = "Site"
    Public Const PAYGROUP As String = "Pay Group"
    Public Const LOADINGPC As String = "Loading %"
    Public Const LOADINGTOTAL As String = "Loading Total"
    Public Const OPENINGPAY As String = "Opening Pay"
    Public Const CLOSINGPAY As String = "Closing Pay"
    Public Const BASEHOURLYRATE As String = "Base Hourly Rate"
    Public Const TOTALHOURS As String = "Total Hours"
    Public Const TOTALPAY As String = "Total Pay"
End Class

''' <summary>
''' Column headings of the better-off-overall-test report (frmRGBOOTReport).
''' </summary>
Public NotInheritable Class colRGOOT
    Public Const REPORTDATE As String = "Report Date"
End Class

''' <summary>
''' The name of the grid style every report style is based on.
''' </summary>
Public NotInheritable Class clGridComponents
    Public Const NormalStyleName As String = "Normal"
End Class

''' <summary>
''' Style names, colours, column names and formats of the report grids laid out as a spreadsheet
''' (frmRGTimeSheetHoursByDate).
''' </summary>
Public NotInheritable Class clReportGridActions
    Public Const HeaderStyle As String = "RGHeader"
    Public Const FlatBorderStyle As String = "RGFlatBorder"
    Public Const GreenBLStyle As String = "RGGreenBL"
    Public Const GreenBLStyleSameAsUnchanged As String = "RGGreenBLUnchanged"
    Public Const GreyBLStyle As String = "RGGreyBL"
    Public Const GreyIBStyle As String = "RGGreyIB"
    Public Const UnchangedStyle As String = "RGUnchanged"
    Public Const NormalStyle As String = "RGNormal"
    Public Const RedStyle As String = "RGRed"
    ' Prefix of the style of each department's header row; the department name follows.
    Public Const DeptHeaderString As String = "RGDept_"
    ' HTML colours, read through ColorTranslator.FromHtml.
    Public Const StyleHeaderBackColor As String = "#4F6228"
    Public Const StyleGreyColourBackColor As String = "#D9D9D9"
    Public Const RGPeopleName As String = "Name"
    Public Const RGPeopleElementCode As String = "Element Code"
    Public Const RGPeopleID As String = "ID"
    Public Const RGTimeSheetDate As String = "Date"
    Public Const RGTimeSheetHoursDifference As String = "Difference"
    ' The last fixed column: the hour columns follow it.
    Public Const RGDaySilver As String = "Day"
    Public Const RGTimeSheetHoursFormat As String = "0.00"
End Class

Partial Public Class frmRGTimeSheetHoursByDate

    ''' <summary>
    ''' Column names of the report table. Names are upper case (BlankColumnValues compares the
    ''' upper-cased name with DEPARTMENT); each day's columns are the date, SLASH_HOURS, then
    ''' DELIVERED, DELIVERED_BY_BRIDATO, DIFFERENCE or PAY, so a header row takes the date as the
    ''' text before the "|".
    ''' </summary>
    Public NotInheritable Class ColumnID
        Public Const ROWNO As String = "ROWNO"
        Public Const SITECODE As String = "SITECODE"
        Public Const SITENAME As String = "SITENAME"
        Public Const STAFFCODE As String = "STAFFCODE"
        Public Const STAFFNAME As String = "STAFFNAME"
        Public Const DEPARTMENT As String = "DEPARTMENT"
        Public Const PAYGROUP As String = "PAYGROUP"
        Public Const SLASH_HOURS As String = "|"
        Public Const DELIVERED As String = "DELIVERED"
        Public Const DELIVERED_BY_BRIDATO As String = "DELIVERED_BY_BRIDATO"
        Public Const DIFFERENCE As String = "DIFFERENCE"
        Public Const PAY As String = "PAY"
        Public Const OVERALL_TOTAL As String = "OVERALL_TOTAL"
        Public Const TOTAL_SPLIT_SITE As String = "TOTAL_SPLIT_SITE"
        Public Const TOTAL_DIFFERENCE As String = "TOTAL_DIFFERENCE"
        Public Const TOTAL_DELIVERED As String = "TOTAL_DELIVERED"
        Public Const TOTAL_OVERTIME As String = "TOTAL_OVERTIME"
        Public Const TOTAL_PAY As String = "TOTAL_PAY"
        Public Const TOTAL_GREY As String = "TOTAL_GREY"
        Public Const TOTAL_OVERTIME_PAY As String = "TOTAL_OVERTIME_PAY"
    End Class

End Class

End Namespace

Namespace WelroDex

Partial Public Class frmRGTemplate

    ''' <summary>
    ''' The ids of the template's texts: each step's name and description (the ids of the string
    ''' table the other reports give their site and period steps), and the template's own messages.
    ''' </summary>
    Friend NotInheritable Class LanguageConstants
        Friend Enum content_SiteList
            STEP_NAME = 548636
            STEP_DESCRIPT = 548664
        End Enum

        Friend Enum content_DateRange
            STEP_NAME = 548742
            STEP_DESCRIPT = 553418
        End Enum

        Friend Enum MessageConstants
            constants_RGReportsToTenant
        End Enum

        Friend NotInheritable Class Constants
            ''' <summary>
            ''' The template's own messages are not in the string table: no text.
            ''' </summary>
            Friend Shared Function GetMessage(ByVal Message As MessageConstants) As String
                Return String.Empty
            End Function
        End Class
    End Class

    ''' <summary>
    ''' The template's texts by section, read from the string table by id.
    ''' </summary>
    Friend NotInheritable Class LanguageContent
        Friend NotInheritable Class Section
            Friend Function MessageText(ByVal TextId As Integer, ByVal Form As String) As String
                Return CStr(StringTable.StringTable.GetMessageText(TextId))
            End Function
        End Class

        Friend Shared ReadOnly SiteList As New Section
        Friend Shared ReadOnly DateRange As New Section
    End Class

End Class

End Namespace
