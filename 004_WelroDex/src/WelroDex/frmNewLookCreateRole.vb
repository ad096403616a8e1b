' Builds the role-creation form. After the designer creates its controls, the constructor colours
' one replacement button and passes each designer control with its counterpart to
' ControlHelpers.ReplaceControl. Only then does it hand every argument to Initialise.
Imports AppSettings

Namespace WelroDex
Public Class frmNewLookCreateRole

#Region " WINDOWS_7_SCALE (Public) "

    ''' <summary>
    ''' RoleList, the two category lists and the three flags are not stored here; all of them go
    ''' unchanged to Initialise.
    ''' </summary>
    Sub New(ByVal RoleList As uctGrid, ByVal ShowColourPicker As Boolean, ByVal XeroTrackCats As List(Of String), ByVal XeroTrackCatsParallel As List(Of String), ByVal ShowMYOBJob As Boolean, ByVal ShowParallelMYOBJob As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        nbtBackground.OverrideButtonColours = True
        nbtBackground.BackColor = Color.White
        nbtBackground.ForeColor = Color.FromArgb(81, 124, 190)

        ' Eleven pairs, old control first; cboXeroTrack is paired with ncoMYOBJob and
        ' cboXeroTrackParallel with ncoParallelMYOBJob.
        ControlHelpers.ReplaceControl(txtName, ntbName)
        ControlHelpers.ReplaceControl(_btnBGColour, nbtBackground)
        ControlHelpers.ReplaceControl(btnTextColour, nbtText)
        ControlHelpers.ReplaceControl(lblTitle, nlbTitle)
        ControlHelpers.ReplaceControl(txtMYOBJob, ntbMYOBJob)
        ControlHelpers.ReplaceControl(cboXeroTrack, ncoMYOBJob)
        ControlHelpers.ReplaceControl(lblTitleParallel, nlbTitleParallel)
        ControlHelpers.ReplaceControl(txtParallelMYOBJob, ntbParallelMYOBJob)
        ControlHelpers.ReplaceControl(cboXeroTrackParallel, ncoParallelMYOBJob)
        ControlHelpers.ReplaceControl(btnOK, nbtDone)
        ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' Runs after every ReplaceControl call, so Initialise is reached only once all eleven
        ' swaps have been made.
        Initialise(RoleList, ShowColourPicker, XeroTrackCats, XeroTrackCatsParallel, ShowMYOBJob, ShowParallelMYOBJob)

    End Sub

#End Region

End Class
End Namespace
