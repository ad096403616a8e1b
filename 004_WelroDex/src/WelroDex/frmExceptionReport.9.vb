' Exports the exceptions grid to an Excel file named after the form caption and date range, then
' offers to open it, showing any failure in a message box.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits System.Windows.Forms.Form

    Private Sub OnSaveToExcelClick(sender As Object, e As EventArgs) Handles butSaveToXL.Click

        Dim SaveFileDialog As New SaveFileDialog 'Saves the file
        Dim util As New Utils(), Subtitle As String
        Dim ErrorMsg As String

        ' The caption is joined with no separator, and the dd-MM-yyyy pattern keeps slashes out of
        ' the suggested name.
        Subtitle = Me.Text & "DateRange - " & Format(dtpStartDate.Value, "dd-MM-yyyy") & " thru " & Format(dtpEndDate.Value, "dd-MM-yyyy")
        Subtitle = Subtitle & ".xls"

        SaveFileDialog.Title = "Save Exceptions Report.."
        SaveFileDialog.FileName = Subtitle

        ' Cancelling writes nothing.
        If SaveFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        Try
            ' Only visible cells are written, fixed header cells included.
            grdExceptions.SaveExcel(SaveFileDialog.FileName, FileFlags.IncludeFixedCells Or FileFlags.VisibleOnly)
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The report has been saved. Open it now?", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                util.LaunchDoc(SaveFileDialog.FileName)
            End If
        Catch objException As Exception
            ErrorMsg = objException.Message
            ' Any inner exception's message is shown as well.
            If objException.InnerException IsNot Nothing Then
                ErrorMsg = ErrorMsg & vbCrLf & objException.InnerException.Message
            End If
            ErrorMsg = ErrorMsg & vbCrLf & "The report could not be saved."
            MessageBox.modMessageBox.Show(Me, ErrorMsg)
        End Try

    End Sub

End Class
End Namespace
