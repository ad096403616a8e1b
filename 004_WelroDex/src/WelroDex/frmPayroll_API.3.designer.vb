Namespace WelroDex
Partial Class frmPayroll_API
	Inherits System.Windows.Forms.Form

	Protected WithEvents _Label4 As System.Windows.Forms.Label
	Protected WithEvents btnSelBlue As System.Windows.Forms.Button
	Protected WithEvents btnSelRed As System.Windows.Forms.Button
	Protected WithEvents btnSelGreen As System.Windows.Forms.Button
	Protected WithEvents btnSelNone As System.Windows.Forms.Button
	Protected WithEvents lvwStores As System.Windows.Forms.ListView
	Protected WithEvents btnSelAll As System.Windows.Forms.Button
	Protected WithEvents btnGO As System.Windows.Forms.Button
	Protected WithEvents btnPrintOverlapHours As System.Windows.Forms.Button
End Class
End Namespace
