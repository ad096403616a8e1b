' Builds a tab-format payroll roster listing the distinct sites found in card strings, and adds
' one staff row to the lvwStaff list view. The row's site column shows the site's full name from
' the GarviDex sites, or a marker when the name is not found.
Imports WelroDex.c_LogFile_Creator
Imports WelroDex.clGeneralDesktop
Imports WelroDex.clGeneralWeb
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MemCompressor
Imports WelroDex.clCloudTransfer


Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits Form

    Private _GarviDexSettings As clGarviDexSettings

    Private Function BuildTabDelimitedRoster(strE2Cards As List(Of String)) As String
        ' Any payroll format other than TABS yields an empty string, so callers get no roster
        ' text.
        If _softwareSettings.PayrollFormat <> enmPayrollFormat.TABS Then Return ""
        Dim strO As String = "*"

        Dim lstSites As New List(Of String)
        For i As Integer = 0 To strE2Cards.Count - 1
            ' Splitting on double quotes puts the text inside the first quoted pair at index 1, so
            ' a card like x"Site A"y gives the site "Site A".
            Dim sArr() As String = strE2Cards(i).Split(ControlChars.Quote)

            If sArr.Length > 1 Then
                If Not lstSites.Contains(sArr(1)) Then lstSites.Add(sArr(1))
            Else
                ' Cards without any quote are grouped once under a single "Nonjob Activity" entry.
                If Not lstSites.Contains("Nonjob Activity") Then lstSites.Add("Nonjob Activity")
            End If
        Next
        For i As Integer = 0 To lstSites.Count - 1
            If lstSites(i).Split(ControlChars.Tab).Length > 1 Then
                ' Only the first two tab-separated fields are kept, so "A<tab>B<tab>C" becomes
                ' "/A<tab>B".
                strO &= vbNewLine & "/" & lstSites(i).Split(ControlChars.Tab)(0) & ControlChars.Tab & lstSites(i).Split(ControlChars.Tab)(1)
            Else
                strO &= vbNewLine & "/" & lstSites(i)
            End If

        Next

        ' The result is "*" followed by one "/"-prefixed line per distinct site, in first-seen
        ' order.
        Return strO
    End Function

    Private Sub AddStaffListItem(strSiteName As String, strTime As String, strLastName As String, strFirstName As String, strEmpNo As String,
                                        fHours As Single, bFailed As Boolean, dPayrollEndDate As Date, strTime2 As String)
        ' the reason I'm passing the pay period end date and not the pay period number is because there's some issue with some other peoples pay periods.
        Dim lstItem2 As ListViewItem = lvwStaff.Items.Add(ChrW(160))
        ' New rows start checked and are drawn orange with white text.
        lstItem2.Checked = True
        lstItem2.BackColor = Color.Orange
        lstItem2.Tag = New StaffRecord2(strSiteName, dPayrollEndDate, False, False, "", "", strTime2, "", "",
                                                                "", "")
        lstItem2.ForeColor = Color.White

        Dim iSiteIndex As Integer = FindSiteIndex(_comodFiles.GarviDex.Sites, strSiteName)

        ' FindSiteIndex returning -1 means no matching site, so the row shows "NOT IN DB" instead
        ' of a full name.
        If iSiteIndex = -1 Then
            lstItem2.SubItems.Add("NOT IN DB")
        Else
            lstItem2.SubItems.Add(_comodFiles.GarviDex.Sites(iSiteIndex).FullSiteName)
        End If
        lstItem2.SubItems.Add(strTime)
        lstItem2.SubItems.Add(strLastName)
        lstItem2.SubItems.Add(strFirstName)
        lstItem2.SubItems.Add(strEmpNo)

        ' Hours always show two decimals, so 7.5 becomes "7.50".
        lstItem2.SubItems.Add(Format(fHours, "0.00"))
        lstItem2.SubItems.Add(IIf(bFailed, "Failed", ""))

    End Sub
End Class
End Namespace
