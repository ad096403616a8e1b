' Swaps this pay-levels form's inherited controls for replacement controls, keeps the batch it was
' built with, and shows a staff button. That button passes the batch, the pay group text and the
' selected level's Tag to a modal staff-linking dialog.
Namespace WelroDex
Public Class frmNewLookSettingsPayLevels
    Inherits frmPayLevelsByPayGroup

    Public Sub New(ByVal Batch As String)
        InitializeComponent()

        ' These swaps come after InitializeComponent so that the controls being replaced already
        ' exist.
        AppSettings.ControlHelpers.ReplaceControl(cboPayGroup, ncoPayGroup)
        AppSettings.ControlHelpers.CopyListViewSettings(lvwLevel, nlvLevel, True)
        AppSettings.ControlHelpers.ReplaceControl(btnMoveLevelUp, nbtUp)
        AppSettings.ControlHelpers.ReplaceControl(btnMoveLevelDown, nbtDown)
        AppSettings.ControlHelpers.ReplaceControl(btnDelete, nbtDelete)
        AppSettings.ControlHelpers.ReplaceControl(btnEdit, nbtEdit)
        AppSettings.ControlHelpers.ReplaceControl(btnCreate, nbtCreate)

        AppSettings.ControlHelpers.ReplaceControl(optActualDate, nraActualDate)
        AppSettings.ControlHelpers.ReplaceControl(optStartNextPay, nraStartNextPeriod)
        AppSettings.ControlHelpers.ReplaceControl(optStartThisPay, nraStartCurrentPeriod)

        AppSettings.ControlHelpers.ReplaceControl(btnAutoPayLevel, nbtAutoPayLevel)
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nbtDone)

        ' Kept for nbtnStaff_Click, which passes it to the linking dialog.
        mBatch = Batch

        nbtnStaff.Visible = True
    End Sub

    Private Sub nbtnStaff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtnStaff.Click
        Dim mPayGroup As String = ncoPayGroup.Text

        Dim mBatch As String = Me.mBatch

        ' With no level selected, the handler shows a message and returns before SaveInfo runs or
        ' any dialog opens.
        If lvwLevel.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You need to select a Pay Level", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim nPayLevels As Object = lvwLevel.SelectedItems(0).Tag

        SaveInfo()
        ' Using disposes the dialog once its modal ShowDialog call returns.
        Using mfrm As New frmNewLookLinkStaffPayLevels(mBatch, mPayGroup, nPayLevels)
            mfrm.ShowDialog(Me)
        End Using
    End Sub
End Class
End Namespace
