Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGHourlyStaffCosts
        Inherits frmRGRosteredHours


        Public Sub AddRow(ByVal SiteCode As String, ByVal Fordate As Date, ByVal ForDept As String, ByVal ForHour As String, ByVal Count As Single)
            Dim Ut As New Utils
            'create the new row from the current data
            Dim US As String = _
            "SourceGroupName=" & Ut.Squote(SiteCode)
            ' Pads the hour to two digits so the filter matches stored hours, e.g. "7" becomes
            ' "07"; only the last two characters are kept.
            ForHour = Strings.Right("00" & ForHour, 2)
            US = US & " And [Hour]=" & Ut.Squote(ForHour)
            If chkshowbyDept.Checked Then
                US = US & " And [Department]=" & Ut.Squote(ForDept)
            End If

            ' Department is in the filter only when that option is on, so otherwise all
            ' departments share one row per site and hour.
            Dim Ds() As DataRow = HoursDataTable.Select(US)
            Dim dr As DataRow
            ' This text must match the date column names.
            Dim ts As String = Fordate.ToString("dd-MMM-yy")
            If Ds.Length = 0 Then
                'create a new row
                dr = HoursDataTable.NewRow
                HoursDataTable.Rows.Add(dr)
                ' Zero every side total column so later additions to a new row start from a
                ' number.
                For idx = 0 To DataTableColumnHeadingsForSideTotals.Keys.Count - 1
                    Dim ky As String = DataTableColumnHeadingsForSideTotals.Keys(idx)
                    For sT = 0 To DataTableColumnHeadingsForSideTotals(ky).Count - 1
                        dr(DataTableColumnHeadingsForSideTotals(ky)(sT)) = 0
                    Next
                Next
                dr(ts) = 0
            Else
                dr = Ds(0)
            End If
            dr("SourceGroupName") = SiteCode
            dr("SourceGroupName") = SiteCode
            dr("hour") = ForHour
            If chkshowbyDept.Checked Then
                dr("Department") = ForDept
            End If
            dr(ts) += Count
        End Sub

    End Class

    Partial Public Class frmRGAvgHourlyStaffCosts
        Inherits frmRGRosteredHours

        Private Groups As SortedList(Of String, clGroups)
        Private ColumnsByGroup As SortedList(Of String, List(Of String))


        Public Sub New()

            Groups = New System.Collections.Generic.SortedList(Of String, clGroups)
            ColumnsByGroup = New System.Collections.Generic.SortedList(Of String, List(Of String))

        End Sub

    End Class


End Class
End Namespace
