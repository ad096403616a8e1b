' Builds a printable section that lists wage-rate entries flagged as changed, with one row per
' entry holding surname, first name, rate and email. Each entry's staff code is looked up in the
' staff list. Unknown staff, and staff terminated before the as-at date, get a prefix message in
' the name column. The rate is masked unless the caller asked to show rates and the user may see
' it. Column styles are applied only once the section has rows.
Option Strict Off
Option Explicit On

Imports C1.C1Pdf
Imports WelroDex.clPrintData
Imports WelroDex.modPrint
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Module modConvertToPrintableData

  Private Function BuildChangedRatesSection(ByVal staffList As clStaff, ByVal asAtDate As Date, ByVal wageRates As List(Of clSubmitted.clWageRate), ByVal sectionTitle As String, ByVal showRates As Boolean) As clPrintData.SectionDetail
    Dim section As New clPrintData.SectionDetail(sectionTitle, 10, 28, 100, False)

    ' The heading has four cells, and every data row below also adds exactly four cells so the
    ' columns line up.
    Dim headingRow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, Drawing.FontStyle.Bold, False)
    headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(25432), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
    headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(245464), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
    headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(245524), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
    headingRow.Cells.AddText(StringTable.StringTable.GetMessageText(245544), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
    section.HeadingRows.Add(headingRow)

    For i As Integer = 0 To wageRates.Count - 1
      Dim wageRate As clSubmitted.clWageRate = wageRates.Item(i)
      ' Entries with neither flag set are skipped, so the section can end up with no rows at all.
      If wageRate.ChangedSinceLastTS = True OrElse wageRate.EmailChangedSinceLastTS = True Then
        Dim row As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)
        Dim staffIndex As Integer = staffList.IndexOf(wageRates.Item(i).StaffCode, True)
        ' A staff code that is not found gives -1. The prefix message plus the raw staff code then
        ' fills the surname column, and a blank fills the first-name column so the row still has
        ' four cells.
        If staffIndex = -1 Then
          row.Cells.AddText(StringTable.StringTable.GetMessageText(16318) & wageRates.Item(i).StaffCode, enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
          row.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
        Else
          ' Need to get the name of the employee so we know who the changes are for.
          If staffList(staffIndex).WasTerminatedBefore(asAtDate) Then
            ' Staff terminated before asAtDate keep their names but get the same prefix that
            ' unknown codes get.
            row.Cells.AddText(StringTable.StringTable.GetMessageText(16318) & staffList(staffIndex).Surname, enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
          Else
            row.Cells.AddText(staffList(staffIndex).Surname, enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
          End If
          row.Cells.AddText(staffList(staffIndex).FirstName, enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
        End If

        If wageRate.ChangedSinceLastTS = True Then
          ' The rate is shown only when showRates is set and either the user has the
          ' admin-financials permission or the staff member was found and is not hidden from
          ' non-admins. For example, showRates True, no permission and staffIndex -1 gives the
          ' masked text.
          If showRates = True _
          AndAlso (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) _
          OrElse (staffIndex <> -1 AndAlso Not RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(staffList(staffIndex)))) Then
            row.Cells.AddText(Format(wageRate.BaseHourlyRate, StringTable.StringTable.GetMessageText(4932)), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
          Else
            row.Cells.AddText(StringTable.StringTable.GetMessageText(245566), enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
          End If
        Else
          ' A blank rate cell keeps the email in the fourth column when only the email changed.
          row.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
        End If
        If wageRate.EmailChangedSinceLastTS = True Then
          row.Cells.AddText(wageRate.Email, enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
        Else
          row.Cells.AddText("", enumTextAlignment.NotSet, enumBorders.NotSet, enumBorders.NotSet, False, Nothing)
        End If

        section.Rows.Add(row)
      End If
      wageRate = Nothing
    Next
    ' Styles are applied only when rows exist. The two name columns are made bold.
    If section.Rows.Count > 0 Then
      section.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, Drawing.FontStyle.Bold, enumBorders.NotSet)
      section.ApplyColumnStyle(1, enumTextAlignment.MiddleLeft, 12, Drawing.FontStyle.Bold, enumBorders.NotSet)
      section.ApplyColumnStyle(2, enumTextAlignment.MiddleLeft, 12, Drawing.FontStyle.Regular, enumBorders.NotSet)
      section.ApplyColumnStyle(3, enumTextAlignment.MiddleLeft, 12, Drawing.FontStyle.Regular, enumBorders.NotSet)
    End If

    ' The section is returned even when it is empty.
    Return section
  End Function

End Module
End Namespace
