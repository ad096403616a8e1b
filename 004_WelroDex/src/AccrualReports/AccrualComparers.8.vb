' Builds printable roster reports that list staff names, and sorts printed rows by their first
' cell's text. BuildRosterReport has two paths: without the email flag it makes one section from a
' single ReadStaff call keyed by the current username; with it, it makes one section per site in
' GarviDex.Sites. In both paths the staff list is converted for printing after ReadStaff runs.
' Only staff whose code passes ClockWithPassword on the clStaffExt that ReadStaff was given become
' rows. A report with no rows comes back as Nothing.
Imports WelroDex
Imports WelroDex.StaffUtilsv2_0

Namespace AccrualReports
Partial Module AccrualComparers


    ''' <summary>
    ''' AllStaffList is converted straight after each ReadStaff call, so each section is built from
    ''' whatever that call left in the list.
    ''' </summary>
    Public Function BuildRosterReport(ByRef Site As clStaff, ByVal AllStaffList As ObsaTo.Core.StaffList, ByVal OwningFrm As Form, ByVal bForEmailFromSite As Boolean) As clPrintData

        Dim FinalObj As clPrintData

        Dim SiteSection, SiteSection2 As clPrintData.SectionDetail
        Dim StaffHeader, StaffHeader2 As clPrintData.HeadingRowDetail
        Dim StaffRow, StaffRow2 As clPrintData.RowDetail
        Dim i, iStaff, iStaff2 As Integer
        Dim ClockedInStaff As clStaffExt
        Dim RosteredStaff As clStaffExt
        Dim SortedStaff, SortedStaff2 As clStaff

        FinalObj = New clPrintData

        If Not bForEmailFromSite Then
            ClockedInStaff = New clStaffExt

            ' Unlike the per-site call below, this passes no owning form and True in the eleventh
            ' argument.
            ReadStaff(Nothing, False, False, App.RosterHelpers.CurrentUsername, Site, AllStaffList, Nothing, False, True, True, True, True, True, True, ClockedInStaff, False)

            SortedStaff = modAPIStaffv2_0.ConvertToclStaffForPrinting(AllStaffList)

            SiteSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(520944) & Format(Now, StringTable.StringTable.GetMessageText(247118)), 100, 28, 100, False)
            StaffHeader = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleLeft, 18, FontStyle.Bold, False)
            StaffHeader.Cells.AddText(StringTable.StringTable.GetMessageText(29224), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            SiteSection.HeadingRows.Add(StaffHeader)

            For iStaff = 0 To SortedStaff.Count - 1
                ' ClockedInStaff is the object this ReadStaff call received, so the filter
                ' reflects that call's results.
                If ClockedInStaff.ClockWithPassword(SortedStaff(iStaff).Code) Then
                    StaffRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleLeft, 14, FontStyle.Regular)
                    StaffRow.Cells.AddText(SortedStaff(iStaff).FullName(Not LocOpts.ShowSurnameLast, False, False, False), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    SiteSection.Rows.Add(StaffRow)
                End If
            Next

            ' An empty section makes the whole report Nothing rather than a page holding only a
            ' heading.
            If SiteSection.Rows.Count > 0 Then
                FinalObj.Sections.Add(SiteSection)
            Else
                Return Nothing
            End If
        Else
            For i = 0 To GarviDex.Sites.Count - 1
                ' A fresh clStaffExt per site keeps one site's ClockWithPassword results from
                ' leaking into the next site's filter.
                RosteredStaff = New clStaffExt
                ReadStaff(OwningFrm, False, False, GarviDex.Sites(i).SiteName, Site, AllStaffList, Nothing, False, True, True, False, True, True, True, RosteredStaff, False)
                SortedStaff2 = modAPIStaffv2_0.ConvertToclStaffForPrinting(AllStaffList)

                ' The title joins the site's full name, a message text and the current time
                ' formatted by another message text.
                SiteSection2 = New clPrintData.SectionDetail(GarviDex.Sites(i).FullSiteName & StringTable.StringTable.GetMessageText(521008) & Format(Now, StringTable.StringTable.GetMessageText(247118)), 100, 28, 100, False)
                StaffHeader2 = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleLeft, 18, FontStyle.Bold, False)
                StaffHeader2.Cells.AddText(StringTable.StringTable.GetMessageText(29224), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                SiteSection2.HeadingRows.Add(StaffHeader2)

                For iStaff2 = 0 To SortedStaff2.Count - 1
                    If RosteredStaff.ClockWithPassword(SortedStaff2(iStaff2).Code) Then
                        StaffRow2 = New clPrintData.RowDetail(30, enumTextAlignment.MiddleLeft, 14, FontStyle.Regular)
                        StaffRow2.Cells.AddText(SortedStaff2(iStaff2).FullName(Not LocOpts.ShowSurnameLast, False, False, False), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        SiteSection2.Rows.Add(StaffRow2)
                    End If
                Next

                ' Sites with no matching staff are left out, so three sites with rows at only one
                ' give a one-section report.
                If SiteSection2.Rows.Count > 0 Then
                    FinalObj.Sections.Add(SiteSection2)
                End If
            Next

            ' Runs once, after every site has been read.
            ForceReEnableControls(Nothing)

            ' Each section is added only when it has rows, so this passes whenever at least one
            ' site produced a row.
            If FinalObj.Sections.Count > 0 AndAlso FinalObj.Sections(0).Rows.Count > 0 Then
                Return FinalObj
            End If

            Return Nothing
        End If

        ' Reached only on the non-email path after its section was added.
        Return FinalObj
    End Function

    ''' <summary>
    ''' Orders rows by the text of their first cell.
    ''' </summary>
    Private Class RowDetailComparer
        Implements IComparer(Of clPrintData.RowDetail)

        Public Function Compare(ByVal x As clPrintData.RowDetail, ByVal y As clPrintData.RowDetail) As Integer Implements IComparer(Of clPrintData.RowDetail).Compare
            ' String.Compare uses the current culture and is case-sensitive. For "Adams" and
            ' "Baker" it returns a negative value, so "Adams" sorts first. A Nothing text sorts
            ' before any other string.
            Return String.Compare(x.Cells(0).Body.Text, y.Cells(0).Body.Text)
        End Function
    End Class

    Partial Private Class PrintEntryComparer
        Implements IComparer(Of PrintEntry)
    End Class
End Module
End Namespace
