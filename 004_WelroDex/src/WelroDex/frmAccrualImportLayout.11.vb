' Turns the labels a user has dropped onto the file-preview grid into an accrual import layout and
' saves it. SaveLayoutInfo reads the grid in passes: it finds the heading rows from marker labels,
' gathers staff-ID columns from row 0, records the start and end marker columns on the first
' heading row, then collects accrual heading and value columns. Every later pass depends on the
' heading rows the first pass found. Grid row and column indexes are stored one lower. The
' finished mapping replaces a matching entry in the shared layout list, which is then converted
' and written back through either the parallel settings or the mappings API.
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports System.Linq
Imports WelroDex.clsGenericAccrImport
Imports WelroDex.clsGenericAccrImport.clsFileMapping
Imports WelroDex.MappingUtilsv2_0
Imports ObsaTo
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits Form


    ''' <summary>
    ''' Builds a layout from the labels placed on the grid, then replaces the saved layout for this
    ''' pay group and payroll format and writes it to the cloud settings. Any failure is shown and
    ''' gives False.
    ''' </summary>
    Function SaveLayoutInfo() As Boolean
        Dim NewMapping As clsGenericAccrImport.clsFileMapping
        Dim HeaderStartRow As Integer
        Dim HeaderEndRow As Integer


        Try
            'Layout Data Orientation
            Dim LayoutOrientation As clsGenericAccrImport.clsFileMapping.eDataOrientation
            ' The data-down radio button gives vertical orientation; anything else, including
            ' neither button being checked, gives horizontal.
            If rdDataDown.Checked Then LayoutOrientation =
                clsGenericAccrImport.clsFileMapping.eDataOrientation.Vertical Else _
                LayoutOrientation = clsGenericAccrImport.clsFileMapping.eDataOrientation.Horizontal

            NewMapping = New clsFileMapping(ForPayrollFormat.ToString, PayGroupBatch, LayoutOrientation)

#Region "Find Header Start/End Rows"

            ' -1 means not found; if a marker label is never seen, the value stays -1 and becomes
            ' -2 once shifted below.
            HeaderStartRow = -1
            HeaderEndRow = -1

            ' Horizontal layouts keep their heading markers in column 0, so only that column is
            ' checked; vertical layouts may place them in any cell.
            If LayoutOrientation = clsGenericAccrImport.clsFileMapping.eDataOrientation.Horizontal Then
                'look down the first column
                For row As Integer = 0 To fGreFileView.Rows.Count - 1
                    Dim CellData As Object = fGreFileView.GetUserData(row, 0)
                    If CellData IsNot Nothing Then
                        If TypeOf CellData Is Label Then
                            Dim thisLabel As Label = CellData
                            ' The test uses Contains, so a label whose text only includes the
                            ' marker text still matches. A later match overwrites an earlier one.
                            If thisLabel.Text.Contains(StringTable.StringTable.GetMessageText(315002)) Then HeaderStartRow = row
                            If thisLabel.Text.Contains(StringTable.StringTable.GetMessageText(315018)) Then
                                HeaderEndRow = row
                            End If
                        End If
                    End If
                    ' Both values must be above 0 to stop early, so a match in row 0 does not end
                    ' the scan.
                    If HeaderStartRow > 0 And HeaderEndRow > 0 Then Exit For
                Next
            Else
                'look through the whole grid
                For row As Integer = 0 To fGreFileView.Rows.Count - 1
                    For col As Integer = 0 To fGreFileView.Cols.Count - 1
                        Dim CellData As Object = fGreFileView.GetUserData(row, col)
                        If CellData IsNot Nothing Then
                            If TypeOf CellData Is Label Then
                                Dim thisLabel As Label = CellData
                                ' Vertical layouts use the marker texts 25906 and 25942, the same
                                ' ones matched exactly later to find the start and end columns.
                                If thisLabel.Text.Contains(StringTable.StringTable.GetMessageText(25906)) Then HeaderStartRow = row
                                If thisLabel.Text.Contains(StringTable.StringTable.GetMessageText(25942)) Then
                                    HeaderEndRow = row
                                End If
                            End If
                        End If
                        ' Exit For leaves only the column loop, so the same test is repeated after
                        ' it to leave the row loop.
                        If HeaderStartRow > 0 And HeaderEndRow > 0 Then Exit For
                    Next
                    If HeaderStartRow > 0 And HeaderEndRow > 0 Then Exit For
                Next
            End If

#End Region

            'start and end rows
            NewMapping.FirstRowOfColHeadings = HeaderStartRow - 1
            ' Grid rows are stored one lower: for example, markers in grid rows 2 and 4 give 1 and
            ' 3 in the mapping. Every column index stored below is shifted the same way.
            NewMapping.LastRowOfColHeadings = HeaderEndRow - 1

            ' Both lists are cleared before filling, so the mapping holds only what this pass
            ' finds, whatever the constructor placed there.
            NewMapping.IDList.Clear()
            NewMapping.AccrualInfo.Clear()

#Region "Find ID Columns"

            ' Only labels in grid row 0 mark ID columns.
            For col As Integer = 0 To fGreFileView.Cols.Count - 1
                Dim CellData As Object = fGreFileView.GetUserData(0, col)
                If CellData IsNot Nothing Then
                    If TypeOf CellData Is Label Then
                        Dim IDHeading As String = ""
                        ' Joins the cell text of every heading row in this column, each followed
                        ' by separator text 12150. Empty cells still add a separator, so each row
                        ' keeps its slot: "Emp", empty, "Code" gives Emp+sep+sep+Code+sep.
                        For r As Integer = HeaderStartRow To HeaderEndRow
                            If Not String.IsNullOrEmpty(CStr(fGreFileView(r, col))) Then
                                IDHeading = IDHeading & Trim(fGreFileView(r, col).ToString) & StringTable.StringTable.GetMessageText(12150)
                            Else
                                IDHeading = IDHeading & StringTable.StringTable.GetMessageText(12150)
                            End If
                        Next
                        ' Only line-feed characters are trimmed from the ends; any other
                        ' characters stay.
                        IDHeading = IDHeading.TrimStart(New Char() {ControlChars.Lf})
                        IDHeading = IDHeading.TrimEnd(New Char() {ControlChars.Lf})

                        Dim IDLabel As Label = CellData
                        ' Row-0 labels whose name does not start with text 313458
                        ' (case-insensitive) are skipped, though their heading has already been
                        ' built.
                        If IDLabel.Name.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(313458).ToUpper) Then
                            Dim NewIDCol As New clsGenericAccrImport.ColCodePair(IDHeading, "", IDLabel.Name, IDLabel.Text, col - 1)

                            'how the staff are found
                            If IDLabel.Text = StringTable.StringTable.GetMessageText(25382) Then
                                NewMapping.FindstaffUsing = clsGenericAccrImport.clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode
                            ElseIf IDLabel.Text = StringTable.StringTable.GetMessageText(25410) Or IDLabel.Text = StringTable.StringTable.GetMessageText(25432) Or IDLabel.Text = StringTable.StringTable.GetMessageText(25450) Then
                                NewMapping.FindstaffUsing = clsGenericAccrImport.clsFileMapping.eHowToFindStaff.By_Surname_First_Name
                            ElseIf IDLabel.Text = StringTable.StringTable.GetMessageText(25480) Then
                                NewMapping.FindstaffUsing = clsGenericAccrImport.clsFileMapping.eHowToFindStaff.By_Surname_Comma_First_Name
                            ElseIf IDLabel.Text = StringTable.StringTable.GetMessageText(25520) Then
                                NewMapping.FindstaffUsing = clsGenericAccrImport.clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode_Surname_Comma_First_Name
                            ElseIf IDLabel.Text = StringTable.StringTable.GetMessageText(25584) Then
                                NewMapping.FindstaffUsing = clsGenericAccrImport.clsFileMapping.eHowToFindStaff.By_FirstName_Space_Surname
                            End If

                            NewMapping.IDList.Add(NewIDCol)
                        End If
                        IDLabel = Nothing
                    End If
                End If
            Next

#End Region

#Region "Find Header Start/End Columns"

            ' Only HeaderStartRow is searched, and the text must match exactly. Each marker found
            ' adds a pair holding that cell's text.
            Dim StartLabel As Label = Nothing
            Dim EndLabel As Label = Nothing
            For col As Integer = 0 To fGreFileView.Cols.Count - 1
                Dim CellData As Object = fGreFileView.GetUserData(HeaderStartRow, col)
                If CellData IsNot Nothing Then
                    If TypeOf CellData Is Label Then
                        Dim ThisLbl As Label = CellData
                        If ThisLbl.Text = StringTable.StringTable.GetMessageText(25906) Then
                            StartLabel = CellData
                            Dim StartValue As String = CStr(fGreFileView(HeaderStartRow, col))
                            Dim StartPair As New clsGenericAccrImport.ColCodePair(StartValue, ThisLbl.Text, ThisLbl.Name, ThisLbl.Text, col - 1)
                            NewMapping.AccrualInfo.Add(StartPair)
                        End If
                        If ThisLbl.Text = StringTable.StringTable.GetMessageText(25942) Then
                            EndLabel = CellData
                            Dim EndValue As String = CStr(fGreFileView(HeaderStartRow, col))
                            Dim EndPair As New clsGenericAccrImport.ColCodePair(EndValue, ThisLbl.Text, ThisLbl.Name, ThisLbl.Text, col - 1)
                            NewMapping.AccrualInfo.Add(EndPair)
                        End If
                        ThisLbl = Nothing
                    End If
                End If
                ' The loop stops at the first column where both markers have been seen, so a
                ' repeated marker before then adds a further pair.
                If StartLabel IsNot Nothing AndAlso EndLabel IsNot Nothing Then Exit For
            Next

#End Region

#Region "Find Accrual Columns"

            ' Horizontal layouts scan from row 0. Vertical ones start one row below
            ' HeaderStartRow, so labels on that row or above are not read here.
            Dim FirstDataRow As Integer = 0
            If LayoutOrientation = clsGenericAccrImport.clsFileMapping.eDataOrientation.Vertical Then FirstDataRow = HeaderStartRow + 1

            For row As Integer = FirstDataRow To fGreFileView.Rows.Count - 1
                ' Column 0 is skipped here, unlike in the ID and heading searches.
                For col As Integer = 1 To fGreFileView.Cols.Count - 1
                    Dim CellData As Object = fGreFileView.GetUserData(row, col)
                    If CellData IsNot Nothing Then
                        If TypeOf CellData Is Label Then
                            Dim AccrualLabel As Label = CellData
                            ' A name containing text 315348 marks an accrual heading, and one
                            ' containing 25254 marks a value cell. A name that matches both adds
                            ' two pairs.
                            If AccrualLabel.Name.Contains(StringTable.StringTable.GetMessageText(315348)) Then
                                Dim AccrualHeading As String = CStr(fGreFileView(row, col))
                                ' In horizontal layouts the heading is rebuilt from every heading
                                ' row in this column, joined by separator 4832, instead of the
                                ' single cell under the label. Trim then removes only outer
                                ' spaces.
                                If LayoutOrientation = clsGenericAccrImport.clsFileMapping.eDataOrientation.Horizontal Then
                                    AccrualHeading = ""
                                    For r As Integer = HeaderStartRow To HeaderEndRow
                                        AccrualHeading = AccrualHeading & fGreFileView(r, col) + StringTable.StringTable.GetMessageText(4832)
                                    Next
                                End If
                                AccrualHeading = Trim(AccrualHeading)
                                Dim AccrualPair As New clsGenericAccrImport.ColCodePair(AccrualHeading, AccrualLabel.Text, AccrualLabel.Name, AccrualLabel.Text, col - 1)
                                NewMapping.AccrualInfo.Add(AccrualPair)
                            End If
                            If AccrualLabel.Name.Contains(StringTable.StringTable.GetMessageText(25254)) Then
                                Dim CellValue As String = CStr(fGreFileView(row, col))
                                Dim ValuePair As New clsGenericAccrImport.ColCodePair(CellValue, AccrualLabel.Text, AccrualLabel.Name, AccrualLabel.Text, col - 1)
                                NewMapping.AccrualInfo.Add(ValuePair)
                            End If
                            AccrualLabel = Nothing
                        End If
                    End If
                Next
            Next

#End Region

#Region "Save New Mapping"

            'Replace the last entry for the same payroll batch and format
            Dim LayoutList As List(Of clsGenericAccrImport.clsFileMapping) = Mappings.ListOF_CustomAccrualImportLayout

            ' Searches backwards and removes only the last entry with the same profile name and
            ' pay group batch; earlier duplicates remain. The new mapping is then appended at the
            ' end.
            For a As Integer = LayoutList.Count - 1 To 0 Step -1
                If LayoutList(a).ProfileName = ForPayrollFormat.ToString Then
                    If LayoutList(a).PayGroupBatch = NewMapping.PayGroupBatch Then
                        LayoutList.RemoveAt(a)
                        Exit For
                    End If
                End If
            Next

            LayoutList.Add(NewMapping)

            ' Each branch reads the current settings for the signed-in user, overwrites their
            ' accrual layouts from LayoutList, and writes them back. Only the storage API used
            ' differs.
            If RunningParallel Then
                Dim ParallelSettings As ObsaTo.Core.Parallel = Nothing
                Dim ParallelSettings2 As ObsaTo.Core.Parallel = Nothing
                _comodSerialise.ReadParallelsAPI2_0(Me, Cloud.Session.modSession.Username, ParallelSettings, ParallelSettings2, False, False)
                modAPIMappingsv2_0.ConvertFromAccrualImportLayout(ParallelSettings.Mappings, LayoutList)
                _comodSerialise.WriteParallelsAPI2_0(Me, Cloud.Session.modSession.Username, ParallelSettings, ParallelSettings2, True)
            Else
                Dim MappingsInfo As ObsaTo.Core.Mappings = Nothing
                Dim API_Mappings As ObsaTo.Core.Mappings = Nothing
                _comodSerialise.ReadMappingsAPI2_0(Me, Cloud.Session.modSession.Username, MappingsInfo, API_Mappings, False)
                modAPIMappingsv2_0.ConvertFromAccrualImportLayout(API_Mappings, LayoutList)
                _comodSerialise.WriteMappingsAPI2_0(Me, Cloud.Session.modSession.Username, MappingsInfo, API_Mappings, True)
            End If

            ' Runs after a successful write. An exception here is also caught and makes the method
            ' return False, even though the settings were already written.
            StartupHelpers.StartupTasks.RunStartupTask()
#End Region
        Catch ex As Exception
            ' Only the exception message is shown; the caller learns of the failure from the False
            ' result.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
        Return True
    End Function


End Class
End Namespace
