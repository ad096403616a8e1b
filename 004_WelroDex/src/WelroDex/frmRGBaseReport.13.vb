' Prints the report grid in temporary print colours, saves the grid's layout and the form's field
' values as a named custom report, and copies field values between controls and a name/value list.
' btnPrint_Click recolours the shared total styles and outline node rows, hides the filter row,
' prints through clGridPrint, then puts back the view colours. SaveCustomReport either overwrites
' the selected custom report or creates a new one, stores column order and sort, and can store
' field values from GetValuesForControls. After saving it reloads the report and calls TellParent
' so open group forms refresh. SetValuesForControls is the reverse of GetValuesForControls,
' walking the same control tree.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits Form

    Public Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim filterRowShown As Boolean
        ' The form is disabled for the whole print and is enabled again only at the end, after the
        ' view colours are restored.
        EnableMe(False)
        Dim styleNames As List(Of String) = New String() {StringResources2.StringTable.GetMessageText(35890), StringResources2.StringTable.GetMessageText(35868), StringResources2.StringTable.GetMessageText(527410), StringResources2.StringTable.GetMessageText(527432), StringResources2.StringTable.GetMessageText(527454), StringResources2.StringTable.GetMessageText(527476)}.ToList()
        Try
            ' The flag is kept so that the restore step further down unhides row 1 only if this
            ' method hid it.
            filterRowShown = _ReportGroup.FilterRow
            If filterRowShown Then
                ReportGrid.Rows(1).Visible = False
            End If
            For styleIndex As Integer = 0 To styleNames.Count - 1
                ' Grid styles are shared objects, so changing a style recolours every cell that
                ' uses it, not just one row.
                ReportGrid.Styles(styleNames(styleIndex)).BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenPrintTotalBackColor)
                ReportGrid.Styles(styleNames(styleIndex)).ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenPrintTotalTextColor)
            Next
            For rowIndex As Integer = 0 To ReportGrid.Rows.Count - 1
                ' Outline node rows may carry their own style reference, so each one is pointed
                ' back at the first listed style to pick up the recoloured version.
                If ReportGrid.Rows(rowIndex).IsNode Then
                    ReportGrid.Rows(rowIndex).Style = ReportGrid.Styles(StringResources2.StringTable.GetMessageText(35890))
                End If
            Next
            Call New clGridPrint(ReportGrid, Me.Text, lblReportId.Text, _reportInfo.Landscape, False, GridActions.PageBreaksColNames, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, _reportInfo.ShrinkToFit, _reportInfo.ColsToRepeatonOverflow).Print()
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try
        ' This restore runs after the Catch, so the filter row and view colours come back even
        ' when printing throws and the error is shown in a message.
        If filterRowShown Then
            ReportGrid.Rows(1).Visible = True
        End If

        For styleIndex As Integer = 0 To styleNames.Count - 1
            ReportGrid.Styles(styleNames(styleIndex)).BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalBackColor)
            ReportGrid.Styles(styleNames(styleIndex)).ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalTextColor)
        Next
        ' This repeats the node pass so node rows pick up the view colours again.
        For rowIndex As Integer = 0 To ReportGrid.Rows.Count - 1
            If ReportGrid.Rows(rowIndex).IsNode Then
                ReportGrid.Rows(rowIndex).Style = ReportGrid.Styles(StringResources2.StringTable.GetMessageText(35890))
            End If
        Next
        EnableMe(True)
    End Sub

    Private Sub SaveCustomReport(sender As Object, e As EventArgs)
        Dim reportName As String = ""
        Dim selectedValue As Object = cmbCustomReports.SelectedValue
        ' Index 0 never counts as an existing custom report. Any other selection is overwritten
        ' only if the user answers Yes; a No falls through to the new-name prompt.
        If cmbCustomReports.SelectedIndex > 0 Then
            Dim question As String = StringResources2.StringTable.GetMessageText(546706) & cmbCustomReports.Text
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, question, MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                reportName = CStr(cmbCustomReports.SelectedValue)
            Else
                reportName = ""
            End If
        End If

        Dim customReport As clCustomReportsList.clCustomReport
        If reportName <> "" Then
            ' The entry is found by the combo's custom id, not by its display text.
            Dim reportIndex As Integer = CustomReports.indexofCustomId(CStr(cmbCustomReports.SelectedValue))
            customReport = CustomReports(reportIndex)
        Else
            ' The prompt's default answer is the base report name. An empty answer, including a
            ' cancel that returns "", saves nothing.
            reportName = Helpers2.SkinModule.PromptInput(StringResources2.StringTable.GetMessageText(546796), StringResources2.StringTable.GetMessageText(546842), BaseReportName)
            If reportName = "" Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(546874), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            customReport = New clCustomReportsList.clCustomReport(BaseReportId, BaseReportName, reportName, Me.GetType().FullName)
            customReport.BaseReportId = BaseReportId
            customReport.BaseReportName = BaseReportName
            customReport.CustomReportName = reportName
            ' The new report is added to the list before SaveCustomReports runs, so the save
            ' includes it.
            CustomReports.Add(customReport)
        End If

        Dim report As clCustomReportsList.clCustomReport = customReport
        report.AllowSharing = chkShareWithOthers.Checked
        ' The saved report holds the object returned by CloneMe, not GridActions itself, and the
        ' column loop below writes into that stored object.
        report.SavedReportInfo = CType(GridActions.CloneMe(), clGRidActions)
        Dim actions As clGRidActions = report.SavedReportInfo
        ' Sequence records each column's current on-screen position. For example, a column the
        ' user dragged to position 3 is saved with Sequence 3 and that column's current Sort.
        For colIndex As Integer = 0 To ReportGrid.Cols.Count - 1
            If actions.ColAction.ContainsKey(ReportGrid.Cols(colIndex).Name) Then
                Dim colInfo As clGRidActions.ClColumnProperties = actions.ColInfo(ReportGrid.Cols(colIndex).Name)
                colInfo.Sequence = colIndex
                colInfo.ColSort = ReportGrid.Cols(colIndex).Sort
            Else
                ' Grid columns not yet known to the actions are added with default settings, so
                ' every grid column gets a Sequence.
                Dim newCol As clGRidActions.ClColumnProperties = actions.addColumn(ReportGrid.Cols(colIndex).Name, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                newCol.Sequence = colIndex
                newCol.ColSort = ReportGrid.Cols(colIndex).Sort
            End If
        Next
        actions = Nothing
        ' If values are not to be kept, an empty list is stored, so no stale field values from an
        ' earlier save stay on an overwritten report.
        If chkSaveValues.Checked Then
            report.SelectionPreferences = GetValuesForControls(Me)
        Else
            report.SelectionPreferences = New clUnSortedList(Of String, String)()
        End If
        report = Nothing

        Dim saved As Boolean = CustomReports.SaveCustomReports(ReportIdentifier, UserName, customReport, StringResources2.StringTable.GetMessageText(23702))
        ' A non-empty LastNewId means the save produced a new id. The reload then selects it
        ' instead of the value captured before saving.
        If CustomReports.LastNewId <> "" Then
            selectedValue = CustomReports.LastNewId
        End If
        LoadCustomReportID = CStr(selectedValue)
        LoadCustomReportInfo()
        TellParent()
        If saved Then
            Dim message As String = StringResources2.StringTable.GetMessageText(546914) & reportName
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, message, MsgBoxStyle.OkOnly, StringResources2.StringTable.GetMessageText(547018))
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(547044), MsgBoxStyle.OkOnly, StringResources2.StringTable.GetMessageText(5122))
        End If
    End Sub

    ''' <summary>
    ''' Walks the control tree through late-bound property reads whose names come from the message
    ''' table. It skips FlexGroupControl, uctGroupCheck and forms that are not top-level.
    ''' </summary>
    Public Sub SetValuesForControls(FromControl As Object, ValueList As clUnSortedList(Of String, String))
        Try
            For Each ctl As Object In CallByName(FromControl, StringResources2.StringTable.GetMessageText(27286), CallType.Get)
                If Not TypeOf ctl Is FlexGroupControl AndAlso Not TypeOf ctl Is uctGroupCheck Then
                    If Not TypeOf ctl Is Form OrElse CType(ctl, Form).TopLevel Then
                        ' Each control has its own empty Catch, so one failing control is skipped
                        ' without stopping the walk over its siblings.
                        Try
                            ' A control with one or more children is treated as a container and
                            ' recursed into. Only controls without children receive values.
                            If CallByName(CallByName(ctl, StringResources2.StringTable.GetMessageText(27632), CallType.Get), StringResources2.StringTable.GetMessageText(26208), CallType.Get) > 0 Then
                                SetValuesForControls(ctl, ValueList)
                            ElseIf CType(ctl, Control).Name <> "" Then
                                ' An exact Name match is tried first; the case-insensitive
                                ' fallback below runs only when no key equals the Name.
                                If ValueList.ContainsKey(CType(ctl, Control).Name) Then
                                    If TypeOf ctl Is TextBox Then
                                        CType(ctl, TextBox).Text = ValueList(CType(ctl, Control).Name)
                                    ElseIf TypeOf ctl Is CheckBox Then
                                        ' CBool expects "True"/"False", the strings
                                        ' GetValuesForControls writes for check boxes and radio
                                        ' buttons.
                                        CType(ctl, CheckBox).Checked = CBool(ValueList(CType(ctl, Control).Name))
                                    ElseIf TypeOf ctl Is RadioButton Then
                                        CType(ctl, RadioButton).Checked = CBool(ValueList(CType(ctl, Control).Name))
                                    End If
                                Else
                                    ' The fallback compares a second late-bound property with
                                    ' every key, ignoring case. For example, key "fromdate"
                                    ' matches a value of "FromDate". Every matching key is applied
                                    ' in turn, so the last match wins.
                                    Dim tagText As String = CallByName(ctl, StringResources2.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper()
                                    For keyIndex As Integer = 0 To ValueList.Keys.Count - 1
                                        Dim key As String = ValueList.Keys(keyIndex)
                                        If ValueList.Keys(keyIndex).ToUpper() = tagText Then
                                            If TypeOf ctl Is TextBox Then
                                                CType(ctl, TextBox).Text = ValueList(key)
                                            ElseIf TypeOf ctl Is CheckBox Then
                                                CType(ctl, CheckBox).Checked = CBool(ValueList(key))
                                            ElseIf TypeOf ctl Is RadioButton Then
                                                CType(ctl, RadioButton).Checked = CBool(ValueList(key))
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects TextBox text and CheckBox/RadioButton checked states as "True"/"False", keyed only
    ''' by control Name. It skips the same controls as SetValuesForControls.
    ''' </summary>
    Public Function GetValuesForControls(FromControl As Object) As clUnSortedList(Of String, String)
        Dim result As New clUnSortedList(Of String, String)()
        Try
            For Each ctl As Object In CallByName(FromControl, StringResources2.StringTable.GetMessageText(27286), CallType.Get)
                If Not TypeOf ctl Is FlexGroupControl AndAlso Not TypeOf ctl Is uctGroupCheck Then
                    If Not TypeOf ctl Is Form OrElse CType(ctl, Form).TopLevel Then
                        Try
                            If CallByName(CallByName(ctl, StringResources2.StringTable.GetMessageText(27632), CallType.Get), StringResources2.StringTable.GetMessageText(26208), CallType.Get) > 0 Then
                                Dim childValues As clUnSortedList(Of String, String) = GetValuesForControls(ctl)
                                ' Child results are appended in their own order, so nested fields
                                ' come out depth-first in the order of the child list.
                                If childValues.Count() > 0L Then
                                    For valueIndex As Long = 0L To childValues.Count() - 1L
                                        result.Add(childValues.Keys(CInt(valueIndex)), childValues.Values(CInt(valueIndex)))
                                    Next
                                End If
                            ElseIf CType(ctl, Control).Name <> "" Then
                                If TypeOf ctl Is TextBox Then
                                    result.Add(CType(ctl, Control).Name, CType(ctl, TextBox).Text)
                                ElseIf TypeOf ctl Is CheckBox Then
                                    result.Add(CType(ctl, Control).Name, CType(ctl, CheckBox).Checked.ToString())
                                ElseIf TypeOf ctl Is RadioButton Then
                                    result.Add(CType(ctl, Control).Name, CType(ctl, RadioButton).Checked.ToString())
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' Errors are swallowed, so a failure part-way returns whatever was collected before it.
        Return result
    End Function

    Sub TellParent()
        Dim ctlControl As Object
        For Each ctlControl In My.Application.OpenForms
            ' The match is on the exact runtime type name, and ReLoadControlsInFrm is called
            ' late-bound on each open form that matches.
            If ctlControl.GetType.Name = "FlexGroupControl" Then
                ctlControl.ReLoadControlsInFrm()
            End If
        Next
        ' Reactivating afterwards brings this form back to the front after the other forms reload.
        Me.Activate()
    End Sub

End Class
End Namespace
