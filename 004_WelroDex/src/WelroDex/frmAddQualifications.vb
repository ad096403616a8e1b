' Shows a checkable list of the qualifications not already held and, on OK, gathers the checked
' ones' internal codes into QualificationCodes. The constructor fills the list from
' _comodFiles.Qualification and stores each InternalCode in the item Tag, which btnOK_Click reads
' back.
Option Strict On
Option Explicit On

Namespace WelroDex
Public Class frmAddQualifications
    Public QualificationCodes As New List(Of String)

    Public Sub New(ByVal ExistingQualificationCodes As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        'Populate Qualifications List
        For I As Integer = 0 To _comodFiles.Qualification.Count - 1
            ' Codes already in the passed list are skipped so they cannot be offered twice; the
            ' list must not be Nothing.
            If Not ExistingQualificationCodes.Contains(_comodFiles.Qualification(I).InternalCode) Then
                With Me.lvwQualifications.Items.Add(_comodFiles.Qualification(I).Name)
                    .SubItems.Add(CStr(_comodFiles.Qualification(I).RequiresRenewal))
                    .SubItems.Add(CStr(_comodFiles.Qualification(I).ShowNotification))
                    ' Division is floating-point, so 10 days shows as 1.42857142857143 weeks.
                    .SubItems.Add(CStr(_comodFiles.Qualification(I).NotificationDays / 7))
                    .Tag = _comodFiles.Qualification(I).InternalCode

                    ' Colours are looked up by qualification name, not by code.
                    _comodFiles.Colours.GetQualificationColours(_comodFiles.Qualification(I).Name, .ForeColor, .BackColor)
                End With
            End If
        Next
    End Sub

    Private Sub frmAddQualifications_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lvwQualifications.Columns(0).Width = 200
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For I As Integer = 0 To Me.lvwQualifications.CheckedItems.Count - 1
            QualificationCodes.Add(CStr(Me.lvwQualifications.CheckedItems.Item(I).Tag))
        Next
        ' Setting DialogResult closes the modal dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing a modal form leaves DialogResult as Cancel and QualificationCodes empty.
        Me.Close()
    End Sub
End Class
End Namespace
