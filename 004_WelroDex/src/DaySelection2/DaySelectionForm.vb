' Lets the current staff member choose which of up to fourteen days to sign. The check boxes
' chkDay_0 to chkDay_13 in grpDays are read by index on OK and copied into SelectedDays. Days
' already confirmed in SubmittedSettings are protected: Select All leaves them alone, and
' unchecking one asks before its signature is erased. IsDirty is set to False only after OK passes
' both confirmations; Cancel and the other exits leave it unchanged.
Imports C1.Win.C1FlexGrid
Imports WelroDex
Imports WelroDex._comodMain
Namespace DaySelection2
Friend Class DaySelectionForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Indexed 0 to 13 to match the check box suffixes, so it must hold at least fourteen elements
    ''' before OK is pressed.
    ''' </summary>
    Public SelectedDays() As Boolean
    Public IsDirty As Boolean

    Dim SubmittedSettings As clSubmitted
    Dim Signature As String
    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim bIsOkay As Boolean
        Dim DayIndex As Integer
        Dim tmpChk As CheckBox
        Dim tmpDayName As String
        Dim retVal As String
        Dim tmpStaffName As String

        bIsOkay = False
        For DayIndex = 0 To 13
            tmpChk = CType(Me.grpDays.Controls.Item("chkDay_" & CStr(DayIndex)), CheckBox)
            ' A hidden box counts as unchecked even if its Checked state is True.
            SelectedDays(DayIndex) = CBool(IIf(tmpChk.Visible, tmpChk.Checked, False))
            If (SelectedDays(DayIndex) = True) Then
                ' this is checked
                bIsOkay = True

            Else
                ' this is not checked
                ' if this has confirmed value, then ask user if they want to void the signature
                If (SubmittedSettings.DayIsConfirmed(DayIndex) = True) Then
                    ' Gets the day name shown in the warning, counting from the roster's starting
                    ' weekday.
                    tmpDayName = GetWeekdayNameFromIndex(DayIndex, _comodFiles.GarviDex.StartingWeekDayIndex, False).ToString
                    retVal = MsgBox("WARNING!! You are about to erase the signature for " & tmpDayName & ", which was: " & SubmittedSettings.DayAuthor(DayIndex) & "." & vbCrLf & vbCrLf & "After this dialog box closes, to erase the signature, press ENTER, otherwise press SPACEBAR to cancel.", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2)
                    ' Cancelling leaves the form open, but entries before this index have already
                    ' been written to SelectedDays.
                    If (retVal = MsgBoxResult.Cancel) Then
                        Exit Sub
                    End If
                End If
            End If
        Next

        ' Built before the check below so the confirmation message can name who is signing.
        tmpStaffName = StaffName(App.RosterHelpers.CurrentStaff, True, True, Signature, False, False, "", False)

        ' At least one visible box must be checked, or the form stays open.
        If (bIsOkay = False) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You must sign at least one day.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        Else
            ' okay to submit
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You are about to sign the selected days as " & tmpStaffName & ". Do you want to continue?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        IsDirty = False
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim i As Integer
        Dim MyCheck As CheckBox
        For i = 0 To 13
            MyCheck = CType(Me.grpDays.Controls.Item("chkDay_" & CStr(i)), CheckBox)
            If (MyCheck.Visible = True) Then
                ' Confirmed days are left in their current state, so Select All never re-signs
                ' them.
                If SubmittedSettings.DayIsConfirmed(i) = True Then
                    ' dont change signature
                Else
                    MyCheck.Checked = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike Select All, this also clears confirmed days, which raises the erase warning for each
    ''' of them on OK.
    ''' </summary>
    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        Dim i As Integer
        Dim MyCheck As CheckBox
        For i = 0 To 13
            MyCheck = CType(Me.grpDays.Controls.Item("chkDay_" & CStr(i)), CheckBox)
            If (MyCheck.Visible = True) Then
                MyCheck.Checked = False
            End If
        Next
    End Sub


    Private Sub DaySelectionForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' Marks the key as handled so F1 is not processed again after the video assist starts.
            e.Handled = True
            Call StartVideoAssist()
        End If
    End Sub

    Private Sub DaySelectionForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

End Class
End Namespace
