Namespace WelroDex
Partial Public Class clDalsaLio

    ''' <summary>
    ''' Made for the period ending on EndDate (the date Process and ProcessAPI are given again).
    ''' Section 0 of ExceptionReport takes the exception rows. The CSV columns are not named in the
    ''' code: the list starts empty, so each line carries only its fixed fields.
    ''' </summary>
    Public Sub New(ByVal EndDate As Date)
        ExceptionReport = New clPrintData()
        ExceptionReport.Sections.Add("", 25)
        _csvColumns = New List(Of CsvColumn)
    End Sub

End Class
End Namespace
