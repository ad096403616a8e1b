' Builds on the sales form: after the designer runs, it hides the inherited grid, copies that
' grid's settings to a second grid, and pairs several inherited controls with alternative ones
' through ReplaceControl.
Namespace WelroDex
Public Class frmNewLookSales
    Inherits frmSales

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Runs after InitializeComponent, because both grids and the replacement controls must
        ' already exist here.
        DataGrid1.Visible = False
        AppSettings.ControlHelpers.CopyDataGridViewSettings(DataGrid1, NewDataGridView1, True)
        AppSettings.ControlHelpers.ReplaceControl(chkFullSalesData, nlchkFullSalesData)
        AppSettings.ControlHelpers.ReplaceControl(btnGo, nbtGo)
        AppSettings.ControlHelpers.ReplaceControl(DateTimePicker1, nldteFromDate)
        AppSettings.ControlHelpers.ReplaceControl(DateTimePicker2, nldteToDate)
        AppSettings.ControlHelpers.ReplaceControl(btnExport, nlbtnExport)
    End Sub

    ''' <summary>
    ''' Only closes the form.
    ''' </summary>
    Private Sub nbtCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
