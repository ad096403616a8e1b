' Manages the qualifications form: deleting a qualification from the qualifications grid and the
' employee grid, and saving on OK. The employee grid holds three columns per qualification from
' column 1 on. The first is tagged with the qualification row's Tag and holds whether the employee
' has it, and the third holds its expiry date. Saving validates expiry dates, rebuilds
' _payDetails2.Qualifications from the grid, resolves a site name, imports and writes pay details,
' and, outside a payroll bureau, writes colour settings before closing.
#Region " Imports "

Imports WelroDex.clsEntitlement
Imports WelroDex.clsPublicHoliday
Imports WelroDex.Cloud.Session
Imports WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0
Imports ObsaTo.Core
Imports ObsaTo.EntitlementsAPI
Imports ObsaTo.PayCycles

#End Region

Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Cells"
    Private Sub tsbDelete_Click(sender As Object, e As EventArgs)
        Dim rowIndex As Integer

        ' Only the first selected row is acted on; nothing happens without a selection or a Yes
        ' confirmation.
        If grdQualifications.usrSelectedRows.Count = 0 Then Exit Sub
        If MessageBox.Show(Me, CStr(GetResourceText(211936) & grdQualifications.usrSelectedRows(0).Cells(0).Value), _
                    StringTable.StringTable.GetMessageText(143256), _
                    MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub

        'Check Employees
        For i = 1 To grdEmployee.usrColumns.Count - 1 Step 3
            ' Stepping by 3 from column 1 visits only the first column of each qualification's
            ' group, which carries the Tag.
            If grdEmployee.usrColumns(i).Tag = grdQualifications.usrSelectedRows(0).Tag Then
                For j = 0 To grdEmployee.usrRows.Count - 1
                    ' Deletion is refused if any employee has the qualification's first column
                    ' ticked.
                    If grdEmployee(i, j).Value = True Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceText(378816) & grdQualifications.usrSelectedRows(0).Cells(0).Value & GetResourceText(378892)), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                Next
                Exit For
            End If
        Next

        'Remove Columns
        For i = 1 To grdEmployee.usrColumns.Count - 1 Step 3
            If grdEmployee.usrColumns(i).Tag = grdQualifications.usrSelectedRows(0).Tag Then
                ' Each Remove shifts later columns left, so removing at the same index three times
                ' drops the whole group, e.g. columns 1, 2 and 3.
                grdEmployee.usrColumns(i).Remove()
                grdEmployee.usrColumns(i).Remove()
                grdEmployee.usrColumns(i).Remove()
                Exit For
            End If
        Next

        'Delete Current Qualification
        rowIndex = grdQualifications.usrSelectedRows(0).Index
        ' Selection moves to the row above, or to the next row when the first row is deleted,
        ' before the row is removed.
        If rowIndex = 0 Then
            If grdQualifications.usrRows.Count > 1 Then
                grdQualifications(0, 1).Selected = True
            End If
        Else
            grdQualifications(0, rowIndex - 1).Selected = True
        End If
        grdQualifications.usrRows(rowIndex).Remove()
        RefreshEmployeeGrid()
    End Sub

#End Region

#Region "Form"

    Private Sub SaveQualifications(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim SiteName As String
        Dim ind As Integer

        If ValidateQualifications(True) = False Then Exit Sub

        'Set Pay Details
        _payDetails2.QualsControlledByCentral = If(GarviDex.CentralisedPayrollBureau = True, chkCentralControl.Checked, False)
        ' Clearing first means rows deleted from the grid do not survive in the saved list.
        _payDetails2.Qualifications.Clear()

        For i = 0 To grdQualifications.usrRows.Count - 1
            _payDetails2.Qualifications(CStr(grdQualifications(0, i).Value)).RequiresRenewal = CBool(grdQualifications(1, i).Value)
            _payDetails2.Qualifications(CStr(grdQualifications(0, i).Value)).NotifyDays.Set = CBool(grdQualifications(2, i).Value)
            ' The grid holds notice in weeks and the value is stored in days, e.g. 2 weeks becomes
            ' 14.
            _payDetails2.Qualifications(CStr(grdQualifications(0, i).Value)).NotifyDays.Value = CInt(grdQualifications(3, i).Value * 7)
        Next

        'Get Site
        SiteName = ""
        ' A bureau saves under the selected site's SiteName and aborts silently if none matches;
        ' other locations use Username.
        If GarviDex.ThisLocationIsPayrollBureau = True Then
            If cboSite.SelectedIndex = -1 Then Exit Sub
            ind = GarviDex.Sites.IndexOfFullSiteName(CStr(cboSite.SelectedItem))
            If ind = -1 Then Exit Sub
            SiteName = GarviDex.Sites(ind).SiteName
        Else
            SiteName = Username
        End If

        'Save Qualifications
        If ImportQualifications(SiteName) = False Then Exit Sub
        ' AndAlso binds tighter than OrElse, so the last argument is True when _payDetails exists
        ' and is not centrally controlled, or when the new settings are not.
        WritePayDetailsAPI2_0(Me, Username, _payDetails, _payDetails2, False, _payDetails IsNot Nothing AndAlso _payDetails.QualsControlledByCentral = False OrElse _payDetails2.QualsControlledByCentral = False)

        'Set User
        If GarviDex.ThisLocationIsPayrollBureau = False Then
            ConvertFromclColours(_currentUserSettings, Colours)
            'Write Control
            WriteUserSettingsAPI2_0(Me, Username, _userSettings, _currentUserSettings, True, False)
        End If
        Close()
    End Sub

#End Region

#Region "Functions And Procedures"

    ''' <summary>
    ''' Returns False at the first qualification needing renewal where a holding employee lacks an
    ''' expiry date, and selects that qualification's row.
    ''' </summary>
    Private Function ValidateQualifications(ByVal updateColours As Boolean) As Boolean
        Dim skillColumn As Integer

        'Check Qualifications
        For i = 0 To grdQualifications.usrRows.Count - 1
            If grdQualifications(1, i).Value = True Then
                'Validate Employees
                For j = 0 To grdEmployee.usrRows.Count - 1
                    'Get Skill Column
                    skillColumn = -1
                    For k = 0 To grdEmployee.usrColumns.Count - 1
                        If grdQualifications.usrRows(i).Tag = grdEmployee.usrColumns(k).Tag Then
                            ' Column k is the held flag and k + 2 the expiry date in the same
                            ' three-column group.
                            skillColumn = k + 2
                            Exit For
                        End If
                    Next
                    If skillColumn <> -1 Then
                        If grdEmployee(skillColumn - 2, j).Value = True Then
                            'Get Expiry Date
                            If (IsDate(grdEmployee(skillColumn, j).Value) AndAlso grdEmployee(skillColumn, j).Value = New Date) OrElse grdEmployee(skillColumn, j).Value = "" Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(378980) & grdQualifications(0, i).Value & GetResourceText(379012)), MsgBoxStyle.OkOnly, Nothing)
                                grdQualifications(0, i).Selected = True
                                Return False
                            End If
                        End If
                    End If
                Next
            End If

            'Set Colours
            If updateColours = True AndAlso GarviDex.ThisLocationIsPayrollBureau = False Then
                ' Colours are applied row by row, so rows before a failing row keep their updated
                ' colours even when False is returned.
                Colours.SetQualificationColours(CStr(grdQualifications(0, i).Value), grdQualifications(0, i).ForeColour, grdQualifications(0, i).BackColour)
            End If
        Next
        Return True
    End Function
#End Region

End Class
End Namespace
