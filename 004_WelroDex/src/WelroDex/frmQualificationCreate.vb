' Dialog for entering or editing a qualification's name, renewal and notification settings, and
' its roster colours. The parameterised constructor pre-fills the controls through Initialise. The
' two colour buttons both edit one preview button, which holds the background and text colours,
' and OK copies them into the public fields for the caller. When the form is shown, the preview is
' reloaded from bBackColor and bForeColor, so a caller must set those fields before showing the
' form.
Namespace WelroDex
Public Class frmQualificationCreate
    ''' <summary>
    ''' Set by Initialise so the caller can tell which qualification was edited; the form never
    ''' reads it.
    ''' </summary>
    Public QualificationCode As String = ""
    ''' <summary>
    ''' Written by OK from the preview button and read back by the Shown handler.
    ''' </summary>
    Public bBackColor As System.Drawing.Color
    Public bForeColor As System.Drawing.Color

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(QualificationCode As String, QualificationName As String, RequiresRenewal As Boolean, ShowNotification As Boolean, NotificationMonths As Integer,
                   BackColor As Color, FontColor As Color)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Initialise(QualificationCode, QualificationName, RequiresRenewal, ShowNotification, NotificationMonths, BackColor, FontColor)

    End Sub


#Region "Initialisation"

    Protected Sub Initialise(QualificationCode As String, QualificationName As String, RequiresRenewal As Boolean, ShowNotification As Boolean, NotificationMonths As Integer,
                   BackColor As Color, FontColor As Color)

        Me.QualificationCode = QualificationCode
        Me.txtQualification.Text = QualificationName
        Me.chkRequireRenewal.Checked = RequiresRenewal
        Me.chkShowNotification(False) = ShowNotification
        Me.updNotificationMonths.Value = NotificationMonths

        Me.btnBGColour.BackColor = BackColor
        Me.btnBGColour.ForeColor = FontColor

    End Sub
#End Region


#Region "Buttons"
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No DialogResult is set, so a modal caller gets Cancel and the colour fields keep their
        ' earlier values.
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        bBackColor = Me.btnBGColour.BackColor

        bForeColor = Me.btnBGColour.ForeColor


        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnBGColour_Click(sender As Object, e As EventArgs) Handles btnBGColour.Click

        ' Seeding the picker with the current colour means cancelling it leaves the preview
        ' unchanged.
        Me.clrPick.Color = Me.btnBGColour.BackColor
        Me.clrPick.FullOpen = True
        If Me.clrPick.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.btnBGColour.BackColor = Me.clrPick.Color
        End If

    End Sub

    Private Sub btnTextColour_Click(sender As Object, e As EventArgs) Handles btnTextColour.Click

        ' Text colour is kept as the preview button's ForeColor, so the preview shows the chosen
        ' text over the chosen background.
        Me.clrPick.Color = Me.btnBGColour.ForeColor
        Me.clrPick.FullOpen = True
        If Me.clrPick.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.btnBGColour.ForeColor = Me.clrPick.Color
        End If

    End Sub
#End Region

#Region "Form Events"
    Private Sub frmQualificationCreate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Skinning and the location checks are skipped in the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        Me.btnBGColour.BackColor = Me.bBackColor
        Me.btnBGColour.ForeColor = Me.bForeColor

        ' Colour controls appear only outside a payroll bureau, and only when roster compact
        ' printing is coloured by qualification.
        Me.btnBGColour.Visible = Not(GarviDex.ThisLocationIsPayrollBureau) AndAlso LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR
        Me.btnTextColour.Visible = Not(GarviDex.ThisLocationIsPayrollBureau) AndAlso LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR
        Me.lblColoursOnlyShownMessage.Visible = Not(GarviDex.ThisLocationIsPayrollBureau) AndAlso LocOpts.Roster.CompactPrintingColour = enmCompactPrintingColour.QUALIFICATION_COLOUR

        ' Editable at a payroll bureau, or elsewhere only when the qualification is not centrally
        ' controlled.
        Me.txtQualification.Enabled = GarviDex.ThisLocationIsPayrollBureau OrElse (Not (
        Qualification.CentralControl))

        Me.chkRequireRenewal.Enabled = GarviDex.ThisLocationIsPayrollBureau OrElse (Not (
        Qualification.CentralControl))

        Me.chkShowNotification.Enabled = GarviDex.ThisLocationIsPayrollBureau OrElse (Not (
        Qualification.CentralControl))

    End Sub


#End Region

End Class
End Namespace
