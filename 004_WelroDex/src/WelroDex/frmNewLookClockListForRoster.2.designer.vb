Namespace WelroDex
Partial Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    Public WithEvents tmrHousekeep As System.Windows.Forms.Timer
    Public WithEvents tmrProcessFP As System.Windows.Forms.Timer
    Public WithEvents tmrFace As System.Windows.Forms.Timer
End Class
End Namespace
