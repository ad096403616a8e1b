' Builds the report title from the base report name plus the chosen start and end dates, meant to
' be called as an event handler when those inputs change.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf
Namespace WelroDex
Partial Public Class frmRGSalesAndWages : Inherits frmRGBaseReport


    Sub TitleValuesChanged(Sender As Object, e As EventArgs)
        Dim sEnd As String
        Dim sStart As String
        Dim sTitle As String

        sTitle = BaseReportName
        sStart = _dateRangeSelection.dtpStart.Value.ToString(Utils.MyDateFormat)
        sEnd = _dateRangeSelection.dtpEnd.Value.ToString(Utils.MyDateFormat)
        sTitle &= vbCrLf & "Between " & sStart & " And " & sEnd


        ' The title is rebuilt from BaseReportName on every call, so repeated changes never stack
        ' extra date lines.
        ReportTitle = sTitle


    End Sub

    Private Sub OnOptionChanged(sender As Object, e As EventArgs)
    End Sub

End Class
End Namespace
