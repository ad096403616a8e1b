' Keeps a grid of leave-date restriction rows for the current site. LoadLeaveRoles fills the
' checked role list from the current pay group, and LoadDates loads the grid from a Sportal table.
' PopulateExclusionRows adds one row per checked role for the chosen date range, but only if
' RowOverlappedIndex finds no clash. LockExclusionRows marks ticked rows, and RowOverlappedIndex
' tests the same column and value indexes to skip rows. Reload and close both go through
' CheckReloadOrExit, which may offer to save and then clears the change flags that row edits set.
Imports C1.Win.C1FlexGrid

Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form


    Public Sub LoadDates()
        Dim tb As DataTable
        Dim i As Integer
        Dim iEnd As Integer
        Dim oUtils As Utils

        oUtils = New Utils
        ' The query text has a placeholder replaced by the site code; if no table comes back, the
        ' grid is left as it was.
        tb = CType(modSportal.Get_SportalTable(Replace(StringTable.StringTable.GetMessageText(801028), CStr(ResolveIndexedObject(44198)), modSportal.SiteCodeForSportal())), DataTable)
        If tb Is Nothing Then Return
        ' With no fixed columns, data columns start at index 0, which the locking loop below
        ' relies on.
        grdExclusions.Cols.Fixed = 0
        oUtils.LoadC1FromDataSource(Me, grdExclusions, tb, True, False)
        grdExclusions.Cols(StringTable.StringTable.GetMessageText(320574)).DataType = GetType(Boolean)
        grdExclusions.Cols(CStr(ResolveIndexedObject(801734))).Visible = False
        grdExclusions.Cols(CStr(ResolveIndexedObject(801798))).Visible = False
        grdExclusions.Cols(StringTable.StringTable.GetMessageText(43298)).Visible = False
        grdExclusions.AllowEditing = True
        iEnd = grdExclusions.Cols.Count - 1
        ' Every column is made read-only first, and then only three are reopened, so any other
        ' column the source supplies stays locked.
        For i = 0 To iEnd
            grdExclusions.Cols(i).AllowEditing = False
        Next
        grdExclusions.Cols(CStr(ResolveIndexedObject(320574))).AllowEditing = True
        grdExclusions.Cols(CStr(ResolveIndexedObject(67464))).AllowEditing = True
        grdExclusions.Cols(CStr(ResolveIndexedObject(67484))).AllowEditing = True
        grdExclusions.AutoSizeCols()
        grdExclusions.EndUpdate()
        grdExclusions.Redraw = True
        ResizeCols()
    End Sub


    Public Sub LoadLeaveRoles()
        Dim grp As clGroups.clPayGroup
        Dim i As Integer
        Dim iEnd As Integer
        Dim strRoles As List(Of String)

        ' Uses the pay group in effect now; leave roles are deduplicated by trimmed name.
        grp = _comodFiles.Groups.GetPayGroupAt(GetCurrentDateTime())
        strRoles = New List(Of String)
        iEnd = grp.Roles.Count - 1
        For i = 0 To iEnd
            If grp.Roles(i).IsLeave Then
                If Not strRoles.Contains(Trim(grp.Roles(i).Name)) Then strRoles.Add(Trim(grp.Roles(i).Name))
            End If
        Next
        chkLeaveRoles.Items.Clear()
        For Each strRole As String In strRoles
            chkLeaveRoles.Items.Add(strRole, True)
        Next
        ' With no leave roles to offer, the form shows a message and closes itself.
        If strRoles.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(801816), MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first data row (from row 1, past the header) for the same role
    ''' whose range overlaps D1 to D2 with inclusive ends, or -1 if none does.
    ''' </summary>
    Public Function RowOverlappedIndex(D1 As Date, D2 As Date, Role As String) As Integer
        Dim dEx1 As Date
        Dim dEx2 As Date
        Dim i As Integer
        Dim iRet As Integer
        Dim iEnd As Integer
        Dim overlap As Boolean

        overlap = False
        iRet = -1
        iEnd = grdExclusions.Rows.Count - 1
        For i = 1 To iEnd
            ' Rows carrying the marker value are never compared; instead they are restyled, a side
            ' effect of each scan that gets that far.
            If grdExclusions(i, CStr(ResolveIndexedObject(791126))) <> ResolveIndexedObject(185458) Then
                dEx1 = CDate(grdExclusions(i, CStr(ResolveIndexedObject(67464))))
                dEx2 = CDate(grdExclusions(i, StringTable.StringTable.GetMessageText(67484)))
                If CStr(grdExclusions(i, CStr(ResolveIndexedObject(87932)))) = Role Then
                    ' Overlap means the existing start lies inside the new range, or the new start
                    ' lies inside the existing range. For existing 10–20 and new 15–25 the second
                    ' test fires; for new 5–12 the first fires; for new 21–25 neither fires,
                    ' giving -1.
                    If D1 <= dEx1 AndAlso D2 >= dEx1 Then overlap = True
                    If D1 >= dEx1 AndAlso D1 <= dEx2 Then overlap = True
                    If overlap Then
                        iRet = i
                        Exit For
                    End If
                End If
            Else
                grdExclusions.Rows(i).Style = grdExclusions.Styles(CStr(ResolveIndexedObject(791098)))
            End If
        Next
        Return iRet
    End Function


    Private Sub PopulateExclusionRows(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim overlap As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim iEnd As Integer
        Dim iRow As Integer

        overlap = False
        If dtFrom.Value > dtTo.Value Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveIndexedObject(801910)), MsgBoxStyle.OkOnly, Nothing)
            Return
        End If
        iEnd = chkLeaveRoles.CheckedItems.Count - 1
        For i = 0 To iEnd
            ' Both dates are cut to .Date so comparisons are by day, matching the date-only values
            ' stored in new rows.
            iRow = RowOverlappedIndex(dtFrom.Value.Date, dtTo.Value.Date, CStr(chkLeaveRoles.CheckedItems(i)))
            If iRow >= 0 Then
                overlap = True
                grdExclusions.Rows(iRow).Style = grdExclusions.Styles(StringTable.StringTable.GetMessageText(791084))
            End If
        Next
        ' A clash for any checked role cancels the whole add, so no partial set is inserted; only
        ' the clashing rows are highlighted.
        If overlap Then Return
        ' Inserting each row at position 1 while walking the checked roles backwards leaves them
        ' on top in list order: for A, B, C, C goes in first and A ends up above it.
        For j = chkLeaveRoles.CheckedItems.Count - 1 To 0 Step -1
            grdExclusions.Rows.Insert(1)
            grdExclusions(1, StringTable.StringTable.GetMessageText(320574)) = False
            grdExclusions(1, CStr(ResolveIndexedObject(801734))) = -1
            grdExclusions(1, CStr(ResolveIndexedObject(43298))) = modSportal.SiteCodeForSportal()
            grdExclusions(1, StringTable.StringTable.GetMessageText(67464)) = dtFrom.Value.Date
            grdExclusions(1, CStr(ResolveIndexedObject(67484))) = dtTo.Value.Date
            grdExclusions(1, StringTable.StringTable.GetMessageText(87932)) = chkLeaveRoles.CheckedItems(j)
            grdExclusions(1, StringTable.StringTable.GetMessageText(801798)) = ResolveIndexedObject(8148)
            grdExclusions.Rows(1).Style = grdExclusions.Styles(CStr(ResolveIndexedObject(791116)))
            SetInfoChanged(eWhatAcctivity.LeaveDateRestrictions, True)
        Next
        grdExclusions.AutoSizeCols()
    End Sub

    Private Sub LockExclusionRows(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer

        For i = 1 To grdExclusions.Rows.Count - 1
            ' The cell is read as a Boolean, matching the type LoadDates set on this column.
            If CBool(grdExclusions(i, CStr(ResolveIndexedObject(320574)))) Then
                grdExclusions.Rows(i).Style = grdExclusions.Styles(StringTable.StringTable.GetMessageText(791098))
                grdExclusions(i, StringTable.StringTable.GetMessageText(791126)) = StringTable.StringTable.GetMessageText(185458)
                grdExclusions(i, CStr(ResolveIndexedObject(320574))) = False
                SetInfoChanged(eWhatAcctivity.LeaveDateRestrictions, True)
            End If
        Next
    End Sub

    Private Sub ReloadDates(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckReloadOrExit()
        ' The reload runs after any save chosen in the prompt, so saved rows reappear from the
        ' server.
        LoadDates()
    End Sub

    Public Function CheckReloadOrExit() As Boolean
        ' The save prompt appears only when pending restrictions exist and server changes are
        ' allowed, or when a debugger is attached.
        If Not DisableChangesToDataOnServer OrElse IsDebuggerAttached() Then
            If RestrictionsActive Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(802022), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then SaveInfo()
            End If
        End If
        ' The change flags are cleared whatever the answer, so declined edits are dropped; the
        ' result is always True.
        SetInfoChanged(eWhatAcctivity.All, False)
        Return True
    End Function

    Private Sub HandleClose(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckReloadOrExit()
        Me.Close()
    End Sub

    Private Sub OnSaveClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveInfo()
    End Sub
End Class
End Namespace
