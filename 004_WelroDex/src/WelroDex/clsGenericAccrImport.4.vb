' Both functions find a staff code for the import site from a person's names, and return an empty
' string when no single staff member can be chosen. The first passes the names to
' _importState.FindMatchingStaff and, if several entries come back, drops the terminated ones. The
' second scans StaffList itself and accepts the first name match whose site settings point to the
' import site. Both read SiteCodeForImport, so it must be set before either is called.
Namespace WelroDex
Partial Public Class clsGenericAccrImport
    'WLstaffmatching fields

    Public Function GetWlStaffCodeFromNameandDOB(ByVal Firstname As String, ByVal Surname As String, ByVal WholeName As String, ByVal DOB As Date) As String
        Dim FoundItems As List(Of clStaff.Entry)
        Dim ListIdx As Integer

        GetWlStaffCodeFromNameandDOB = ""

        ' Control characters and all spaces are removed, so "Ann Lee" and "AnnLee" compare as
        ' equal.
        WholeName = _textSanitizer.StripCtlChars(WholeName).Replace(" ", "")

        FoundItems = Nothing
        If _importState.FindMatchingStaff(SiteCodeForImport, Firstname, Surname, WholeName, FoundItems, True) Then
            If FoundItems.Count = 1 Then
                GetWlStaffCodeFromNameandDOB = FoundItems(0).Code
            Else
                ' The loop runs backwards so that RemoveAt does not shift entries that have not
                ' been checked yet.
                For ListIdx = FoundItems.Count - 1 To 0 Step -1
                    If Not IsEntryTerminated(FoundItems(ListIdx)) Then
                        Continue For
                    End If

                    FoundItems.RemoveAt(ListIdx)
                Next

                ' If zero or two or more entries remain, the result stays empty. For example,
                ' three matches with one terminated leaves two, which gives "".
                If FoundItems.Count = 1 Then
                    GetWlStaffCodeFromNameandDOB = FoundItems(0).Code
                End If
            End If
        End If
    End Function

    Public Function zz_GetWlStaffCodeFromNameandDOB(ByVal Firstname As String, ByVal Surname As String, ByVal WholeName As String, ByVal DOB As Date) As String
        Dim idx As Integer, site As String, siteidx As Integer
        Dim cmbName As String, prmName As String, pStaffListItem As Boolean

        zz_GetWlStaffCodeFromNameandDOB = ""

        'Note: Need to look for the site in staff records for anyone with a different mainsite.
        'If Import.MainSite <> "" then we need to look for the site in the list of prevsites for the current staff member
        'If it is assigned to that then the WageLoch staffcode we need is that in the Staff list, not the sites list.

        WholeName = _textSanitizer.StripCtlChars(WholeName)
        For idx = 0 To StaffList.Count - 1
            ' For example, Surname "van Dyke" and Firstname "Jo" give "VANDYKEJO".
            prmName = Trim(UCase(Surname)) & Trim(Firstname.ToUpper)
            cmbName = Trim(UCase(StaffList(idx).Surname)) & Trim(UCase(StaffList(idx).FirstName))
            prmName = Replace(prmName, " ", "")
            cmbName = cmbName.Replace(" ", "")

            pStaffListItem = UCase(StaffList(idx).FirstName) = Firstname.ToUpper
            pStaffListItem = pStaffListItem And UCase(StaffList(idx).Surname) = UCase(Surname)
            ' A staff entry matches on exact first name and surname, or on the joined names once
            ' spaces are removed.
            pStaffListItem = pStaffListItem OrElse cmbName = prmName

            If pStaffListItem Then
                If StaffList(idx).Sites.Contains(SiteCodeForImport) Then
                    zz_GetWlStaffCodeFromNameandDOB = StaffList(idx).Code
                    Exit For
                End If

                If GarviDexSettings.Sites.IndexOf(SiteCodeForImport) >= 0 Then
                    ' Sites(0) is read as the staff member's main site, so Sites must not be empty
                    ' at this point.
                    site = StaffList(idx).Sites(0)
                    If site = Global.StringTable.StringTable.GetMessageText(25274) Then
                        zz_GetWlStaffCodeFromNameandDOB = StaffList(idx).Code
                        Exit For
                    End If

                    siteidx = GarviDexSettings.Sites.IndexOf(site)
                    If siteidx >= 0 Then
                        ' The match counts only when the main site's separate payroll names the
                        ' import site.
                        If GarviDexSettings.Sites(siteidx).SeparatePayrollForMainSite <> "" Then
                            If GarviDexSettings.Sites(siteidx).SeparatePayrollForMainSite = SiteCodeForImport Then
                                zz_GetWlStaffCodeFromNameandDOB = StaffList(idx).Code
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function

End Class
End Namespace
