Namespace WelroDex
Public Class frmNewLookQualificationCreate

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ReplaceOldControls()

    End Sub

    Public Sub New(ByVal QualificationCode As String, ByVal QualificationName As String, ByVal RequiresRenewal As Boolean, ByVal ShowNotification As Boolean, ByVal NotificationMonths As Integer, ByVal BackColor As Color, ByVal FontColor As Color)

        ' This call is required by the designer.
        InitializeComponent()
        ReplaceOldControls()
        ' Runs after ReplaceOldControls so the loaded values meet the swapped-in controls.
        Initialise(QualificationCode, QualificationName, RequiresRenewal, ShowNotification, NotificationMonths, BackColor, FontColor)

    End Sub

    ''' <summary>
    ''' Pairs each older base-class control, hidden in the designer, with its newer-looking
    ''' counterpart.
    ''' </summary>
    Private Sub ReplaceOldControls()
        DesignerHelpers.ExternalProvider.ReplaceControl(txtQualification, ntbName)
        DesignerHelpers.ExternalProvider.ReplaceControl(chkRequireRenewal, nckRequireRenewal)
        DesignerHelpers.ExternalProvider.ReplaceControl(chkShowNotification, nckNotification)
        ' nudNotification sits inside nckNotification, so it moves with that group check; only its
        ' numeric settings are copied here.
        DesignerHelpers.ExternalProvider.CopyNumericUpDownSettings(updNotificationMonths, nudNotification)
        DesignerHelpers.ExternalProvider.ReplaceControl(btnBGColour, nbtBackground)
        DesignerHelpers.ExternalProvider.ReplaceControl(btnTextColour, nbtText)
        DesignerHelpers.ExternalProvider.ReplaceControl(lblColoursOnlyShownMessage, nlbCompactOnly)
        DesignerHelpers.ExternalProvider.ReplaceControl(btnOK, nbtDone)
        DesignerHelpers.ExternalProvider.ReplaceControl(btnCancel, nbtCancel)
    End Sub

End Class
End Namespace
