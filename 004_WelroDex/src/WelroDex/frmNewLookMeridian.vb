Namespace WelroDex
Public Class frmNewLookMeridian

    ''' <summary>
    ''' The base form takes the settings and builds its controls; the new-look ones laid over them
    ''' are then swapped in.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings)
        MyBase.New(RunningParallel, PayrollFormat, Mappings)
        InitializeComponent()
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtnOK)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtnCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnAdd, nbtnAdd)
        AppSettings.ControlHelpers.ReplaceControl(btnDelete, nbtnDelete)
        AppSettings.ControlHelpers.ReplaceControl(btnMoveUp, nbtnMoveUp)
        AppSettings.ControlHelpers.ReplaceControl(btnMoveDown, nbtnMoveDown)
        AppSettings.ControlHelpers.CopyUctGridSettings(grd, ngrd, True)
    End Sub

    Private Sub frmNewLookMeridian_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Replaces the designer's header height of 35, only once the form is shown.
        DirectCast(ngrd, uctGrid).usrColHeaderHeight = 50
    End Sub
End Class
End Namespace
