Imports System.Data.SqlClient

Imports SolriNia.BridaToAPI_1
Imports ObsaTo.BridaToAPI_2
Imports C1.Win.C1Report

Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits Form

    Sub LoadStaffCombo(ByVal mstaff As clStaff, ByVal stfapi As ObsaTo.Core.StaffList)
        Dim cmb As ComboBox

        mstaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(stfapi)

        ' The combo must already be bound to a DataTable with Code and FullName columns.
        Dim t As DataTable = cmbStaffList.DataSource

        Dim mItem As clStaff.Entry = Nothing

        Dim r As DataRow = Nothing
        For Each mItem In mstaff
            ' Doubling apostrophes keeps codes like O'Neil from breaking the Select filter; codes
            ' already in the table are skipped so each appears once.
            If t.Select("Code = '" & Replace(mItem.Code, "'", "''") & "'").Length = 0 Then
                r = t.NewRow
                r("Code") = mItem.Code
                r("FullName") = mItem.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
                t.Rows.Add(r)
            End If
        Next

        cmb = cmbStaffList
        cmb.DataSource = t

        Try
            cmb.DisplayMember = "FullName"
            cmb.ValueMember = "Code"
        Catch ex As Exception
        End Try

        cmb = Nothing
        ' Leaves no staff member preselected after rebinding.
        cmbStaffList.SelectedIndex = -1

    End Sub
    Function BuildKey(ByVal Sitename As String, ByVal Staffname As String, ByVal DateItem As Date) As String
        ' The date is converted with the current culture's format, so keys differ between
        ' cultures.
        Return Sitename & "|" & Staffname & "|" & DateItem
    End Function

End Class

End Namespace
