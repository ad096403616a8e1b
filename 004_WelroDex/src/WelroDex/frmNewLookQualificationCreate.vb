' Builds a qualification entry form whose designer controls are swapped for replacement controls
' and, through the second constructor, passes in a qualification's code, name, renewal and
' notification settings and colours.
Namespace WelroDex
Public Class frmNewLookQualificationCreate

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ReplaceOldControls()

    End Sub

    ''' <summary>
    ''' The parameterless constructor only swaps controls; this one does the same and then hands the
    ''' supplied values to Initialise.
    ''' </summary>
    Public Sub New(ByVal QualificationCode As String, ByVal QualificationName As String, ByVal RequiresRenewal As Boolean, ByVal ShowNotification As Boolean, ByVal NotificationMonths As Integer, ByVal BackColor As Color, ByVal FontColor As Color)

        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after InitializeComponent, since the designer controls must exist before they can
        ' be replaced.
        ReplaceOldControls()
        Initialise(QualificationCode, QualificationName, RequiresRenewal, ShowNotification, NotificationMonths, BackColor, FontColor)

    End Sub

    ''' <summary>
    ''' Each call names the designer control first and its replacement second.
    ''' </summary>
    Private Sub ReplaceOldControls()
        AppSettings.ControlHelpers.ReplaceControl(txtQualification, ntbName)
        AppSettings.ControlHelpers.ReplaceControl(chkRequireRenewal, nckRequireRenewal)
        AppSettings.ControlHelpers.ReplaceControl(chkShowNotification, nckNotification)
        ' The months spinner is handled by copying numeric settings rather than through
        ' ReplaceControl.
        AppSettings.ControlHelpers.CopyNumericUpDownSettings(updNotificationMonths, nudNotification)
        AppSettings.ControlHelpers.ReplaceControl(btnBGColour, nbtBackground)
        AppSettings.ControlHelpers.ReplaceControl(btnTextColour, nbtText)
        AppSettings.ControlHelpers.ReplaceControl(lblColoursOnlyShownMessage, nlbCompactOnly)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
    End Sub

End Class
End Namespace
