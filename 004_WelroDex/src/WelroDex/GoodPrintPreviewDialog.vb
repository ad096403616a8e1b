Namespace WelroDex
''' <summary>
''' A print preview that lets the user choose the printer: its toolbar gains a button that opens the
''' print dialog for the previewed document before printing it.
''' </summary>
Public Class GoodPrintPreviewDialog
    Inherits PrintPreviewDialog

    Private _printerButtonAdded As Boolean

    Public Sub New()
        MyBase.New()
        Me.UseAntiAlias = True
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If _printerButtonAdded Then Return
        For Each ctl As Control In Me.Controls
            Dim bar As ToolStrip = TryCast(ctl, ToolStrip)
            If bar IsNot Nothing Then
                Dim btn As New ToolStripButton("Print...")
                AddHandler btn.Click, AddressOf ChoosePrinterAndPrint
                bar.Items.Insert(0, btn)
                _printerButtonAdded = True
                Exit For
            End If
        Next
    End Sub

    Private Sub ChoosePrinterAndPrint(ByVal sender As Object, ByVal e As EventArgs)
        If Me.Document Is Nothing Then Return
        Using dlg As New PrintDialog
            dlg.Document = Me.Document
            dlg.UseEXDialog = True
            If dlg.ShowDialog(Me) = DialogResult.OK Then Me.Document.Print()
        End Using
    End Sub

End Class
End Namespace
