' Builds a reallocated-hours report by folding one movement at a time into a shared report table.
' Each AddRow call looks for an existing row with the same sites, staff, status and start date and
' either adds to it or creates one. Hours and paid amounts are summed into per-timesheet columns
' and into running totals. Money figures are written only when the user holds a financial
' permission. The event handlers route grid and period loading to the base report.
Imports Bridato.DB

Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' The report's data comes from GetData4.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Return GetData4()
    End Function

    Public Sub AddRow(ByVal SiteCodeFrom As String, ByVal SiteCodeTo As String, ByVal SitenameFrom As String, ByVal SiteNameTo As String, ByVal StaffCodeFrom As String, ByVal StaffnameFrom As String, _
                      ByVal PayGroup As String, ByVal StaffCodeTo As String, ByVal StaffNameTo As String, ByVal ReallocateStatus As String, _
                      ByVal TSColName As String, ByVal TsStartdate As Date, ByVal Hours As Single, ByVal Paid As Single)
        Dim rec As DataRow
        Dim where As String
        Dim cols As DataRow()
        Dim SeeFigures As Boolean
        Dim SeeAdminFigures As Boolean
        Dim HoursColName As String
        Dim PaidColName As String


        where = "SiteCodeFrom = " & SqlUtils.Squote(SiteCodeFrom)
        where &= " AND SiteCodeTo = " & SqlUtils.Squote(SiteCodeTo)
        where &= "" & SqlUtils.Squote(EscapeSqlString(SqlUtils, StaffCodeFrom))
        where &= "" & SqlUtils.Squote(EscapeSqlString(SqlUtils, StaffCodeTo))
        where &= " AND ReallocateStatus = " & SqlUtils.Squote(ReallocateStatus)
        where &= "" & Format(TsStartdate, "") & ""

        ' A matching row means this call adds to it rather than creating a duplicate.
        cols = _reportTable.Select(where)

        SeeFigures = HasUserPerm([_comodFiles].Access, enumUserPerm.SEE_FINANCIALS)
        SeeAdminFigures = HasUserPerm([_comodFiles].Access, enumUserPerm.SEE_ADMIN_FINANCIALS)

        ' A new row starts Amount at zero so the addition below works. TotalThisWeek is started
        ' only when the user may see it.
        If cols.Length = 0 Then
            rec = _reportTable.NewRow()
            rec.Item("Amount") = 0

            If SeeFigures OrElse SeeAdminFigures Then
                rec.Item("TotalThisWeek") = 0
            End If

            _reportTable.Rows.Add(rec)
        Else
            ' If several rows match, only the first receives the figures.
            rec = cols(0)
        End If

        HoursColName = TSColName & ""
        PaidColName = TSColName & " (£)"

        ' A timesheet column is updated only if the table has it. A DBNull cell is set to zero
        ' first, so 7.5 hours added twice gives 15.
        If _reportTable.Columns.Contains(HoursColName) Then
            If IsDBNull(rec.Item(HoursColName)) Then
                rec.Item(HoursColName) = 0
            End If
            rec.Item(HoursColName) = rec.Item(HoursColName) + Hours
        End If

        If SeeFigures OrElse SeeAdminFigures Then
            If _reportTable.Columns.Contains(PaidColName) Then
                If IsDBNull(rec.Item(PaidColName)) Then
                    rec.Item(PaidColName) = 0
                End If
                rec.Item(PaidColName) = rec.Item(PaidColName) + Paid
            End If
        End If

        ' Descriptive fields are overwritten on each call, so the latest values win.
        rec.Item("SitenameFrom") = SitenameFrom
        rec.Item("SiteNameTo") = SiteNameTo
        rec.Item("ReallocateStatus") = ReallocateStatus
        rec.Item("StaffnameFrom") = StaffnameFrom
        rec.Item("PayGroup") = PayGroup
        rec.Item("Startdate") = TsStartdate

        ' add in total cost for this week
        rec.Item("Amount") = rec.Item("Amount") + Hours
        ' Without a financial permission, TotalThisWeek is left untouched.
        If SeeFigures OrElse SeeAdminFigures Then
            rec.Item("TotalThisWeek") = rec.Item("TotalThisWeek") + Paid
        End If

        ' Key columns are stored so that later calls can find this row.
        rec.Item("SiteCodeFrom") = SiteCodeFrom
        rec.Item("SiteCodeTo") = SiteCodeTo
        rec.Item("StaffCodeFrom") = StaffCodeFrom
        rec.Item("StaffCodeTo") = StaffCodeTo

    End Sub

    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim oldname As String = BaseReportName
    End Sub

    Private Sub IgnoreEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub OnGridLoaded(sender As Object, e As EventArgs)
        c1GridLoaded()
    End Sub


    Private Sub OnPeriodsLoaded(sender As Object, e As EventArgs)
        LoadPeriods()
    End Sub


    ''' <summary>
    ''' The name is ignored, and this loads the grid exactly as OnGridLoaded does.
    ''' </summary>
    Private Sub OnGridLoadedByName(sender As Object, name As String)
        c1GridLoaded()
    End Sub

End Class
End Namespace
