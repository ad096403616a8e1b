' Checks the report's options tab before the report runs, and builds the empty DataTable that
' holds the report's rows. ValidTabInfo collects every problem into a list and shows them together
' in one exclamation dialog. MakeDataTable replaces _reportTable with fixed leading and trailing
' columns, with columns from _columnNames in between, so _columnNames must be filled before it is
' called.
Namespace WelroDex
Partial Public Class frmRGReallocatedHours
    Inherits [frmRGBaseReport]

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim bAns As Boolean
        Dim lst As List(Of String)
        Dim str As String
        Dim strMsg As String

        lst = New List(Of String)

        ' Only tab 0 has checks; any other index leaves the list empty and returns True.
        Select Case TabIndex
            Case 0
                'Site list
                If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    ' The site-selection check runs only in a centralised-bureau setup at the
                    ' bureau location, and only while the site grid is visible.
                    If IsControlVisible(GetSiteListGrid(_siteListSelection)) AndAlso _siteListSelection.SelectedSitesListCount(False) = 0 Then
                        lst.Add(StringTable.StringTable.GetMessageText(576556))
                    End If

                    'validate the date range
                    If DateTime.Compare(GetPickerValue(_dateRangeSelection.dtpStart), GetPickerValue(_dateRangeSelection.dtpEnd)) > 0 Then
                        lst.Add(StringTable.StringTable.GetMessageText(549072))
                    End If
                End If

                If _siteListSelection(False) = 0 Then
                    lst.Add(StringTable.StringTable.GetMessageText(549002))
                End If
        End Select

        ' The tab is valid exactly when no message was collected.
        bAns = (lst.Count = 0)

        strMsg = ""
        For Each str In lst
            ' A separator follows each message, so the joined text ends with one.
            strMsg = strMsg & str & CStr(LookupText(30732))
        Next

        If strMsg <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMsg, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return bAns
    End Function


    Public Sub MakeDataTable()
        Dim dtColumns As DataTable
        Dim bShowFinancials As Boolean
        Dim bShowAdminFinancials As Boolean
        Dim strcmprole As String

        _reportTable = New DataTable
        ' dtColumns points at the same table as _reportTable, so the columns land on the field.
        dtColumns = _reportTable
        dtColumns.Columns.Add(StringTable.StringTable.GetMessageText(576670))
        dtColumns.Columns.Add(StringTable.StringTable.GetMessageText(576688))
        dtColumns.Columns.Add(CStr(LookupText(178582)))
        dtColumns.Columns.Add(CStr(LookupText(272256)))
        dtColumns.Columns.Add(StringTable.StringTable.GetMessageText(319360))
        dtColumns.Columns.Add(CStr(LookupText(131624)), Type.GetTypeFromHandle(GetTypeHandleFromToken11(16777325)))
        dtColumns.Columns.Add(CStr(LookupText(247246)), ResolveType(GetTypeHandleFromToken11(16777375)))
        dtColumns.Columns.Add(CStr(LookupText(571290)), ResolveType(GetTypeHandleFromToken11(16777375)))

        bShowFinancials = CheckUserAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS)
        bShowAdminFinancials = CheckUserAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)

        ' Each name adds one column, and a second when either financial permission is held: two
        ' names with permission give four columns, and an empty list adds none.
        For Each strcmprole In _columnNames
            dtColumns.Columns.Add(strcmprole & CStr(LookupText(571314)), ResolveType(GetTypeHandleFromToken11(16777375)))
            If bShowFinancials OrElse bShowAdminFinancials Then
                dtColumns.Columns.Add(strcmprole & CStr(LookupText(576542)), ResolveType(GetTypeHandleFromToken11(16777375)))
            End If
        Next

        ' These trailing columns follow the role columns, so their positions move with the number
        ' of role columns.
        dtColumns.Columns.Add(CStr(LookupText(576710)))
        dtColumns.Columns.Add(CStr(LookupText(576734)))
        dtColumns.Columns.Add(StringTable.StringTable.GetMessageText(515264), ResolveType(GetTypeHandleFromToken11(16777220)))
        dtColumns.Columns.Add(StringTable.StringTable.GetMessageText(576762))
        dtColumns.Columns.Add(CStr(LookupText(576792)))

    End Sub
End Class
End Namespace
