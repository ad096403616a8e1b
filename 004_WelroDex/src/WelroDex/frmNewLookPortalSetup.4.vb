' Attaches empty click handlers to two labels and an empty text-change handler to the late-clock
' email box, so these events run no code here.
Namespace WelroDex
Partial Class frmNewLookPortalSetup
    Inherits frmPortalSetup

    ''' <summary>
    ''' Each Handles clause needs a matching WithEvents control on the form, so removing that
    ''' control without removing its handler stops the build.
    ''' </summary>
    Private Sub OnLabel107Event(sender As Object, e As EventArgs) Handles Label107.Click
    End Sub

    Private Sub OnLabel106Event(sender As Object, e As EventArgs) Handles Label106.Click
    End Sub

    Private Sub OnLateClockEmailToChanged(sender As Object, e As EventArgs) Handles txtLateClockEmailTo.TextChanged
    End Sub
End Class
End Namespace
