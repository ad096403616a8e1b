' Switches the qualification form between local and central-control layouts, merging
' qualifications from every site into _payDetails2 when central control is accepted.
' ApplyCentralControlLayout handles chkCentralControl.CheckedChanged, and each forced uncheck
' first detaches it so it does not re-enter. LoadQualifications reads the sites in order and keeps
' the first value found for each key.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits System.Windows.Forms.Form

    Private Sub ApplyCentralControlLayout(
        sender As Object,
        e As EventArgs)

        ' Unless this location is a payroll bureau, nothing happens, not even the resize.
        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Exit Sub

        ' Confirmation is asked only when the box is turned on while qualifications are not
        ' already centrally controlled; other cases go straight to the layout.
        If chkCentralControl.Checked AndAlso Not _payDetails.QualsControlledByCentral Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(379238)), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                        LoadQualifications()
                    End Using
                Else
                    LoadQualifications()
                End If
                BuildQualificationGrid()
            Else
                ' Detaching the handler keeps the forced uncheck from re-running this method.
                RemoveHandler chkCentralControl.CheckedChanged, AddressOf ApplyCentralControlLayout
                chkCentralControl.Checked = False
                AddHandler chkCentralControl.CheckedChanged, AddressOf ApplyCentralControlLayout
            End If
        End If

        cboSite.Visible = chkCentralControl.Checked
        grdEmployee.Visible = chkCentralControl.Checked

        ' During capture the form gets larger sizes and a matching minimum size; otherwise only
        ' Size changes.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If chkCentralControl.Checked Then
                Me.Size = New Size(1024, 728)
                Me.MinimumSize = New Size(1024, 728)
            Else
                Me.Size = New Size(1024, 450)
                Me.MinimumSize = New Size(1024, 450)
            End If
        Else
            If chkCentralControl.Checked Then
                Me.Size = New Size(754, 594)
            Else
                Me.Size = New Size(754, 312)
            End If
        End If

    End Sub
    Private Sub LoadQualifications()

        For siteIndex As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
            Dim sitePayDetails As New PayDetails()
            Dim siteQualDetails As New PayDetails()
            ' The last argument is True only for the final site. A failed read unchecks the box
            ' and stops, keeping what earlier sites added; the caller still rebuilds the grid.
            If Not _comodSerialise.ReadPayDetailsAPI2_0(Me, _comodFiles.GarviDex.Sites(siteIndex).SiteName, sitePayDetails, siteQualDetails, siteIndex = _comodFiles.GarviDex.Sites.Count - 1) Then
                RemoveHandler chkCentralControl.CheckedChanged, AddressOf ApplyCentralControlLayout
                chkCentralControl.Checked = False
                AddHandler chkCentralControl.CheckedChanged, AddressOf ApplyCentralControlLayout
                Exit Sub
            End If

            ' dont just put any qual in
            ' put in any ones we have
            For qualIndex As Integer = 0 To siteQualDetails.Qualifications.Count - 1
                Dim Q As String = siteQualDetails.Qualifications.Keys(qualIndex)
                ' Existing keys are skipped, so if two sites both hold key X, the first site's
                ' entry stays.
                If _payDetails2.Qualifications.ContainsKey(Q) Then Continue For
                _payDetails2.Qualifications(Q) = siteQualDetails.Qualifications(Q)
            Next
        Next

    End Sub
    Private Sub FlagRosterChanged(iRow As Integer, iCol As Integer, sKey As String, sValue As String, ByRef bCancel As Boolean) Handles grdEmployee.usrCellValueChanged
        _isInitialized = True
    End Sub
End Class
End Namespace
