Namespace WelroDex
    Partial Class frmPayroll_API
        Inherits System.Windows.Forms.Form

        Protected WithEvents btnOutputPath As System.Windows.Forms.Button
        Protected WithEvents pnlProgress As System.Windows.Forms.Panel
        Protected WithEvents pbrProgress As System.Windows.Forms.ProgressBar
        Protected WithEvents lblProcess As System.Windows.Forms.Label
        Protected WithEvents fbdMain As System.Windows.Forms.FolderBrowserDialog
        Protected WithEvents sfdMain As System.Windows.Forms.SaveFileDialog
        Protected WithEvents lblMessage As System.Windows.Forms.Label
        Protected WithEvents btnExceptions As System.Windows.Forms.Button
        Protected WithEvents btnCompareMYOB As System.Windows.Forms.Button
        Protected WithEvents btnPrintRealloc As System.Windows.Forms.Button
        Protected WithEvents btnReallocate As System.Windows.Forms.Button
        Protected WithEvents btnReprint As System.Windows.Forms.Button
        Protected WithEvents btnRecalc As System.Windows.Forms.Button
        Protected WithEvents dtpEndingOn As System.Windows.Forms.DateTimePicker
        Protected WithEvents lblWeekFN As System.Windows.Forms.Label
        Protected WithEvents btnClose As System.Windows.Forms.Button
        Protected WithEvents btnPrintStaffAccruals As System.Windows.Forms.Button
        Protected WithEvents pnlMain As System.Windows.Forms.Panel
        Protected WithEvents btnGoPartPeriod As System.Windows.Forms.Button
        Protected WithEvents grpStores_0 As System.Windows.Forms.GroupBox
        Protected WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        ' Repeats Label5 and Label3 of frmPayroll_API.designer.vb (lines 5-6) under their backing-field names; the designer copies are built.
#If False Then
        Protected WithEvents _Label5 As System.Windows.Forms.Label
        Protected WithEvents _Label3 As System.Windows.Forms.Label
#End If
    End Class
End Namespace
