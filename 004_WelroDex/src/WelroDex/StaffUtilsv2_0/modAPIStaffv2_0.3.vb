' Lookup and counting helpers over staff lists. They find an item's index by external or parallel
' payroll code or by name, map a payroll code or key tag back to a staff code, count terminated
' and non-payroll items, and reorder a list by a supplied code order. They also answer timesheet
' visibility, pay group and department questions for a staff code. Each scan walks items in list
' order and reports a miss as -1, an empty string, Nothing or a fallback value. Per-item rules
' such as termination, full names, pay groups and departments are delegated to
' modAPIStaffListItem. SortByCodes is the only helper that changes the list, sorting its Items in
' place.
Imports ObsaTo
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex.StaffUtilsv2_0
    Partial Public Module modAPIStaffv2_0


#Region "  Properties  "

        ''' <summary>
        ''' An item qualifies when SiteName is empty or equals the item's first site; later sites
        ''' are ignored. An active match returns at once. Terminated matches are only remembered,
        ''' and the last one is returned if no active match follows. So an active item always wins
        ''' over a terminated one with the same code, wherever the terminated item sits in the list.
        ''' </summary>
        Public Function IndexOfExternalPayrollCode(ByVal StaffList As Core.StaffList, ByVal SiteName As String, ByVal PayrollCode As String, ByVal IncludeTerminated As Boolean, ByVal PayrollFormat_MICROPAY_DALSALIO As Boolean, Optional ByVal ParallelPayrun As Boolean = False) As Integer
            Dim idx As Integer = -1
            For ii As Integer = 0 To StaffList.Items.Count - 1
                Dim Use As Boolean = SiteName = ""
                If Not Use Then Use = (StaffList.Items(ii).Sites.Count > 0 AndAlso StaffList.Items(ii).Sites(0) = SiteName)
                If Use Then
                    If IncludeTerminated OrElse Not modAPIStaffListItem.IsTerminated(StaffList.Items(ii)) Then
                        Dim ExtPaycode As String = If(Not ParallelPayrun, StaffList.Items(ii).ExternalPayrollCode, StaffList.Items(ii).ParallelPayrollCode)
                        If PayrollFormat_MICROPAY_DALSALIO Then
                            ' Pads the stored code on the left with zeros to at least five
                            ' characters, so "123" becomes "00123" and "" becomes "00000".
                            ' PayrollCode itself is not padded, so the caller must pass the padded
                            ' form for the comparison to succeed.
                            Do Until ExtPaycode.Length >= 5
                                ExtPaycode = "0" & ExtPaycode
                            Loop
                        End If
                        If ExtPaycode = PayrollCode Then
                            If modAPIStaffListItem.IsTerminated(StaffList.Items(ii)) Then
                                idx = ii
                            Else
                                Return ii
                            End If
                        End If
                    End If
                End If
            Next
            Return idx
        End Function

        ''' <summary>
        ''' Same search and tie-breaking as the StaffList overload, applied directly to a plain list
        ''' of items; the returned index refers to that list.
        ''' </summary>
        Public Function IndexOfExternalPayrollCode(ByVal StaffList As List(Of Core.StaffListItem), ByVal SiteName As String, ByVal PayrollCode As String, ByVal IncludeTerminated As Boolean, ByVal PayrollFormat_MICROPAY_DALSALIO As Boolean, Optional ByVal ParallelPayrun As Boolean = False) As Integer
            Dim idx As Integer = -1
            For ii As Integer = 0 To StaffList.Count - 1
                Dim Use As Boolean = SiteName = ""
                If Not Use Then Use = (StaffList(ii).Sites.Count > 0 AndAlso StaffList(ii).Sites(0) = SiteName)
                If Use Then
                    If IncludeTerminated OrElse Not modAPIStaffListItem.IsTerminated(StaffList(ii)) Then
                        Dim ExtPaycode As String = If(Not ParallelPayrun, StaffList(ii).ExternalPayrollCode, StaffList(ii).ParallelPayrollCode)
                        If PayrollFormat_MICROPAY_DALSALIO Then
                            Do Until ExtPaycode.Length >= 5
                                ExtPaycode = "0" & ExtPaycode
                            Loop
                        End If
                        If ExtPaycode = PayrollCode Then
                            If modAPIStaffListItem.IsTerminated(StaffList(ii)) Then
                                idx = ii
                            Else
                                Return ii
                            End If
                        End If
                    End If
                End If
            Next
            Return idx
        End Function

        ''' <summary>
        ''' Compares staffName with the full name built for siteCode under the Xero and payroll
        ''' flags. If that fails, it falls back to the item's display name for siteCode, which is ""
        ''' when SiteInfo has no entry. The display-name fallback is skipped whenever isPayroll is
        ''' True. The first qualifying item in list order wins.
        ''' </summary>
        Public Function IndexOfName(ByVal siteCode As String, ByVal staffList As ObsaTo.Core.StaffList, ByVal staffName As String, ByVal checkDisplayNamesAsWell As Boolean, ByVal includeTerminated As Boolean, ByVal isUseXero As Boolean, ByVal isPayroll As Boolean, Optional ByVal siteName As String = "", Optional ByVal ignoreCase As Boolean = False) As Integer
            Dim ValueUse As String
            Dim DispNameUse As String
            For ii As Integer = 0 To staffList.Items.Count - 1

                If includeTerminated OrElse Not modAPIStaffListItem.IsTerminated(staffList.Items(ii)) Then

                    If If(siteName = "", True, staffList.Items(ii).Sites.Count > 0 AndAlso staffList.Items(ii).Sites.Item(0) = siteName) Then

                        ValueUse = modAPIStaffListItem.FullName(siteCode, staffList.Items(ii), False, False, isUseXero, isPayroll, False, False, False, False)
                        DispNameUse = If(staffList.Items(ii).SiteInfo.ContainsKey(siteCode), staffList.Items(ii).SiteInfo.Item(siteCode).DispName, "")
                        If ignoreCase Then
                            ' Upper-casing happens per item before comparison, so "smith" matches
                            ' "SMITH". Reassigning staffName only affects this call's copy of the
                            ' argument.
                            ValueUse = ValueUse.ToUpper : DispNameUse = DispNameUse.ToUpper : staffName = staffName.ToUpper
                        End If

                        If ValueUse = staffName Then
                            Return ii
                        ElseIf Not isPayroll AndAlso checkDisplayNamesAsWell AndAlso DispNameUse = staffName Then
                            Return ii
                        End If

                    End If
                End If

            Next
            Return -1
        End Function


        ''' <summary>
        ''' Counts items that modAPIStaffListItem.IsTerminated reports as terminated; an empty list
        ''' gives 0.
        ''' </summary>
        Public Function CountTerminated(ByVal StaffList As Core.StaffList) As Integer
            Dim Terminated As Integer = 0
            For ii As Integer = 0 To StaffList.Items.Count - 1
                If modAPIStaffListItem.IsTerminated(StaffList.Items(ii)) Then
                    Terminated += 1
                End If
            Next
            Return Terminated
        End Function

        ''' <summary>
        ''' Counts items whose IsNonPayroll flag is set; termination is not considered.
        ''' </summary>
        Public Function CountNonPayroll(ByVal StaffList As Core.StaffList) As Integer
            Dim Nonpayroll As Integer = 0
            For ii As Integer = 0 To StaffList.Items.Count - 1
                If StaffList.Items(ii).IsNonPayroll Then
                    Nonpayroll += 1
                End If
            Next
            Return Nonpayroll
        End Function

        ''' <summary>
        ''' Unlike IndexOfExternalPayrollCode, this accepts an item whose sites include SiteName at
        ''' any position and does no zero padding. Terminated items are skipped. outIndex is written
        ''' only on success, so on a miss or an empty code it keeps whatever the caller passed in.
        ''' </summary>
        Public Function GetStaffCodeForPayrollCode(ByVal StaffList As Core.StaffList, ByVal ExternalPayrollCode As String, ByVal SiteName As String, ByRef outIndex As Integer, Optional ByVal ParallelPayrun As Boolean = False) As String
            If ExternalPayrollCode = "" Then Return ""
            For ii As Integer = 0 To StaffList.Items.Count - 1
                Dim ExtPayCode As String = If(Not ParallelPayrun, StaffList.Items(ii).ExternalPayrollCode, StaffList.Items(ii).ParallelPayrollCode)
                If ExtPayCode = ExternalPayrollCode Then
                    If modAPIStaffListItem.IsTerminated(StaffList.Items(ii)) Then
                        Continue For
                    ElseIf StaffList.Items(ii).Sites.Contains(SiteName) Then
                        outIndex = ii
                        Return StaffList.Items(ii).Code
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Single-item form: returns the item's Code only when the chosen payroll code matches, the
        ''' item is not terminated and its sites include SiteName; otherwise it returns "".
        ''' </summary>
        Public Function GetStaffCodeForPayrollCode(ByVal StaffItem As Core.StaffListItem, ByVal ExternalPayrollCode As String, ByVal SiteName As String, Optional ByVal ParallelPayrun As Boolean = False) As String
            If ExternalPayrollCode = "" Then Return ""
            Dim ExtPaycode As String = If(Not ParallelPayrun, StaffItem.ExternalPayrollCode, StaffItem.ParallelPayrollCode)
            If ExtPaycode = ExternalPayrollCode Then
                If modAPIStaffListItem.IsTerminated(StaffItem) Then
                    Return ""
                ElseIf StaffItem.Sites.Contains(SiteName) Then
                    Return StaffItem.Code
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Returns the code of the first item with the given key tag, or "" if none has it.
        ''' </summary>
        Public Function StaffCodeWithKeyTagID(ByVal StaffList As Core.StaffList, ByVal KeyTagID As Long) As String
            Dim ii As Integer = 0
            For ii = 0 To StaffList.Items.Count - 1
                If StaffList.Items(ii).KeyTagID = KeyTagID Then
                    Exit For
                End If
            Next
            ' When the loop finishes without Exit For, ii is left at Items.Count, so ii < Count
            ' means a match was found. An empty list leaves ii at 0 and returns "".
            If ii < StaffList.Items.Count Then
                Return StaffList.Items(ii).Code
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Reorders Items in place using the ordering StaffCodeComparer derives from StaffCodes.
        ''' List.Sort is not stable, so items the comparer treats as equal may change relative
        ''' order.
        ''' </summary>
        Public Sub SortByCodes(ByRef StaffList As Core.StaffList, ByVal StaffCodes As List(Of String))
            StaffList.Items.Sort(New StaffCodeComparer(StaffCodes))
        End Sub

        ''' <summary>
        ''' An unknown code or an item not hidden on the timesheet yields True. A hidden item yields
        ''' False for the timesheet itself. For reports it yields the inverse of HideOnReports, so
        ''' HideOnTimesheet=True with HideOnReports=False still shows on a report.
        ''' </summary>
        Public Function ShowOnTimesheet(ByVal StaffList As Core.StaffList, ByVal StaffCode As String, ByVal ForReportOnly As Boolean) As Boolean
            Dim Index As Integer = IndexOf(StaffList, StaffCode, True)
            If Index <> -1 Then
                If StaffList.Items(Index).HideOnTimesheet Then
                    If ForReportOnly Then
                        Return Not StaffList.Items(Index).HideOnReports
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Function


#End Region

#Region "  Pay Groups  "

        ''' <summary>
        ''' Gets the pay group of the specified staff member.
        ''' </summary>
        ''' <param name="stfUse">StaffList to get grouping from.</param>
        ''' <param name="StaffCode">StaffCode to get groupings for.</param>
        ''' <param name="payUse">Payroll Format to get groupings for.</param>
        Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
            ' The nested Select Case True blocks act as a plain if. The pay group comes from the
            ' found item, and Nothing is returned when IndexOf gives -1.
            Select Case True
                Case True
                    Dim ix As Integer = IndexOf(stfUse, StaffCode, True)
                    Select Case True
                        Case ix <> -1
                            '   found
                            Return modAPIStaffListItem.GetPayGroup(stfUse.Items(ix), payUse)
                    End Select
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The same lookup on the clGroups types: Nothing when the code is not in the list.
        ''' </summary>
        Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
            Dim ix As Integer = IndexOf(stfUse, StaffCode, True)
            If ix = -1 Then Return Nothing
            Return modAPIStaffListItem.GetPayGroup(stfUse.Items(ix), payUse)
        End Function

        ''' <summary>
        ''' Plain-list counterpart of the Core.PayGroup lookup, using the IndexOf overload for
        ''' lists. It also returns Nothing when the code is absent.
        ''' </summary>
        Public Function GetPayGroup(ByVal stfUse As List(Of ObsaTo.Core.StaffListItem), ByVal StaffCode As String, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
            Dim idx As Integer = IndexOf(stfUse, StaffCode, True)
            If idx <> -1 Then
                Return modAPIStaffListItem.GetPayGroup(stfUse(idx), payUse)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The first item whose Code equals StaffCode decides the answer through the item-level
        ''' department check. Items are compared by code directly here rather than through IndexOf.
        ''' </summary>
        Public Function IsInDepartment(ByVal stfUse As ObsaTo.Core.StaffList, ByVal SiteCode As String, ByVal StaffCode As String, ByVal Department As String, ByVal SiteGarviDex As clGarviDexSettings) As Boolean
            For ii As Integer = 0 To stfUse.Items.Count - 1
                If stfUse.Items(ii).Code = StaffCode Then
                    Return _StaffListItem.modAPIStaffListItem.IsInDepartment(stfUse.Items(ii), SiteCode, Department, SiteGarviDex)
                End If
            Next
            ' For an unknown staff code, the answer falls back to whether Department names the
            ' first department in the settings. With no departments configured, the result is
            ' False.
            If SiteGarviDex.Departments.Count > 0 Then
                Return Department = SiteGarviDex.Departments(0).Name
            End If
            Return False
        End Function



#End Region


    End Module
End Namespace
