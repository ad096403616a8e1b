Namespace WelroDex
Public Class frmNewLookPayLevelAutoAdjustName

    Sub New(ByRef Qualification As clQualifications)

        ' This call is required by the designer.
        InitializeComponent()
        ' Must follow InitializeComponent, which creates both the hidden base controls and their
        ' replacements.
        InitFormControls()

        ' Add any initialization after the InitializeComponent() call. 
        Initialise(Qualification)

    End Sub

    Sub New(Code As String, ByRef Qualification As clQualifications, Name As String, PayLevel As String)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormControls()


        ' Add any initialization after the InitializeComponent() call. 
        Initialise(Code, Qualification, Name, PayLevel)


    End Sub

    Private Sub InitFormControls()

        ' Each hidden base control is paired with the restyled control that stands in for it.
        AppSettings.ControlHelpers.ReplaceControl(txtQualificationName, ntbName)
        AppSettings.ControlHelpers.ReplaceControl(cboPayLevel, ncoPayLevel)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

    End Sub

End Class
End Namespace
