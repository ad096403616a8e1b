' Gives other code the form's print document and print dialog, and passes report data to a print
' job.
Imports System.Drawing.Printing

Namespace DepartmentPrinting
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    Friend Shared Function GetFormState(ByVal target As Object) As Object
        Return DirectCast(target, PrintOptionsForm).PrintDocument1
    End Function

    Friend Function GetDocument() As PrintDocument
        Return PrintDocument1
    End Function

    Private Function GetPrintDialog() As PrintDialog
        Return PrintDialog1
    End Function

    ''' <summary>Hands the print engine the report data to print.</summary>
    Friend Shared Sub ApplyPrintData(ByVal printJob As WelroDex.clPrint, ByVal printData As WelroDex.clPrintData)
        printJob.ReplacePrintData(printData)
    End Sub

End Class
End Namespace
