' The form shows one of two sets of panels and buttons, depending on whether a capture is in
' progress, before it loads its data and applies the layout. It also fills the allowance grid with
' one row per pay-group role, using the saved allowance definition for that role when one exists.
' GroupNames is reset on each grid build and collects every grouping found. That list feeds the
' group combo before the after-edit handler is attached and the row selection is refreshed.
Imports ObsaTo.Core

Namespace WelroDex
    Partial Public Class frmOptAllowSettings
        Inherits Form

        ''' <summary>
        ''' Control order matters here: skinning and panel choice come first, then LoadInfo, and
        ''' ControlLayout.Apply runs last over the final set of visible controls.
        ''' </summary>
        Private Sub ApplyFormLayout(sender As Object, e As EventArgs)
            ' Skinning and fitting to the screen are skipped in the designer and while a capture
            ' is in progress, so the two paths never both style the form.
            If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) AndAlso Not AppSettings.ControlHelpers.CaptureInProgress Then
                Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
            End If
            If AppSettings.ControlHelpers.CaptureInProgress Then
                AppSettings.ControlHelpers.ReplaceTitleBar(Me)
            End If
            ' The two panel sets are kept mutually exclusive: the legacy panels show only during a
            ' capture, and pnlbottom and TopButtonPanel2 show otherwise.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                AppSettings.ControlHelpers.ApplyRoundedCorners(Me)
                pnlbottom.Visible = False
                TopButtonPanel2.Visible = False
                LegacyTopButtonPanel.Visible = True
                LegacyBottomPanel.Visible = True
                ' Each call pairs a control with its counterpart, and the grid gets the rebrand
                ' style, only on the capture path.
                AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
                AppSettings.ControlHelpers.ReplaceControl(btnDone, nbtSave)
                AppSettings.ControlHelpers.ReplaceControl(btnNewGroup, nbtnNewGroup)
                AppSettings.ControlHelpers.ReplaceControl(btnPreview, nbtnPreview)
                AppSettings.ControlHelpers.ReplaceControl(chkShowDisabled, nchkShowDisabled)
                AppSettings.ControlHelpers.ApplyRebrandFlexGridStyle(grdAllowAvail)
            Else
                pnlbottom.Visible = True
                TopButtonPanel2.Visible = True
                LegacyTopButtonPanel.Visible = False
                LegacyBottomPanel.Visible = False
            End If
            LoadInfo()
            ControlTools.ControlLayout.Apply(Me)
        End Sub

        ''' <summary>
        ''' The grid rows are built in a DataTable whose column defaults fill any value that neither
        ''' the role nor a saved definition supplies.
        ''' </summary>
        Public Sub InitialiseAvailGrid()
            Dim mydt As New DataTable
            With mydt
                With .Columns.Add
                    .ColumnName = "fGrp"
                    .DataType = GetType(Long)
                    .DefaultValue = 0
                End With
                With .Columns.Add
                    .ColumnName = "Active"
                    .DataType = GetType(Boolean)
                    .DefaultValue = True
                End With
                With .Columns.Add
                    .ColumnName = "Role"
                    ' Role and Agency set no DataType, so they are String columns.
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    .ColumnName = "Agency"
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    .ColumnName = "EffFrom"
                    ' Now is read once when the table is built, so every new row gets that same
                    ' start moment, and EffTo defaults to exactly ten years after it.
                    .DefaultValue = Now
                    .DataType = GetType(DateTime)
                End With
                With .Columns.Add
                    .ColumnName = "EffTo"
                    .DefaultValue = Now.AddYears(10)
                    .DataType = GetType(DateTime)
                End With
                With .Columns.Add
                    .ColumnName = "Name"
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    .ColumnName = "Type"
                    .DefaultValue = "Yes/No"
                End With
                ' DefVal has neither a type nor a default, so it is a String column left empty
                ' unless a saved definition sets it.
                .Columns.Add.ColumnName = "DefVal"
                With .Columns.Add
                    .ColumnName = "MinV"
                    .DefaultValue = 0
                    .DataType = GetType(Integer)
                End With
                With .Columns.Add
                    .ColumnName = "MaxV"
                    .DefaultValue = 999
                    .DataType = GetType(Integer)
                End With
                With .Columns.Add
                    .ColumnName = "Web"
                    .DataType = GetType(Boolean)
                    .DefaultValue = False
                End With
                With .Columns.Add
                    .ColumnName = "CO"
                    .DataType = GetType(Boolean)
                    .DefaultValue = False
                End With
                With .Columns.Add
                    .ColumnName = "Def"
                    .DataType = GetType(Boolean)
                    .DefaultValue = False
                End With
            End With

            ' Roles come from the pay group in effect at the current moment.
            Dim roles As List(Of clGroups.clRole) = AllowanceHelpers.AllowanceUtils.GetOptAllowanceGroupRoles(_comodFiles.Groups.GetPayGroupAt(Now))
            Dim oAllowances As APIIDList(Of OptAllowance) = retOptAllowances
            ' GroupNames starts again with a single entry on every call, so groupings from an
            ' earlier build do not carry over.
            GroupNames = {"NYAW"}.ToList

            Dim dr As DataRow
            Dim agencyName As String
            Dim AllowanceDef As OptAllowance

            For j As Integer = 0 To roles.Count - 1
                ' A role whose name already has a row is skipped, so duplicate role names give one
                ' row. The name is passed through Tools.EscapeSql before it goes into the filter
                ' expression.
                If mydt.Select("Role = '" & Tools.EscapeSql(roles(j).Name) & "'").Length <= 0 Then
                    dr = mydt.NewRow
                    agencyName = roles(j).Name
                    Dim role As clGroups.clRole = roles(j)
                    dr("fGrp") = 0
                    dr("Role") = roles(j).Name
                    AllowanceDef = AllowanceHelpers.AllowanceUtils.FindByRole(oAllowances, agencyName)
                    dr("Agency") = roles(j).Name
                    ' Type starts as the Yes/No description, or the number-input description when
                    ' the role is flagged for input. A saved definition then replaces it.
                    dr("Type") = GetPromptTypeDescription(AllowancePromptType.Yes_Or_No)
                    If role.OptAllowanceIsInput Then
                        dr("Type") = GetPromptTypeDescription(AllowancePromptType.Number_Input)
                    End If
                    dr("Name") = ""

                    ' A matching saved definition overrides the role-based defaults, including
                    ' Agency, which takes the definition's UserTxt.
                    If AllowanceDef IsNot Nothing Then
                        dr("fGrp") = AllowanceDef.API_ID
                        dr("Active") = AllowanceDef.Enabled
                        dr("Agency") = AllowanceDef.UserTxt
                        dr("Type") = GetPromptTypeDescription(AllowanceDef.Ptype)
                        ' Web and CO compare the same Show value against two different settings,
                        ' so at most one is True. For example, On_Clock_In gives Web True and CO
                        ' False.
                        dr("Web") = (AllowanceDef.Show = AllowanceVisibility.On_Clock_In)
                        dr("CO") = (AllowanceDef.Show = AllowanceVisibility.On_Clock_Out)
                        dr("Def") = False
                        dr("Name") = AllowanceDef.Grouping
                        dr("DefVal") = AllowanceDef.DefVal
                        dr("MinV") = AllowanceDef.MinV
                        dr("MaxV") = AllowanceDef.MaxV
                        dr("EffFrom") = AllowanceDef.EffFrom
                        dr("EffTo") = AllowanceDef.EffTo
                        ' Each grouping is added once, so the combo lists no repeats.
                        If Not GroupNames.Contains(AllowanceDef.Grouping) Then
                            GroupNames.Add(AllowanceDef.Grouping)
                        End If
                    End If

                    ' This compares against the Yes/No display text. Yes/No rows drop any default
                    ' value and reset the limits to the column defaults, 0 and 999, so saved
                    ' numeric limits are not carried on such rows.
                    If dr("Type") = GetPromptTypeDescription(AllowancePromptType.Yes_Or_No) Then
                        dr("DefVal") = Nothing
                        dr("MinV") = 0
                        dr("MaxV") = 999
                    End If
                    mydt.Rows.Add(dr)
                End If
            Next

            ' Redraw stays off while the table is bound and the columns are configured, and is
            ' turned back on only at the end.
            With grdAllowAvail
                .Redraw = False
                .DataSource = mydt
                .Cols("Role").AllowEditing = False
                ' Hidden columns stay in the bound table, so their values stay on each row even
                ' though they are not shown.
                .Cols("fGrp").Visible = False
                .Cols("DefVal").Visible = False
                .Cols("MinV").Visible = False
                .Cols("MaxV").Visible = False
                .Cols("MinV").Format = "0"
                .Cols("MaxV").Format = "0"
                .Cols("EffFrom").Format = "dd-MMM-yyyy"
                .Cols("EffTo").Format = "dd-MMM-yyyy"
                .Cols("Def").Visible = False
                ' The combo gets the GroupNames collected above, including the starting entry.
                MakeGroupCombo(GroupNames)
                .AutoSizeCols()
                ' Removing the handler before adding it keeps a single subscription when the grid
                ' is built again.
                RemoveHandler .AfterEdit, AddressOf GridAfterEdit
                AddHandler .AfterEdit, AddressOf GridAfterEdit
                ' The call runs with the check box as sender and Nothing for the event arguments.
                ' It comes after binding, so it acts on the newly bound rows.
                UpdateGridRowSelection(chkShowDisabled, Nothing)
                .Redraw = True
            End With
        End Sub
    End Class
End Namespace
