' Works out pay dollar values for each timesheet row, and can switch to a site to load its holiday
' lists. FillOutDollarValues walks every row, first filling pay group rates, multipliers and
' allowances, then running post-dollar calculations for that same row. The post-dollar step finds
' the row's pay group and sends each of its calculations to a column handler or a role-penalty
' handler, either per day or once for the whole period. Holiday loading connects to the chosen
' site and fills the caller's public and local holiday objects through ByRef parameters.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Environment
Imports System.Xml.Serialization
Imports C1.C1Zip

Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class clSubmitted

    ' 09/03/2021

    Private Sub SwitchToSiteAndDownloadPubHols(SiteCode As String, Area As String, ByRef PublicHols As clPubHols, ByRef LocalHols As clPubHols)
        Dim RowIndex As Int32 = IndexOfSite(GarviDex.Sites, SiteCode)
        If RowIndex <> -1 Then
            ' A non-empty SeparatePayrollForMainSite redirects to that main site's row; if that
            ' code is not found the index becomes -1 and the method exits below.
            If GarviDex.Sites(RowIndex).SeparatePayrollForMainSite <> "" Then
                ' THIS SITE HAS TIMESHEETS WHICH WILL BE UPLOADED WITH ANOTHER SITE AND WE DO NOT NEED TO UPLOAD THE DATA FOR THIS SITE
                RowIndex = IndexOfSite(GarviDex.Sites, GarviDex.Sites(RowIndex).SeparatePayrollForMainSite)
            End If
        End If
        ' For an unknown site, PublicHols and LocalHols are left as the caller passed them.
        If RowIndex = -1 Then Exit Sub

        With GarviDex.Sites(RowIndex)
            ' Holidays are only read when the connection succeeds, so a failed connection also
            ' leaves both lists unchanged.
            If StartupHelpers.StartupTasks.ConnectToSite(Nothing, .Server & "\", GetPathValue(Paths, .Server & "\", .SiteName), .SiteName, .Password, False) Then
                ' This will look to the web service to see if there are changes that are not yet in the application
                ' If not, just read the local copy
                _comodSerialise.ReadPubHols(Nothing, "", False, True, False, PublicHols, True, True)

                _comodSerialise.ReadLocalPubHols(Nothing, False, True, False, LocalHols, True, True)

                StartupHelpers.StartupTasks.ShowNoMainSite(Nothing, True, False)
            End If
        End With

    End Sub

    Public Sub FillOutDollarValues(stfUse As clStaff, payUse As clGroups.clPayGroup, StartDate As Date, siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        ' Loop through the rows

        miRowsProcessed = 0
        miTotalRowCount = Rows.Count
        With Me
            ' Each row gets its rates filled and then its post-dollar calculations before the loop
            ' moves on to the next row.
            For i_columns As Int32 = 0 To .Rows.Count - 1
                ' 09/03/2021
                Fill_PayGroups_HourlyRates_Multipliers_Allowances(stfUse, payUse, StartDate, siteCustomisedAward, i_columns)

                ' 09/03/2021
                DoPostDollarCalcs(stfUse, i_columns, payUse, siteCustomisedAward)
            Next
        End With
    End Sub


    Private Sub DoPostDollarCalcs(stfUse As clStaff, RowIndex As Int32, payUse As clGroups.clPayGroup, siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        Dim i_columns As Int32
        ' A RowIndex of -1 processes every row, and an index past the last row is ignored.
        If RowIndex = -1 Then
            For i_columns = 0 To Rows.Count - 1
                DoPostDollarCalcs_Process(stfUse, i_columns, payUse, siteCustomisedAward)
            Next
        Else
            If RowIndex >= Rows.Count Then Exit Sub
            DoPostDollarCalcs_Process(stfUse, RowIndex, payUse, siteCustomisedAward)
        End If
    End Sub

    Private Sub DoPostDollarCalcs_Process(stfUse As clStaff, RowIndex As Int32, payUse As clGroups.clPayGroup, siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        Dim gpThis As clGroups.clGroup = GetPayGroupByCode(stfUse, Rows(RowIndex).StaffCode, payUse)

        ' A row whose staff code resolves to no pay group gets no post-dollar calculations.
        If gpThis Is Nothing Then Exit Sub

        Dim i As Int32
        Dim j As Int32

        Dim iLastRosteredDay As Int32
        Dim clcThis As clGroups.clCalc
        Dim enmCalcType As modEnums.enmCalcType
        For i = 0 To gpThis.Calc.Count - 1
            ' Days run from 0 to 13 for fortnightly timesheets and from 0 to 6 otherwise.
            iLastRosteredDay = CInt(IIf(GarviDex.FortnightlyTimesheet, 13, 6))

            For j = 0 To iLastRosteredDay
                ' Not calculated by day: process once for the whole period
                If Not gpThis.Calc(i).ByDay Then j = -1

                clcThis = gpThis.Calc(i)
                enmCalcType = clcThis.Type

                ' Calc types outside these two groups are skipped here.
                If enmCalcType = enmCalcType.NoOvertimeRDOJudgement OrElse enmCalcType = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_overtime_and_RDO Then
                    DoPostDollarCalcs_Process_Columns(clcThis, RowIndex, siteCustomisedAward, j)
                ElseIf enmCalcType = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading OrElse enmCalcType = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_overtime OrElse enmCalcType = enmCalcType.Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive Then
                    DoPostDollarCalcs_Process_Role_Penalties(clcThis, RowIndex, siteCustomisedAward, j)
                End If

                If Not gpThis.Calc(i).ByDay Then Exit For
            Next

        Next
    End Sub


End Class
End Namespace
