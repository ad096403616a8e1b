' Writes leave-code and accrual-code visibility settings back to the Sportal database and checks
' approval lead days. SaveAccrualVisibility copies one SQL template per permitted grid cell and
' fills its placeholders from the leave codes grid, the matching approval-action row and the cap
' exclusions grid. It then joins all the statements with a separator and sends them in a single
' Run_SportalSqlCmd call. A cell is written only when its code-plus-column key is in
' _allowedColumnValues or _allowedRowValues. ValidateRequiredLeadDays stands alone;
' SaveAccrualVisibility never calls it.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits Form

#Region " Properties "
#End Region

    Public Sub SaveAccrualVisibility()

        ' SQL collects every filled statement, while SQL1 stays the unfilled template that each
        ' qualifying cell copies.
        Dim SQL As String = ""
        Dim SQL1 As String = CStr(ResolveIndexedObject(803470))
        SQL1 &= StringTable.StringTable.GetMessageText(803572)
        SQL1 = SQL1 & CStr(ResolveIndexedObject(804600))
        SQL1 &= CStr(ResolveIndexedObject(804664))
        SQL1 = SQL1 & StringTable.StringTable.GetMessageText(804726)
        SQL1 &= CStr(ResolveIndexedObject(804786))
        SQL1 &= StringTable.StringTable.GetMessageText(4832)

        ' Maps each leave action code to the value written into the two units placeholders when an
        ' approval-action row matches.
        Dim lAccrualSqlList As New SortedList(Of String, String)
        Dim lAccrualSetup As DataTable = modSportal.Get_LeaveActionCodes()
        For Each lDataRow In lAccrualSetup.Rows
            ' SortedList.Add throws ArgumentException on a repeated key, so duplicate action-code
            ' rows abort the save before any SQL runs.
            lAccrualSqlList.Add(lDataRow(ResolveIndexedObject(804840)), lDataRow(ResolveIndexedObject(245602)))
        Next

        ' The first pass writes rows under this type value; the second pass switches to another
        ' type value before reading the accrual codes grid.
        Dim lType As String = CStr(ResolveIndexedObject(78944))

        With CType(FetchLeaveCodesGrid(Me), C1FlexGrid)
            ' Row 0 is the header, and only the columns to the right of the anchor column are
            ' treated as flag columns.
            For lRow As Integer = 1 To .Rows.Count - 1
                Dim lCode As String = CStr(.Item(lRow, StringTable.StringTable.GetMessageText(26730)))
                For lCol As Integer = .Cols(StringTable.StringTable.GetMessageText(441094)).Index + 1 To .Cols.Count - 1
                    Dim lColName As String = .Cols(lCol).Name
                    ' The key is the row code, a separator and the column name; cells whose key is
                    ' not allowed produce no statement at all.
                    Dim lKey As String = lCode & CStr(ResolveIndexedObject(33444)) & lColName
                    If _allowedColumnValues.Contains(lKey) Then
                        ' The checkbox value goes through CBool, and in this pass the same flag
                        ' fills both value placeholders.
                        Dim lValue As String = If(CBool(.Item(lRow, lCol)), StringTable.StringTable.GetMessageText(12138), StringTable.StringTable.GetMessageText(12132))
                        Dim lSQL As String = SQL1
                        ' String.Replace swaps every occurrence, so the template may repeat a
                        ' placeholder.
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804874)), lValue)
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804898)), lValue)
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(91464)), modSportal.SiteCodeForSportal())
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(462202), EscapeSqlText(lCode))
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804922)), lType)
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804946)), EscapeSqlText(lColName))

                        With CType(FetchApprovalActionsGrid(Me), C1FlexGrid)
                            ' Only the first row matching both code and column is used; if none
                            ' matches, the units, yes/no and lead-days placeholders stay
                            ' unreplaced.
                            For lActionRow As Integer = 0 To .Rows.Count - 1
                                If .Item(lActionRow, CStr(ResolveIndexedObject(26730))) = lCode AndAlso .GetData(lActionRow, StringTable.StringTable.GetMessageText(87932)) = lColName Then
                                    ' The dictionary indexer throws KeyNotFoundException when a
                                    ' grid action code is missing from the setup table.
                                    Dim lUnits1 As String = lAccrualSqlList(CStr(.Item(lActionRow, CStr(ResolveIndexedObject(799772)))))
                                    Dim lUnits2 As String = lAccrualSqlList(CStr(.GetData(lActionRow, CStr(ResolveIndexedObject(799826)))))
                                    Dim lYesNo As String = modSportal_SharedClasses.BoolToYN(CBool(.GetData(lActionRow, CStr(ResolveIndexedObject(799696)))))
                                    Dim lLeadDays = .Item(lActionRow, CStr(ResolveIndexedObject(799732)))
                                    lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804962)), lUnits1)
                                    lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804992)), lUnits2)
                                    lSQL = lSQL.Replace(CStr(ResolveIndexedObject(805020)), lYesNo)
                                    lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(805050), EscapeSqlText(CStr(lLeadDays)))
                                    Exit For
                                End If
                            Next
                        End With

                        With CType(GetGrdCapExclusions(Me), C1FlexGrid)
                            ' FindRow returns -1 when the code is absent and Cols.IndexOf returns
                            ' -1 for a missing column, so both checks must pass before the cell is
                            ' read.
                            Dim lCapRow As Integer = .FindRow(lCode, 1, .Cols(CStr(ResolveIndexedObject(441094))).Index, False)
                            If lCapRow > 0 AndAlso .Cols.IndexOf(lColName) > 0 Then
                                Dim lCap As String = If(CBool(.Item(lCapRow, .Cols.IndexOf(lColName))), CStr(ResolveIndexedObject(12138)), StringTable.StringTable.GetMessageText(12132))
                                lSQL = lSQL.Replace(CStr(ResolveIndexedObject(805090)), lCap)
                            End If
                            ' Runs every time: if the cap was already filled this finds nothing,
                            ' otherwise it sets the cap to the false value.
                            lSQL = lSQL.Replace(CStr(ResolveIndexedObject(805090)), StringTable.StringTable.GetMessageText(12132))
                        End With

                        ' Each statement gets a trailing separator, so the batch also ends with
                        ' one.
                        SQL = SQL & lSQL & CStr(ResolveIndexedObject(12150))
                    End If
                Next
            Next
        End With

        lType = CStr(ResolveIndexedObject(78322))

        ' The second pass reads accrual codes and checks them against _allowedRowValues instead.
        With grdAccrualCodes
            For lRow As Integer = 1 To .Rows.Count - 1
                Dim lCode As String = CStr(.GetData(lRow, CStr(ResolveIndexedObject(26730))))
                For lCol As Integer = .Cols(CStr(ResolveIndexedObject(441094))).Index + 1 To .Cols.Count - 1
                    Dim lColName As String = .Cols(lCol).Name
                    Dim lKey As String = lCode & CStr(ResolveIndexedObject(33444)) & lColName
                    If _allowedRowValues.Contains(lKey) Then
                        Dim lValue As String = If(CBool(.Item(lRow, lCol)), StringTable.StringTable.GetMessageText(12138), StringTable.StringTable.GetMessageText(12132))
                        Dim lSQL As String = SQL1
                        ' The first value placeholder is always false here, and cap, units, yes/no
                        ' and lead days get fixed values, because these rows have no
                        ' approval-action or cap data.
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(804874), StringTable.StringTable.GetMessageText(12132))
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(804898), lValue)
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(91464), modSportal.SiteCodeForSportal())
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(462202)), EscapeSqlText(lCode))
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804922)), lType)
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(804946), EscapeSqlText(lColName))
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(805090)), CStr(ResolveIndexedObject(12132)))
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(804962), CStr(ResolveIndexedObject(86720)))
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(804992)), CStr(ResolveIndexedObject(86720)))
                        lSQL = lSQL.Replace(StringTable.StringTable.GetMessageText(805020), CStr(ResolveIndexedObject(12132)))
                        lSQL = lSQL.Replace(CStr(ResolveIndexedObject(805050)), StringTable.StringTable.GetMessageText(5324))
                        SQL = SQL & lSQL & CStr(ResolveIndexedObject(12150))
                    End If
                Next
            Next
        End With

        ' Both passes run as one batch; when no cell qualified, an empty string is still passed.
        modSportal.Run_SportalSqlCmd(SQL)
    End Sub

    Function ValidateRequiredLeadDays() As Boolean
        With CType(FetchApprovalActionsGrid(Me), C1FlexGrid)
            ' Stops at the first bad row after one message, so later rows are not checked.
            For lRow As Integer = 1 To .Rows.Count - 1
                Dim lLeadDays = .GetData(lRow, StringTable.StringTable.GetMessageText(799732))
                ' Accepts whole numbers from 0 to 90 inclusive: "5" passes while "-1" and "91"
                ' fail. "abc" fails IsNumeric, and OrElse stops before CInt is reached.
                If lLeadDays = "" OrElse lLeadDays Is Nothing OrElse Not IsNumeric(lLeadDays) OrElse (CInt(lLeadDays) < 0 Or CInt(lLeadDays) > 90) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveIndexedObject(805136)), MsgBoxStyle.OkOnly, Nothing)
                    Return False
                End If
            Next
        End With
        Return True
    End Function

    Private Shared Function EscapeSqlText(value As String) As String
        ' Nothing becomes empty and each single quote is doubled, so it's turns into it''s and can
        ' sit inside a quoted SQL literal.
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' The same, through the caller's SQL helper.
    ''' </summary>
    Private Shared Function EscapeSqlText(sqlUtils As Utils, value As String) As String
        ' Nothing is turned into an empty string before EscapeSql sees it.
        Return sqlUtils.EscapeSql(If(value, ""))
    End Function

End Class
End Namespace
