' Fills the shift popup's four grids (paid, roster, clock and log book) from shift data already
' held in the form's fields. LoadData turns off redraw on every grid, calls InitGrids, and then
' runs one section per flag. Roster and paid splits are read late-bound from ShiftRef objects
' through CallByName, using property names taken from the string table. Clock marks come from the
' paid splits' Clocks array, and log book rows come from a DataTable bound as the grid's data
' source. Optional columns are shown only when at least one row has a value, and redraw is
' switched back on at the end.
Imports WelroDex.frmTSMain
Imports ObsaTo
Imports WelroDex.Cloud.Session
Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form


    Public Sub LoadData()
        ' The same array is used here to suspend redraw and in the last loop to restore it, so a
        ' grid added to the form must be added here as well.
        Dim dayGrids() As NewFlexGrid = {grdPaid, grdRoster, grdClock, grdLogBook}
        Dim i As Integer
        Dim p As Integer

        Dim ColStart As New DateTime
        Dim ColEnd As New DateTime

        ' Redraw stays off while rows are appended, so the grids repaint once at the end instead
        ' of after every row.
        For i = 0 To dayGrids.Length - 1
            dayGrids(i).Redraw = False
        Next

        ' Every section below appends rows with Rows.Add and addresses cells by colNames keys, so
        ' InitGrids must have built the columns first.
        InitGrids()

        If _hasRosterShift Then

            ' ShiftRef is an untyped object, and all its members are reached through CallByName
            ' with names from the string table, so a wrong name fails only at run time.
            Dim rosterRef As Object = _rosterSplits.ShiftRef
            Dim showRole As Boolean = False

            ' The upper bound is a count read from a nested property, minus one. A count of zero
            ' gives no roster rows.
            For rIdx As Object = 0 To CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(26208), CallType.Get) - 1

                ColStart = CDate(CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(814472), CallType.Get))
                ColEnd = CDate(CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(304380), CallType.Get))

                ' Null or empty values become "", so the Trim test below and the cell value are
                ' always plain strings.
                Dim rRole As String = CStr(If(String.IsNullOrEmpty(CStr(CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(304398), CallType.Get))), "", CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(304398), CallType.Get)))
                Dim rOptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = CType(CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(304426), CallType.Get), List(Of ObsaTo.Core.OptAllowance.Input))

                ' showRole only ever changes from False to True, so it ends up True if any split
                ' has a non-blank role.
                If Trim(rRole) <> "" Then showRole = True

                Dim rDept As String = ""
                ' The department is read only when departments are in use. Otherwise rDept stays
                ' "" and the DEPT cell is left unset.
                If _comodFiles.Depts.Use Then
                    rDept = CStr(If(String.IsNullOrEmpty(CStr(CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(44968), CallType.Get))), "", CallByName(CallByName(rosterRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, rIdx), StringResources2.StringTable.GetMessageText(44968), CallType.Get)))
                End If

                With grdRoster.Rows.Add
                    .Item(colNames.START_TIME) = ColStart
                    .Item(colNames.END_TIME) = ColEnd
                    If _comodFiles.Depts.Use Then .Item(colNames.DEPT) = rDept
                    .Item(colNames.ROLE) = rRole
                    If OptAllowVisible Then
                        ' The allowance cell text is built from this split's allowance list
                        ' together with the user's allowance settings.
                        .Item(colNames.OPTALLOW) = AllowanceHelpers.AllowanceUtils.BuildAllowanceText(rOptAllow, _comodFiles.UserSettings.OptAllow)
                    End If
                End With

                ' This runs on every pass, but because showRole never returns to False, the last
                ' pass leaves the column visible exactly when some split had a role.
                grdRoster.Cols(colNames.ROLE).Visible = showRole
            Next

            grdRoster.AutoSizeCols()

            If OptAllowVisible Then
                ' The width is set after AutoSizeCols so the autosize does not undo it.
                ' AutoSizeRows then gives the narrower allowance text its row height.
                grdRoster.Cols(colNames.OPTALLOW).Width = 200
                grdRoster.AutoSizeRows()
            End If

        End If

        If _hasPaidShift Then

            Dim paidRef As Object = _paidSplits.ShiftRef
            Dim showPaidRole As Boolean = False

            For paidIdx As Object = 0 To CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(26208), CallType.Get) - 1

                Dim pStart As DateTime = CDate(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(814472), CallType.Get))
                Dim pEnd As DateTime = CDate(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(304380), CallType.Get))

                Dim pRole As String = CStr(If(String.IsNullOrEmpty(CStr(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(304398), CallType.Get))), "", CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(304398), CallType.Get)))
                ' The second role value is read only as a fallback for the one above.
                Dim pRoleAlt As String = CStr(If(String.IsNullOrEmpty(CStr(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(159914), CallType.Get))), "", CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(159914), CallType.Get)))
                Dim pDept As String = ""
                Dim pOptAllow As List(Of ObsaTo.Core.OptAllowance.Input) = CType(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(304426), CallType.Get), List(Of ObsaTo.Core.OptAllowance.Input))

                If _comodFiles.Depts.Use Then
                    pDept = CStr(If(String.IsNullOrEmpty(CStr(CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(44968), CallType.Get))), "", CallByName(CallByName(paidRef, StringResources2.StringTable.GetMessageText(304410), CallType.Get, paidIdx), StringResources2.StringTable.GetMessageText(44968), CallType.Get)))
                End If

                With grdPaid.Rows.Add
                    .Item(colNames.START_TIME) = pStart
                    .Item(colNames.END_TIME) = pEnd
                    If _comodFiles.Depts.Use Then .Item(colNames.DEPT) = pDept
                    ' The primary role wins, and the alternate is used only when it is blank. For
                    ' example, primary "" and alternate "X" shows "X".
                    .Item(colNames.ROLE) = If(pRole = "", pRoleAlt, pRole)
                    ' This reads back the cell just written, so either role source can make the
                    ' column visible.
                    If .Item(colNames.ROLE) <> "" Then showPaidRole = True
                    If OptAllowVisible Then
                        .Item(colNames.OPTALLOW) = AllowanceHelpers.AllowanceUtils.BuildAllowanceText(pOptAllow, _comodFiles.UserSettings.OptAllow)
                    End If
                End With
            Next

            grdPaid.Cols(colNames.ROLE).Visible = showPaidRole
            grdPaid.AutoSizeCols()

            If OptAllowVisible Then
                grdPaid.Cols(colNames.OPTALLOW).Width = 200
                grdPaid.AutoSizeRows()
            End If

        End If

        ' The clock grid depends on _hasPaidSplits, not _hasPaidShift, so it can be filled even
        ' when the paid grid is not.
        If _hasPaidSplits Then

            Dim clocks As RosterStripAPIv2_0.ClockMark() = _paidSplits.Clocks
            Dim cIn As Boolean
            Dim rTime As Date
            Dim cDept As Boolean = False
            Dim cRole As Boolean = False
            Dim cLoc As Boolean = False


            p = 0
            While p <= clocks.Length - 1

                rTime = clocks(p).Time.ToDate(Now, False)
                cIn = clocks(p).IsClockIn

                Dim Lat As Single
                Dim Lon As Single
                Dim MobManual As String
                Dim isMobile As Boolean
                Dim isMobileManual As Boolean
                Dim role As String
                Dim dept As String = ""
                Dim optAllow As List(Of ObsaTo.Core.OptAllowance.Input)

                isMobile = clocks(p).IsMobile
                Dim aClockTime As DateTime = clocks(p).Time
                isMobileManual = clocks(p).IsMobileManual
                role = If(String.IsNullOrEmpty(clocks(p).Role), "", clocks(p).Role)
                optAllow = clocks(p).Opt

                ' Coordinates are kept only for mobile marks that are not manual. Every other mark
                ' gets 0 for both.
                Lat = If(isMobile = True AndAlso isMobileManual = False, clocks(p).GPSx, 0)
                Lon = If(isMobile = True AndAlso isMobileManual = False, clocks(p).GPSy, 0)
                ' Mobile marks start from their manual location text, which a street address found
                ' below may replace.
                MobManual = If(isMobile = True, clocks(p).MobileManualLocation, "")

                If _comodFiles.Depts.Use Then
                    dept = If(String.IsNullOrEmpty(clocks(p).Department), "", clocks(p).Department)
                End If

                If dept <> "" Then cDept = True
                If role <> "" Then cRole = True

                With grdClock.Rows.Add
                    .Item(colNames.Clock_TIME) = rTime
                    .Item(colNames.Clock_IN) = If(cIn = True, "IN", "OUT")
                    ' The DEPT cell needs departments in use and the department prompt enabled,
                    ' while cDept above is set whenever the mark has a department.
                    If _comodFiles.Depts.Use AndAlso ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() Then
                        .Item(colNames.DEPT) = dept
                    End If

                    If OptAllowVisible Then
                        .Item(colNames.OPTALLOW) = AllowanceHelpers.AllowanceUtils.BuildAllowanceText(optAllow, _comodFiles.UserSettings.OptAllow)
                    End If

                    If ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then .Item(colNames.ROLE) = role

                    If isMobile = True Then

                        If isMobileManual = False Then
                            ' GetStreetAddress turns the coordinates into an address. An empty
                            ' result keeps the manual text and leaves the cell unstyled.
                            Dim address As String = GetStreetAddress(Lat, Lon)
                            If address <> "" Then
                                MobManual = address
                                ' The row's UserData keeps latitude and longitude joined by a
                                ' separator from the string table, so the coordinates stay with
                                ' the row beside the address text.
                                .UserData = Lat.ToString() & StringResources2.StringTable.GetMessageText(21468) & Lon.ToString()

                                ' Inside the With block the new row is the last one, so Count - 1
                                ' points at the row being filled.
                                Dim lastRow As Integer = grdClock.Rows.Count - 1
                                Dim locCol As Integer = grdClock.Cols.IndexOf(colNames.Clock_MobileLoc)

                                If Not grdClock.Styles.Contains(StringResources2.StringTable.GetMessageText(814494)) Then
                                    ' The link style copies the Normal style, then adds underline
                                    ' and blue text.
                                    grdClock.Styles.Add(StringResources2.StringTable.GetMessageText(814502), grdClock.Styles.Normal)
                                    Dim linkStyle As C1.Win.C1FlexGrid.CellStyle = grdClock.Styles(StringResources2.StringTable.GetMessageText(814502))
                                    linkStyle.Font = New Font(linkStyle.Font, FontStyle.Underline)
                                    linkStyle.ForeColor = Color.Blue
                                End If

                                grdClock.SetCellStyle(lastRow, locCol, grdClock.Styles(StringResources2.StringTable.GetMessageText(814502)))
                            End If
                        End If

                        ' The location cell is written for every mobile mark, even when it is
                        ' empty, and any mobile mark makes the location column eligible to show.
                        .Item(colNames.Clock_MobileLoc) = MobManual
                        cLoc = True

                    End If

                End With

                p = p + 1

            End While

            ' Each visibility is changed only when its prompt or setting is on. Otherwise the
            ' column keeps whatever InitGrids gave it.
            If ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() Then grdClock.Cols(colNames.DEPT).Visible = cDept
            If ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then grdClock.Cols(colNames.ROLE).Visible = cRole
            If ShowMobileLocation Then grdClock.Cols(colNames.Clock_MobileLoc).Visible = cLoc

            grdClock.AutoSizeCols()

            If OptAllowVisible Then
                grdClock.Cols(colNames.OPTALLOW).Width = 200
                grdClock.AutoSizeRows()
            End If

        End If

        If _isClockVisible Then
            ' The log book rows come from the session user name, the staff code and the form's
            ' date, and the returned table is bound directly as the grid's data source.
            Dim logBook As DataTable = CType(GetSportalTravelLogBookForStaff(modSession.Username, InputStaffCode, _forDate), DataTable)
            grdLogBook.DataSource = logBook
            ' One column, named by a string-table entry, gets its display format from another
            ' entry after binding, because the columns exist only once the table is bound.
            grdLogBook.Cols(StringResources2.StringTable.GetMessageText(61176)).Format = StringResources2.StringTable.GetMessageText(17134)
            grdLogBook.AutoSizeCols()
        End If

        ' This restores the redraw turned off at the start, so each grid paints once with all its
        ' rows and sizes in place.
        For j As Integer = 0 To dayGrids.Length - 1
            dayGrids(j).Redraw = True
        Next

    End Sub


End Class
End Namespace
