' A dialog for entering a qualification name and choosing a pay level from the names in
' _comodFiles.PayLevels. On OK it passes the code, name and pay level to the supplied
' clQualifications through AddIfNew. Callers read retName, retPayLevel and retCode once
' DialogResult is OK.
Imports WelroDex.MessageBox

Namespace WelroDex
Public Class frmPayLevelAutoAdjustName

	''' <summary>
	''' These are set only when OK succeeds.
	''' </summary>
	Public retName As String
	Public retPayLevel As String
	Public retCode As String

	Private mQualification As clQualifications

	Protected Sub New()

		' This call is required by the designer.
		InitializeComponent()

	End Sub
	Public Sub New(ByRef Qualification As clQualifications)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Initialise(Qualification)
	End Sub

	Protected Sub Initialise(ByRef Qualification As clQualifications)
		Dim Max As Integer
		Dim I As Integer

		mQualification = Qualification

		'load the pay ranges
		Max = _comodFiles.PayLevels.Count - 1
		For I = 0 To Max
			cboPayLevel.Items.Add(_comodFiles.PayLevels(I).Name)
		Next I

		' An empty code goes to AddIfNew when the dialog is opened without an existing entry.
		retCode = ""
		'set default pay level
		If cboPayLevel.Items.Count > 0 Then
			cboPayLevel.SelectedIndex = 0
		End If
	End Sub
	Public Sub New(ByVal Code As String, ByRef Qualification As clQualifications, ByVal Name As String, ByVal PayLevel As String)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Initialise(Code, Qualification, Name, PayLevel)
	End Sub

	Protected Sub Initialise(ByVal Code As String, ByRef Qualification As clQualifications, ByVal Name As String, ByVal PayLevel As String)
		Dim Max As Integer
		Dim I As Integer

		' The code is kept so that OK can pass it back to AddIfNew.
		retCode = Code
		mQualification = Qualification
		'load the pay ranges
		Max = _comodFiles.PayLevels.Count - 1
		For I = 0 To Max
			cboPayLevel.Items.Add(_comodFiles.PayLevels(I).Name)
		Next I

		txtQualificationName.Text = Name
		'set default pay level
		If cboPayLevel.Items.Count > 0 Then
			cboPayLevel.SelectedIndex = 0
		End If
		' The passed pay level replaces the index 0 default set just above.
		cboPayLevel.Text = PayLevel
	End Sub
	Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub frmPayLevelAutoAdjustName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim frm As Form

		' Skinning runs only at run time, not in the designer.
		If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
			frm = Me
			Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
		End If
	End Sub

	Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
		Dim retInt As Integer

		If txtQualificationName.Text = "" Then
			modMessageBox.Show(Me, "Duplicate Qualification", "New Name", MessageBoxButtons.OK)
			Exit Sub
		End If

		retName = txtQualificationName.Text
		retPayLevel = cboPayLevel.Text
		' When the result is not -1, it is used as an index to write the name and pay level onto
		' that entry.
		retInt = mQualification.AddIfNew(retCode, retName, retPayLevel)
		If retInt <> -1 Then
			mQualification(retInt).Name = retName
			mQualification(retInt).PayLevel = retPayLevel
		End If
		DialogResult = DialogResult.OK
		Me.Close()

	End Sub

End Class
End Namespace
