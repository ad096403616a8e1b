Namespace WelroDex
''' <summary>
''' The HTML pieces of the roster e-mail that clHoursRoster.clRow.CreateEmailMessage puts together:
''' the head, the name row, the day table (one row a day: the day cell, the shifts cell and the
''' notes cell, each an inner one-row table) and the footer. sStr holds the smaller pieces.
''' </summary>
Public Module sEmail

    Public Const Footer1 As String = "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">"
    Public Const HeadPart1 As String = "<style type=""text/css"">"
    Public Const HeadPart2 As String = "body { font-family: Arial, Helvetica, sans-serif; font-size: 10pt; }"
    Public Const HeadPart3 As String = "table.roster { border-collapse: collapse; width: 100%; }"
    Public Const HeadPart4 As String = "table.roster > tbody > tr > td, table.roster > tbody > tr > th { border: 1px solid #C0C0C0; padding: 3px; vertical-align: top; }"
    Public Const HeadPart5 As String = "table.cell td { padding: 0 6px 0 0; }"
    Public Const HeadPart6 As String = "td.day { white-space: nowrap; font-weight: bold; }"
    Public Const HeadPart7 As String = "td.name { font-size: 12pt; font-weight: bold; padding: 6px 0; }"
    Public Const HeadPart8 As String = "</style>"
    Public Const HeadPart9 As String = "</head><body><table>"

    Public Const NameRowStart As String = "<tr><td class=""name"">"
    Public Const NameRowEnd As String = "</td></tr></table>"

    Public Const Week_Displayed As String = "<p>Week shown: "
    Public Const Week_1 As String = "1"
    Public Const Week_2 As String = "2"

    Public Const TRStart_Row2_BackColor As String = "<tr style=""background-color:#D9E1F2"">"
    Public Const THStart_Row1_Empty As String = "<th>&nbsp;</th><th>&nbsp;</th><th>&nbsp;</th></tr>"

    Public Const TRStart_RowShift As String = "<tr"
    Public Const OddRowColor As String = " style=""background-color:#F2F2F2"""
    Public Const TRStart_RowShiftEnd As String = ">"
    Public Const TREnd_Row As String = "</tr>"
    Public Const TREnd As String = "</table>"

    ''' <summary>Opens a cell of a day row holding a one-row inner table; the caller closes the tr tag.</summary>
    Public Const THStart_RowHeader As String = "<td><table class=""cell""><tr"
    Public Const THStart_DayDate As String = "><td class=""day"">"
    Public Const THEnd_DayDate As String = "</td></tr></table></td>"
    ''' <summary>Closes a cell opened by THStart_RowHeader.</summary>
    Public Const TDEnd_Only As String = "</tr></table></td>"

    Public Const REQUIRED_CLOSED_SHIFT As String = "Closed"
    Public Const BreakTest As String = "Break"

    Public Const FOOTERTEXTFORTEMPLATES As String = "<p>This is a template roster: the days show the pattern, not dates.</p>"
    Public Const RowEnd As String = " and are read<br>"
    Public Const BodyEnd As String = "</p></body>"
    Public Const footer2 As String = ""
    Public Const HtmlEnd As String = "</html>"

    ''' <summary>
    ''' The smaller pieces: the cells of the inner tables, the texts of shift ends and the
    ''' separators.
    ''' </summary>
    Public Class sStr
        Public Const emHdrStart As String = "<table class=""roster"">"
        Public Const TagClose As String = ">"
        Public Const TDStart As String = "</td><td>"
        Public Const TDStartLeft As String = "<td align=""left"">"
        Public Const TDEnd_Only As String = "</td>"
        Public Const LineBreak As String = "<p>"
        Public Const Location As String = "<p>Location: "
        Public Const Template As String = "<br>Template: "
        Public Const Configured_to As String = "<p>Replies to this e-mail go to "
        Public Const Hours As String = " hrs break</td>"
        Public Const Minutes As String = " mins break</td>"
        Public Const LBracket As String = " ("
        Public Const RBracket As String = ")"
        Public Const Dash_Print As String = " - "
        Public Const Until_End As String = " until "
        Public Const Start_From As String = "From "
        Public Const End_Close As String = "Close"
        Public Const End_Required As String = "Required"
        Public Const Open_Start As String = "Open"
        Public Const Open_First As String = "Open"
        Public Const First_Patient As String = "First Patient"
        Public Const Location_Separator As String = " - "
        Public Const OpenBracket As String = "("
        Public Const CloseBracket As String = ")"
        Public Const MinusSign As String = "-"
        Public Const Colon As String = ": "
    End Class

End Module
End Namespace
