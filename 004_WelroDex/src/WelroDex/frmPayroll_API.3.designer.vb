Namespace WelroDex
Partial Class frmPayroll_API
	Inherits System.Windows.Forms.Form

	' Repeats Label4 of frmPayroll_API.designer.vb (line 7) under its backing-field name; the designer copy is built.
#If False Then
	Protected WithEvents _Label4 As System.Windows.Forms.Label
#End If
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
