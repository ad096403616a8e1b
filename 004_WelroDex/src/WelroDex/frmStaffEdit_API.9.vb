' Refreshes the payroll column code lists for the staff rates grid, then refills the grid's combo
' lists. RefreshParallelPayrollColumns builds converted settings and passes their MYOB part to
' PromptCredentialsAndRefreshColumns. That method creates a payroll exporter object, takes
' credentials from the settings or a prompt dialog, asks the exporter to refresh the code list,
' and then repopulates the column 2 or column 3 combo. Both populate methods start from the shared
' pay category names and add each distinct non-empty grid value at the front.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits Form

    Private Sub RefreshParallelPayrollColumns(sender As Object, e As EventArgs)
        Dim clTempcbsSettings As clGlobalSettings

        ' Works on a clone of GlobalSettings, converted to the parallel form; only its MYOB
        ' settings are used below.
        clTempcbsSettings = Clone(Of clGlobalSettings)(GlobalSettings)
        clTempcbsSettings = CType(frmNewLookMain.ToParallelSettings(clTempcbsSettings), clGlobalSettings)

        ' True sends the refresh down the column 3 path.
        PromptCredentialsAndRefreshColumns(True, GarviDex.ParallelPayrollFormat, clTempcbsSettings.MYOB)
    End Sub

    Private Sub PromptCredentialsAndRefreshColumns(bolMySiteOnly As Boolean, enmPayrollFormat As enmPayrollFormat, cbs As clGlobalSettings.MyobSettings)
        Dim clBD As PayrollExporter.IAppInfo
        Dim strUserID As String
        Dim strPassword As String

        ' Exit Do and Return both leave the loop, so it runs at most once and only gives GoTo
        ' failpoint a target inside the block.
        Do
            clBD = CType(PayrollExporter.CreateDB(Me, enmPayrollFormat), PayrollExporter.IAppInfo)
            ' If no exporter can be created for the format, nothing is refreshed or repopulated.
            If clBD Is Nothing Then Exit Sub

            With cbs
                strUserID = GetUserIdForPayrollSystem(cbs)
                strPassword = CStr(GetPayrollPassword(cbs))

                ' For the Reckon hosted and QuickBooks formats no dialog appears even when
                ' PromptCred is set, so the stored credentials are used.
                If .PromptCred Then
                    Select Case enmPayrollFormat
                        Case enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.QUICKBOOKS
                        Case Else
                            Dim pc As New frmPromptCred(enmPayrollFormat)

                            ShowDialogOwned(pc, Me)

                            ' Cancelling the dialog returns before the refresh and before any
                            ' combo is repopulated.
                            If pc.retCancelled Then
                                GoTo failpoint
                            End If

                            strUserID = pc.retUserID
                            strPassword = pc.retPassword
                    End Select
                End If
            End With

            With clBD
                ' The exporter gets the shared PayCategories plus a new, empty Xero pay category
                ' list.
                .RefreshTimesheetColumnCodeList(Me,
                                                enmPayrollFormat,
                                                cbs,
                                                strUserID,
                                                strPassword,
                                                msSiteName,
                                                SiteSync.SyncHelpers.PayCategories,
                                                New List(Of Xero.modXero.clsPayCat))
            End With

            If bolMySiteOnly Then
                PopulateDistinctColumn3Combo()
            Else
                PopulateDistinctColumn2Combo()
            End If
            Exit Do
failpoint:
            Return
        Loop
    End Sub

    Private Sub PopulateDistinctColumn2Combo()
        Dim astrPopulated As List(Of String)
        Dim strCol2Total As String
        Dim i As Integer

        astrPopulated = GetPayCategoryNames()

        For i = 0 To GetRowAddInfoCount(GetUsrRows(GetRatesGrid(Me))) - 1
            strCol2Total = CStr(CType(GetGridValue(GetRatesGrid(Me), 2, i), uctGrid.cellInfo).Value)

            If strCol2Total <> "" AndAlso Not astrPopulated.Contains(strCol2Total) Then
                ' Contains keeps each value once, and inserting at index 0 puts grid values ahead
                ' of the category names, with the last found first. For example, names [A, B] with
                ' grid values X, A, Y give [Y, X, A, B].
                astrPopulated.Insert(0, strCol2Total)
            End If
        Next

        CType(GetColumnComboList(grdRates.usrColumns(2)), uctGrid.clsComboList).Populate(astrPopulated)
    End Sub

    Private Sub PopulateDistinctColumn3Combo()
        Dim astrPopulated As List(Of String)
        Dim strCol3Total As String
        Dim i As Integer

        astrPopulated = GetPayCategoryNames()

        For i = 0 To GetRowAddInfoCount(CType(GetRatesGrid(Me), uctGrid).usrRows) - 1
            strCol3Total = CStr(ToStringValue(GetCellValue(GetGridValue(GetRatesGrid(Me), 3, i))))

            ' Same distinct-insert rule as column 2, applied to the column 3 value read through
            ' GetCellValue and ToStringValue.
            If CompareStrings(strCol3Total, "", False) <> 0 AndAlso Not astrPopulated.Contains(strCol3Total) Then
                astrPopulated.Insert(0, strCol3Total)
            End If
        Next

        CType(GetColumnComboList(grdRates.usrColumns(3)), uctGrid.clsComboList).Populate(astrPopulated)
    End Sub

    ''' <summary>
    ''' Builds a new list on each call, so callers can insert into it without touching
    ''' PayCategories.
    ''' </summary>
    Private Function GetPayCategoryNames() As List(Of String)
        Dim clPopulated As New List(Of String)
        Dim i As Integer
        Dim sPay As Xero.modXero.clsPayCat

        For i = 0 To SiteSync.SyncHelpers.PayCategories.Count - 1
            sPay = SiteSync.SyncHelpers.PayCategories(i)
            clPopulated.Add(sPay.Name)
        Next

        Return clPopulated
    End Function

    ''' <summary>
    ''' The base version does nothing; a derived form can override it to persist the staff detail
    ''' passed by reference.
    ''' </summary>
    Protected Overridable Sub PersistStaffDetail(ByRef StaffDetailToChange As ObsaTo.Core.StaffDetailListItem)
        Return
    End Sub

    ''' <summary>
    ''' The base version always returns True.
    ''' </summary>
    Protected Overridable Function PayrollOrHRErrorFocus() As Boolean
        Return True
    End Function

End Class
End Namespace
