' Splash window that chooses its background from machine flags and gives its new-style progress
' bar to the base splash form.
Imports WelroDex

Namespace PrintLibrary
Friend Class MainForm

    Inherits MessagingLibrary.SplashForm

    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Me.pbrCloudProgress.Name = "PBR"
        npbCloudProgress.Name = "NBP"
        If _comodFiles.Machine.SRTM Then
            Me.BackgroundImage = AppResources.ImageResources.REBRAND_SRTM
        End If
        ' Checked after SRTM, so Lite's image wins when both flags are set.
        If _comodFiles.Machine.Lite Then
            Me.BackgroundImage = AppResources.ImageResources.REBRAND_LITE
        End If
    End Sub

    Private Sub MainForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Reapplied on every paint with a value of 16.
        SetRoundedRegion(Me, 16)
    End Sub

    Protected Overrides Function GetNewLookProgressBar() As NewProgressBar
        Return npbCloudProgress
    End Function

End Class
End Namespace
