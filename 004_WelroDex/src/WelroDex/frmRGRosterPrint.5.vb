' Sets the report title to the base report name followed by the selected start and end dates.
Namespace WelroDex
Partial Public Class frmRGRosterPrint
    Inherits WelroDex.frmRGBaseReport

    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Dim datetxt As String
        Dim dtTemp As DateTime
        Dim ftxt As String
        txt = Me.BaseReportName
        dtTemp = _dateRangeSelection.dtpStart.Value()
        ' The "yyy" pattern pads the year to at least three digits, so four-digit years print in
        ' full; the month name follows the current culture.
        datetxt = dtTemp.ToString("dd MMMM yyy")
        dtTemp = _dateRangeSelection.dtpEnd.Value()
        ftxt = dtTemp.ToString("dd MMMM yyy")
        ' Start and end are used as picked, without checking their order.
        txt = txt & " From: " & datetxt & " To: " & ftxt
        Me.ReportTitle = txt
    End Sub
End Class
End Namespace
