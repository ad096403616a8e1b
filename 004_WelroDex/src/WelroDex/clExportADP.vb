' Builds a payroll export text file from a submitted timesheet, writes it to a chosen folder and
' reports each outcome in a message box. WriteFile works in fixed stages. It first refuses to
' export when non-terminated staff share a numeric payroll code at the same first site. It then
' builds a header and one or two lines per exported staff row, and stops if any exported staff
' member has a missing or non-numeric payroll code. Only after that does it write the file,
' returning True only when the write succeeds.
Imports WelroDex.modWorkspace
Imports System.IO

Namespace WelroDex
Public Class clExportADP

    ''' <summary>
    ''' stfUse supplies staff records looked up by code, and useSubmit supplies rows of minutes per
    ''' column. siteCustomisedAward feeds the multiplier used to drop zero-rated columns. StartDate
    ''' selects the pay group and fixes the period end date used in both the header and the file
    ''' name.
    ''' </summary>
    Public Function WriteFile(ByVal Form As System.Windows.Forms.Form, _
                              ByVal stfUse As clStaff, _
                              ByVal ToDirectory As String, _
                              ByVal StartDate As Date, _
                              ByVal useSubmit As clSubmitted, _
                              ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Boolean

        Dim PayGroup As clGroups.clPayGroup
        Dim sDuplicate As String
        Dim strClientID As String
        Dim strContent As String
        Dim sMissing As String
        Dim strDirectory As String
        Dim strFileName As String
        Dim strEmpClock As String
        Dim strOtherClock As String
        Dim strPayCode As String
        Dim strCodes As String
        Dim strPrefixCodes As String
        Dim strLine As String
        Dim strPrefixLine As String
        Dim strClock As String
        Dim strPrefixClock As String

        Dim i As Integer
        Dim j As Integer
        Dim iRow As Integer
        Dim iStaff As Integer
        Dim iColumn As Integer
        Dim iIndex As Integer
        Dim iMinutes As Integer
        Dim iCodeCount As Integer
        Dim iPrefixCount As Integer
        Dim sngMultiplier As Single
        Dim bValidCode As Boolean
        Dim oColumn As clSubmitted.clColumn

        ' This is the pay group in force on StartDate; its column names decide which submitted
        ' columns are exported, and its payroll codes are written to the file.
        PayGroup = _comodFiles.Groups.At(StartDate)

        'Check for staff sharing the same payroll code at the same site
        sDuplicate = ""
        ' Every staff pair is compared in both directions, so the check is quadratic in the staff
        ' count.
        For i = 0 To stfUse.Count - 1
            strEmpClock = ""
            Try
                ' CInt fails on empty or non-numeric codes; the exception is swallowed, so such
                ' staff keep an empty clock and are skipped by the duplicate check.
                strEmpClock = Format(CInt(stfUse(i).ExternalPayrollCode), StringTable.StringTable.GetMessageText(132336))
            Catch
            End Try

            If strEmpClock <> "" Then
                For j = 0 To stfUse.Count - 1
                    If j <> i Then
                        ' Only non-terminated staff count as the other side of a clash; staff i
                        ' itself may be terminated.
                        If Not stfUse(j).IsTerminated Then
                            strOtherClock = ""
                            Try
                                strOtherClock = Format(CInt(stfUse(j).ExternalPayrollCode), StringTable.StringTable.GetMessageText(132336))
                            Catch
                            End Try

                            If strOtherClock = strEmpClock Then
                                ' Staff with no sites clash with anyone sharing their code;
                                ' otherwise only the first site of each is compared.
                                If stfUse(i).Sites.Count = 0 OrElse stfUse(j).Sites.Count = 0 Then
                                    If sDuplicate <> "" Then
                                        sDuplicate = sDuplicate & StringTable.StringTable.GetMessageText(4824)
                                    End If
                                    sDuplicate = sDuplicate & stfUse(i).FullName(False, False, False, False)
                                    ' Exit For stops at the first clash, so each name is added
                                    ' once even when several others share the code; both members
                                    ' of a pair are listed when both are non-terminated.
                                    Exit For
                                ElseIf stfUse(i).Sites(0) = stfUse(j).Sites(0) Then
                                    If sDuplicate <> "" Then
                                        sDuplicate = sDuplicate & StringTable.StringTable.GetMessageText(4824)
                                    End If
                                    sDuplicate = sDuplicate & stfUse(i).FullName(False, False, False, False)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' A clash aborts the export before any content is built, so no file is written.
        If sDuplicate <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(180778) & sDuplicate, MsgBoxStyle.OkOnly, Nothing)
            WriteFile = False
            Exit Function
        End If

        '======= Header =================================================================================================================
        strClientID = (_comodFiles.GarviDex.TABSClientID & StringTable.StringTable.GetMessageText(180906)).Substring(0, 7)
        strContent = StringTable.StringTable.GetMessageText(180924) & strClientID

        ' The period end is 13 days after StartDate for fortnightly timesheets and 6 for weekly
        ' ones; e.g. a start on the 1st ends on the 15th or 7th.
        If _comodFiles.GarviDex.FortnightlyTimesheet Then
            strContent = strContent & StringTable.StringTable.GetMessageText(32774) & Format(StartDate.AddDays(13), StringTable.StringTable.GetMessageText(22974))
        Else
            strContent = strContent & StringTable.StringTable.GetMessageText(23670) & Format(StartDate.AddDays(6), StringTable.StringTable.GetMessageText(22974))
        End If

        '======= Staff lines ============================================================================================================
        sMissing = ""
        For iRow = 0 To useSubmit.Rows.Count - 1
            iPrefixCount = 0
            iCodeCount = 0

            ' No lines are produced for rows whose staff code is not in stfUse, for staff hidden
            ' from the timesheet, or for staff for whom GetPayGroup returns Nothing.
            iStaff = stfUse.IndexOf(useSubmit.Rows(iRow).StaffCode, True)
            If iStaff <> -1 Then
                If Not stfUse(iStaff).DoNotShowOnTimesheet Then
                    If _comodMain.GetPayGroup(stfUse, useSubmit.Rows(iRow).StaffCode, PayGroup) IsNot Nothing Then
                        strPrefixCodes = ""
                        strCodes = ""

                        For iColumn = 0 To useSubmit.Columns.Count - 1
                            oColumn = useSubmit.Columns(iColumn)
                            ' Submitted columns are matched to pay group columns by name;
                            ' unmatched columns are ignored.
                            iIndex = PayGroup.IndexOfColumn(oColumn.Name)
                            If iIndex <> -1 Then
                                sngMultiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayGroup.Columns(iIndex), siteCustomisedAward)
                                ' A column is exported only when it feeds payroll, is shown on the
                                ' timesheet and has a non-zero award multiplier.
                                If Not oColumn.DoNotFeedToPayroll AndAlso oColumn.ShowOnTimesheet AndAlso sngMultiplier <> 0 Then
                                    iMinutes = CInt(useSubmit.Rows(iRow).GetSplitColumnMinutes(iColumn))
                                    ' Adjustments are in hours and are converted to minutes before
                                    ' adding; e.g. 450 split minutes plus a 1.5 adjustment gives
                                    ' 540.
                                    iMinutes = CInt(iMinutes + useSubmit.Rows(iRow).Adjustments(iColumn) * 60)
                                    If iMinutes <> 0 Then
                                        strPayCode = PayGroup.Columns(iIndex).PayrollCode
                                        ' Pay codes starting with the string-table prefix go to a
                                        ' separate line with their first character dropped; others
                                        ' go to the main line, so one staff row can yield two
                                        ' output lines.
                                        If strPayCode.StartsWith(StringTable.StringTable.GetMessageText(52322)) Then
                                            strPrefixCodes &= strPayCode.Substring(1)
                                            ' Hours are rounded to two decimals and scaled by 100;
                                            ' e.g. 100 minutes gives 1.67 and is written as 167 in
                                            ' the string-table format.
                                            strPrefixCodes &= Format(Math.Round(iMinutes / 60, 2) * 100, StringTable.StringTable.GetMessageText(180932))
                                            iPrefixCount = iPrefixCount + 1
                                        Else
                                            strCodes = strCodes & strPayCode
                                            strCodes = strCodes & Format(Math.Round(iMinutes / 60, 2) * 100, StringTable.StringTable.GetMessageText(180950))
                                            iCodeCount = iCodeCount + 1
                                        End If
                                    End If
                                End If
                            End If
                            oColumn = Nothing
                        Next

                        ' bValidCode is shared by both lines. Once the prefix line marks the
                        ' payroll code invalid, the main line skips re-parsing, keeps its default
                        ' clock text and does not add the name to sMissing a second time.
                        bValidCode = True

                        If iPrefixCount > 0 Then
                            strPrefixLine = StringTable.StringTable.GetMessageText(180972)
                            strPrefixClock = StringTable.StringTable.GetMessageText(132336)
                            If stfUse(iStaff).ExternalPayrollCode = "" Then
                                bValidCode = False
                            End If
                            Try
                                strPrefixClock = Format(CInt(stfUse(iStaff).ExternalPayrollCode), StringTable.StringTable.GetMessageText(132336))
                            Catch
                                bValidCode = False
                            End Try

                            If Not bValidCode Then
                                If sMissing <> "" Then
                                    sMissing &= StringTable.StringTable.GetMessageText(4824)
                                End If
                                sMissing = sMissing & stfUse(iStaff).FullName(False, False, False, False)
                            End If

                            ' Each line carries the staff clock, the number of code entries and
                            ' the concatenated code and value pairs.
                            strPrefixLine = strPrefixLine & strPrefixClock & StringTable.StringTable.GetMessageText(180980) & Format(iPrefixCount, StringTable.StringTable.GetMessageText(80660)) & strPrefixCodes
                            strContent = strContent & StringTable.StringTable.GetMessageText(4824) & strPrefixLine
                        End If

                        If iCodeCount > 0 Then
                            strLine = StringTable.StringTable.GetMessageText(181020)
                            strClock = StringTable.StringTable.GetMessageText(132336)
                            If bValidCode Then
                                If stfUse(iStaff).ExternalPayrollCode = "" Then
                                    bValidCode = False
                                End If
                                Try
                                    strClock = Format(CInt(stfUse(iStaff).ExternalPayrollCode), StringTable.StringTable.GetMessageText(132336))
                                Catch
                                    bValidCode = False
                                End Try

                                If Not bValidCode Then
                                    If sMissing <> "" Then
                                        sMissing = sMissing & StringTable.StringTable.GetMessageText(4824)
                                    End If
                                    sMissing = sMissing & stfUse(iStaff).FullName(False, False, False, False)
                                End If
                            End If

                            strLine = strLine & strClock & StringTable.StringTable.GetMessageText(180980) & Format(iCodeCount, StringTable.StringTable.GetMessageText(80660)) & strCodes
                            strContent = strContent & StringTable.StringTable.GetMessageText(4824) & strLine
                        End If
                    End If
                End If
            End If
        Next

        ' Ends the content with the same separator used between lines.
        strContent &= StringTable.StringTable.GetMessageText(4824)

        ' Any missing or non-numeric payroll code among exported staff stops the export; the
        ' content built so far, including lines with default clock text, is discarded.
        If sMissing <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(175452) & sMissing, MsgBoxStyle.OkOnly, Nothing)
            WriteFile = False
            Exit Function
        End If

        '======= File ===================================================================================================================
        strDirectory = ToDirectory
        ' ToDirectory must not be empty, since its last character is read; a separator is appended
        ' when missing so the file name can be joined directly.
        If strDirectory.Substring(strDirectory.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            strDirectory = strDirectory & StringTable.StringTable.GetMessageText(17466)
        End If

        ' The file name is the period end date plus a fixed suffix, so exporting the same period
        ' again targets the same file.
        strFileName = strDirectory & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(132170)) & StringTable.StringTable.GetMessageText(181028)

        If My.Computer.FileSystem.FileExists(strFileName) Then
            ' DefaultButton2 makes Cancel the default choice; choosing Cancel leaves the existing
            ' file untouched and returns False.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(181040) & strFileName & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                WriteFile = False
                Exit Function
            End If
        End If

        Try
            ' Append is False, so an existing file is replaced; ASCII encoding writes any
            ' non-ASCII character as a question mark.
            My.Computer.FileSystem.WriteAllText(strFileName, strContent, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Write failures are reported with the exception message instead of being raised to
            ' the caller.
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(181072) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            WriteFile = False
            Exit Function
        End Try

        MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(181128) & strFileName & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        ' This is the only path that returns True.
        WriteFile = True

    End Function

End Class
End Namespace
