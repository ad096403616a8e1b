' Backs a dialog where optional allowances are edited per role in a FlexGrid and then saved.
' MakeGroupCombo installs the dropdown editors and fills SortedCounts, the map from display text
' back to AllowancePromptType that SetOptionalAllowancesFromGrid relies on, so it must run before
' the grid is read. The edit handlers keep the visibility checkboxes mutually exclusive and copy a
' checkbox change to every row that shares the same group. The OK handler writes the grid into a
' clone of retOptAllowances and either hands it back to the calling screen or stores it in the
' user's settings.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Imports WelroDex.Constants

Namespace WelroDex
Partial Public Class frmOptAllowSettings
    Inherits System.Windows.Forms.Form

#Region "SetupVars"

#End Region


    Public Sub MakeGroupCombo(ByVal GroupNames As List(Of String))
        Dim u As New Utils
        With Me.grdAllowAvail
            Dim ColGroupName As Column = .Cols(ColNames.GroupName)

            ' The caller's list is changed here, so an empty list comes back holding the single
            ' Ungrouped_Secured entry and the dropdown is never empty.
            If GroupNames.Count = 0 Then
                GroupNames.Add(ColNames.Ungrouped_Secured)
            End If

            Dim comboChargeEntities As New ComboBox
            With comboChargeEntities
                .Items.Clear()
                .DropDownStyle = ComboBoxStyle.DropDownList

                For i As Integer = 0 To GroupNames.Count - 1
                    .Items.Add(GroupNames.Item(i))
                Next
            End With

            With ColGroupName
                .DataType = GetType(String)
                .Editor = comboChargeEntities
            End With

            Dim comboType As New ComboBox
            With comboType
                .DropDownStyle = ComboBoxStyle.DropDownList
                u.LoadCombo(comboType, GetType(ObsaTo.Core.AllowancePromptType))
            End With

            .Cols(ColNames.TypeName).Editor = comboType

            ' The keys are the enum names with underscores turned into spaces, so a value named
            ' Ask_Once is keyed as "Ask Once". This lets the grid's type text be turned back into
            ' the enum when saving.
            SortedCounts.Clear()
            Dim roletypes As System.Array = System.Enum.GetValues(GetType(ObsaTo.Core.AllowancePromptType))
            For i As Integer = 0 To roletypes.Length - 1
                Dim sDes As String = System.Enum.GetName(GetType(ObsaTo.Core.AllowancePromptType), roletypes(i))
                sDes = sDes.Replace("_", " ")
                SortedCounts.Add(sDes, roletypes(i))
            Next
        End With
    End Sub

    Public Sub LoadInfo()
        InitialiseAvailGrid()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Rows start at 1 because row 0 of the grid is the header row.
    ''' </summary>
    Public Sub SetOptionalAllowancesFromGrid(ByRef Item As APIIDList(Of OptAllowance))
        Dim lastRow As Integer = Me.grdAllowAvail.Rows.Count - 1
        Dim currentRoleID As Object = Nothing

        Dim i As Integer = 1
        While (i <= lastRow)
            currentRoleID = Me.grdAllowAvail(i, ColNames.RoleName)

            ' An allowance whose Role equals the row's RoleName cell is updated in place.
            ' Otherwise a new one is built and appended at the end of the loop, so a role appears
            ' at most once per save.
            Dim Role As Integer = -1
            For checkRoleExists As Integer = 0 To Item.Count - 1
                If Item(checkRoleExists).Role = currentRoleID Then
                    Role = checkRoleExists
                    Exit For
                End If
            Next

            Dim showAlloc As OptAllowance
            If Role >= 0 Then
                showAlloc = Item.Item(Role)
            Else
                showAlloc = New OptAllowance

            End If

            With showAlloc
                .Enabled = Me.grdAllowAvail(i, "Allowable")
                .Role = Me.grdAllowAvail(i, ColNames.RoleName)
                .Ptype = CType(SortedCounts(Me.grdAllowAvail(i, ColNames.TypeName)), AllowancePromptType)
                .UserTxt = Me.grdAllowAvail(i, ColNames.UserTxt)
                ' Visibility starts as not shown. Enabled gives On_Clock_In and Setascurrent gives
                ' On_Clock_Out; if both are ticked, the later check wins, so clock-out takes
                ' priority.
                .Show = AllowanceVisibility.Do_Not_Show_When_Clocking
                If Me.grdAllowAvail(i, ColNames.Enabled) Then
                    .Show = AllowanceVisibility.On_Clock_In
                End If
                If Me.grdAllowAvail(i, ColNames.Setascurrent) Then
                    .Show = AllowanceVisibility.On_Clock_Out
                End If
                .Grouping = Me.grdAllowAvail(i, ColNames.GroupName)
                .DefVal = Tools.DBValue(Me.grdAllowAvail(i, ColNames.DefaultValue))

                .MinV = Tools.DBValue(Me.grdAllowAvail(i, ColNames.ValMin))
                .MaxV = Tools.DBValue(Me.grdAllowAvail(i, ColNames.ValMax))
                .EffFrom = Me.grdAllowAvail(i, "EffFrom")
                .EffTo = Me.grdAllowAvail(i, ColNames.EffTo)
            End With

            If Role < 0 Then
                Item.Add(showAlloc)
            End If
            i += 1
        End While

        If Debugger.IsAttached Then
            Debugger.Break()
        End If
    End Sub


    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The grid is written into a clone, so retOptAllowances stays untouched until the
        ' role-screen branch replaces it.
        Dim NewOptAllow As New APIIDList(Of OptAllowance)

        If retOptAllowances IsNot Nothing Then
            NewOptAllow = _comodMain.BridatoAPIClone(retOptAllowances)
        End If
        SetOptionalAllowancesFromGrid(NewOptAllow)

        HasChanges = False

        ' When opened from the role screen, the result goes back through retOptAllowances and
        ' NeedsSaving, and nothing is persisted here.
        If fromroleScreen Then
            retOptAllowances = NewOptAllow

            RaiseEvent NeedsSaving()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Dim CurrentSettings As UserSettings = Nothing
            Dim UserSettings As UserSettings = Nothing

            ' Settings are read before OptAllow is changed so the write keeps the user's other
            ' settings. The second read refreshes CurrentSettings, which then feeds both the site
            ' and user settings in memory.
            _comodSerialise.ReadUserSettingsAPI2_0(
                Nothing, WelroDex.Cloud.Session.modSession.Username, CurrentSettings, UserSettings, True, True)
            UserSettings.OptAllow = NewOptAllow
            _comodSerialise.WriteUserSettingsAPI2_0(
                Nothing, Cloud.Session.modSession.Username, CurrentSettings, UserSettings, True, True)
            _comodSerialise.ReadUserSettingsAPI2_0(
                Nothing, WelroDex.Cloud.Session.modSession.Username, CurrentSettings, UserSettings, True, True)
            _comodFiles.SiteSettings.OptAllow = AllowanceHelpers.AllowanceUtils.ToRecordList(CurrentSettings.OptAllow)
            _comodFiles.UserSettings = CurrentSettings
        End If
    End Sub

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty answer or a name already in the list leaves the combo unchanged. Otherwise the
        ' group dropdown is rebuilt with the new name.
        Dim strGroup As String = Helpers2.SkinModule.PromptInput("Enter the name of the new group", ColNames.GroupName, "")
        If strGroup <> "" Then
            If Not GroupNames.Contains(strGroup) Then
                GroupNames.Add(strGroup)
                MakeGroupCombo(GroupNames)
            End If
        End If
    End Sub

    Private Sub GridBeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' Columns 0 and 1 cannot be edited.
        If e.Col <= 1 Then e.Cancel = True

    End Sub

    Public Function RowsForGroup(ByVal GroupName As String) As List(Of Row)
        Dim groupRows As New List(Of Row)
        ' An empty group name matches no rows, so ungrouped rows are never gathered as a group.
        If GroupName = "" Then
        Else
            For i As Integer = 1 To grdAllowAvail.Rows.Count - 1
                If grdAllowAvail(i, ColNames.GroupName) = GroupName Then groupRows.Add(grdAllowAvail.Rows(i))
            Next
        End If
        Return groupRows
    End Function

    ''' <summary>
    ''' Show, Enabled and Setascurrent act as one exclusive choice: the other two are cleared, then
    ''' the chosen column gets Value. Any other column name leaves the rows untouched.
    ''' </summary>
    Public Sub SetRowsForGroupToValue(ByVal RowList As List(Of Row), ByVal ForColName As String, ByVal Value As Boolean)
        If ForColName = ColNames.Show Then
            For Each Rw As Row In RowList
                Rw(ColNames.Enabled) = False
                Rw(ColNames.Setascurrent) = False
                Rw(ForColName) = Value
            Next
        ElseIf ForColName = ColNames.Enabled Then
            For Each Rw As Row In RowList
                Rw(ColNames.Setascurrent) = False
                Rw(ColNames.Show) = False
                Rw(ForColName) = Value
            Next
        ElseIf ForColName = ColNames.Setascurrent Then
            For Each Rw As Row In RowList
                Rw(ColNames.Enabled) = False
                Rw(ColNames.Show) = False
                Rw(ForColName) = Value
            Next
        End If
    End Sub

    Private Sub GridAfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim sCurretSelCol As String

        With Me.grdAllowAvail
            sCurretSelCol = .Cols(e.Col).Name
            If sCurretSelCol = "Allowable" Then
                HasChanges = True
            End If
            ' Only Enabled and Setascurrent edits spread to other rows; an Allowable edit just
            ' marks the form changed.
            If Not {ColNames.Enabled, ColNames.Setascurrent}.ToList.Contains(sCurretSelCol) Then
                Exit Sub
            End If

            ' Example: ticking Enabled on a row in a group of three rows sets Enabled and clears
            ' Setascurrent and Show on all three. An ungrouped row changes only itself.
            Dim sGName As String = CStr(.Item(e.Row, ColNames.GroupName).ToString)
            Dim RowList As List(Of Row) = RowsForGroup(sGName)
            If sGName = "" Then
                RowList.Clear()
                RowList.Add(.Rows(e.Row))
            End If
            Dim valSelectedCheckBox As Object = .Item(e.Row, e.Col)
            SetRowsForGroupToValue(RowList, .Cols(e.Col).Name, CBool(valSelectedCheckBox))
            HasChanges = True
        End With

        grdAllowAvail.AutoSizeCol(e.Col)
    End Sub
End Class
End Namespace
