' Reads a comma-separated staff import file and turns it into staff records grouped by site name,
' each keyed by payroll code, first name and surname. The header row sets each column's position,
' and a built-in default position is kept for any name the header lacks. Each data row is matched
' to a site through _altMappings and _comodFiles and built into a StaffListItem.
' ApplyPayGroupRates then sets its pay group and possibly its base rate, and the row's alternate
' rates and allowance exclusions are added before MapRosterColumns runs. A later row with the same
' key on the same site does not create a new record; it reapplies the pay group and roster mapping
' to the existing one. Each call resets mAltRatesInFile and refills it while parsing, so it is
' only meaningful after ParseImportFile returns.
Imports System.Configuration
Imports ObsaTo.BridaToAPI
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

#Region "Private Methods"


    ''' <summary>
    ''' The outer key is the site name, which is an empty string when the site is not found in
    ''' GarviDex.Sites. The inner key joins the code, first name and surname with message-table text
    ''' 4832. Any exception gives an empty list rather than the partial result.
    ''' </summary>
    Private Function ParseImportFile(ByVal FilePathToLoad As String) As SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        Dim mStaff As New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        ' It ends holding, for each pay group batch, the alternate-rate names that had a numeric
        ' value in at least one row of this file.
        mAltRatesInFile = New SortedList(Of String, List(Of String))
        Try
            ' Splitting on both CR and LF with RemoveEmptyEntries drops blank lines, so a CRLF
            ' ending never produces an empty row.
            Dim mFileLines() As String = My.Computer.FileSystem.ReadAllText(FilePathToLoad).Split(New Char() {ControlChars.Cr, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)


            ' These fixed positions apply only when no header cell matches the name. Every column
            ' from mAltColStart to the end of a row is treated as an alternate-rate column.
            Dim mGroupColumn As Integer = 0
            Dim mGroupDateColumn As Integer = 1
            Dim mEmpIDColumn As Integer = 2
            Dim mFnameColumn As Integer = 3
            Dim mSurColumn As Integer = 5
            Dim mDOBColumn As Integer = 6
            Dim mGenderColumn As Integer = 7
            Dim mEmailColumn As Integer = 8
            Dim mPhoneColumn As Integer = 9
            Dim mPayRateColumn As Integer = 9
            Dim mStartCoulmn As Integer = 10
            Dim mSiteColumn As Integer = 13
            Dim mAllowCol As Integer = 11
            Dim mAltColStart As Integer = 14

            If mFileLines.Length > 0 Then
                Dim mDBsList() As String = mFileLines(0).Replace(StringTable.StringTable.GetMessageText(7064), "").Split(",")

                ' If a name appears twice in the header, the later index wins. Matching the site
                ' column also moves mAltColStart to the next column, e.g. site at 13 means
                ' alternate rates start at 14.
                For m As Integer = 0 To mDBsList.Count - 1
                    Select Case mDBsList(m)
                        Case StringTable.StringTable.GetMessageText(178582)
                            mGroupColumn = m
                        Case StringTable.StringTable.GetMessageText(321054)
                            mGroupDateColumn = m
                        Case StringTable.StringTable.GetMessageText(320928)
                            mEmpIDColumn = m
                        Case StringTable.StringTable.GetMessageText(320602)
                            mFnameColumn = m
                        Case StringTable.StringTable.GetMessageText(25432)
                            mSurColumn = m
                        Case StringTable.StringTable.GetMessageText(25450)
                            mDOBColumn = m
                        Case StringTable.StringTable.GetMessageText(320722)
                            mGenderColumn = m
                        Case StringTable.StringTable.GetMessageText(321076)
                            mPayRateColumn = m
                        Case StringTable.StringTable.GetMessageText(320950)
                            mEmailColumn = m
                        Case StringTable.StringTable.GetMessageText(320998)
                            mPhoneColumn = m
                        Case StringTable.StringTable.GetMessageText(321032)
                            mStartCoulmn = m
                        Case StringTable.StringTable.GetMessageText(138186)
                            mSiteColumn = m
                            mAltColStart = m + 1
                        Case StringTable.StringTable.GetMessageText(321098)
                            mAllowCol = m
                    End Select
                Next


                Dim mAllowance As New SortedList(Of String, Boolean)
                ' Starting at 1 skips the header row, and a row equal to one particular
                ' message-table value is skipped entirely.
                For m As Integer = 1 To mFileLines.Count - 1
                    If Not mFileLines(m) = StringTable.StringTable.GetMessageText(147512) Then
                        Dim mLineS() As String = mFileLines(m).Replace(StringTable.StringTable.GetMessageText(7064), "").Split(",")
                        ' The raw site value is the default ID; the loop below replaces it with
                        ' the SiteInfo key whose DBName equals it.
                        Dim mSiteID As String = mLineS(mSiteColumn)
                        ' For one specific username, rows whose site cell equals either of two
                        ' values are ignored. Every other user processes all rows.
                        If Not Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(236252) _
                        OrElse (Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(236252) _
                        AndAlso Not mLineS(mSiteColumn) = StringTable.StringTable.GetMessageText(321150) _
                        AndAlso Not mLineS(mSiteColumn) = StringTable.StringTable.GetMessageText(321160)) Then

                            For k As Integer = 0 To _altMappings.SiteInfo.Count - 1
                                Dim mSData As String = _altMappings.SiteInfo.Keys(k)
                                If _altMappings.SiteInfo(mSData).DBName = mLineS(mSiteColumn) Then
                                    mSiteID = mSData

                                    Exit For
                                End If
                            Next

                            Dim mSiteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(mSiteID)
                            Dim mSiteName As String = ""
                            If Not mSiteIndex = -1 Then
                                mSiteName = _comodFiles.GarviDex.Sites.Item(mSiteIndex).SiteName
                            End If

                            If Not mStaff.ContainsKey(mSiteName) Then
                                mStaff.Add(mSiteName, New SortedList(Of String, ObsaTo.Core.StaffListItem))
                            End If
                            If Not mStaff.Item(mSiteName).ContainsKey(mLineS(mEmpIDColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mFnameColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mSurColumn)) Then
                                Dim mNewStaff As New ObsaTo.Core.StaffListItem
                                'Setting up Ext. Pay Code
                                mNewStaff.ExternalPayrollCode = mLineS(mEmpIDColumn)
                                mNewStaff.FirstName = mLineS(mFnameColumn)
                                mNewStaff.Surname = mLineS(mSurColumn)

                                ' An unparsable or blank date leaves Set False and Value Nothing
                                ' instead of throwing.
                                mNewStaff.DOB.Set = IsDate(mLineS(mDOBColumn))
                                mNewStaff.DOB.Value = If(IsDate(mLineS(mDOBColumn)), CDate(mLineS(mDOBColumn)), Nothing)

                                mNewStaff.StartDate.Set = IsDate(mLineS(mStartCoulmn))
                                mNewStaff.StartDate.Value = If(IsDate(mLineS(mStartCoulmn)), CDate(mLineS(mStartCoulmn)), Nothing)
                                mNewStaff.Email = mLineS(mEmailColumn)
                                mNewStaff.MobileNo = mLineS(mPhoneColumn)
                                ' Two recognised inputs map to stored values; anything else,
                                ' including a blank cell, gets a third value.
                                Select Case mLineS(mGenderColumn)
                                    Case StringTable.StringTable.GetMessageText(23732)
                                        mNewStaff.Gender = StringTable.StringTable.GetMessageText(275622)
                                    Case StringTable.StringTable.GetMessageText(32774)
                                        mNewStaff.Gender = StringTable.StringTable.GetMessageText(275606)
                                    Case Else
                                        mNewStaff.Gender = StringTable.StringTable.GetMessageText(321170)
                                End Select

                                ' Set depends only on the group cell. Value also needs a parsable
                                ' group date, so Set can be True while Value is Nothing.
                                mNewStaff.TerminationDate.Set = (mLineS(mGroupColumn) = StringTable.StringTable.GetMessageText(174018))
                                mNewStaff.TerminationDate.Value = If((mLineS(mGroupColumn) = StringTable.StringTable.GetMessageText(174018) AndAlso IsDate(mLineS(mGroupDateColumn))), CDate(mLineS(mGroupDateColumn)), Nothing)
                                ' PayGroup starts blank so that ApplyPayGroupRates decides it.
                                ' CDbl on a non-numeric rate throws, which discards the whole file
                                ' through the Catch.
                                mNewStaff.AutoPay = False
                                mNewStaff.PayGroup = ""
                                mNewStaff.BaseHourlyRate = CDbl(mLineS(mPayRateColumn))

                                'Now change the Pay Rate according to the Award 

                                ApplyPayGroupRates(mNewStaff, mAllowCol, mLineS, mNewStaff.BaseHourlyRate)
                                mStaff.Item(mSiteName).Add(mNewStaff.ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832) & mNewStaff.FirstName & StringTable.StringTable.GetMessageText(4832) & mNewStaff.Surname, mNewStaff)

                                Dim mAltStaffRatesKeep As New SortedList(Of String, Double)
                                For k As Integer = 0 To mAltRates.Count - 1
                                    If Not mAltStaffRatesKeep.ContainsKey(mAltRates.Item(k)) Then
                                        mAltStaffRatesKeep.Add(mAltRates.Item(k), 0)
                                    End If
                                Next
                                'New add Alternate Pay Rates also
                                Dim mGroupIDStaff As String = ""
                                ' The batch is the site's own PayGroupBatch, unless
                                ' SeparatePayrollForMainSite names a site that is found, in which
                                ' case that site's batch is used instead.
                                Dim mIDGroup As Integer = mSiteIndex
                                If mSiteIndex <> -1 Then
                                    mGroupIDStaff = _comodFiles.GarviDex.Sites.Item(mSiteIndex).PayGroupBatch
                                    If Not _comodFiles.GarviDex.Sites.Item(mSiteIndex).SeparatePayrollForMainSite = "" Then
                                        mIDGroup = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(mSiteIndex).SeparatePayrollForMainSite)
                                        If Not mIDGroup = -1 Then
                                            mGroupIDStaff = _comodFiles.GarviDex.Sites.Item(mIDGroup).PayGroupBatch
                                        End If
                                    End If
                                End If

                                Dim mUseAltRateColumns As New List(Of String)
                                If mAwardDetails.ContainsKey(mGroupIDStaff) = True Then
                                    Dim mCurrentCols As clGroups.clPayGroup = mAwardDetails.Item(mGroupIDStaff).At(Now)

                                    For u As Integer = 0 To mCurrentCols.Groups.Count - 1
                                        If mCurrentCols.Groups.Item(u).Name = mNewStaff.PayGroup Then

                                            For l As Integer = 0 To mCurrentCols.Columns.Count - 1
                                                If mCurrentCols.GroupUsesColumn(mCurrentCols.Groups.Item(u).Name, mCurrentCols.Columns.Item(l).Name, False) Then
                                                    If mCurrentCols.Columns.Item(l).UseAltRate = True Then
                                                        If mUseAltRateColumns.Contains(mCurrentCols.Columns.Item(l).Name) = False Then
                                                            mUseAltRateColumns.Add(mCurrentCols.Columns.Item(l).Name)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                ' The header name of each trailing column is resolved to a DBEmps
                                ' entry. That entry's EmployeeMap must be a known alternate rate
                                ' and the cell must be numeric; otherwise the value stays 0. The
                                ' header needs at least as many cells as the row for mDBsList(k)
                                ' to index.
                                For k As Integer = mAltColStart To mLineS.Count - 1
                                    Dim mColName As String = mDBsList(k)

                                    If Not mSiteIndex = -1 Then
                                        Dim mEmpID As Integer = MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMYOBMap(_altMappings, mColName, mGroupIDStaff, mUseAltRateColumns)

                                        If Not mEmpID = -1 Then
                                            If mAltStaffRatesKeep.ContainsKey(_altMappings.DBEmps.Keys(mEmpID).EmployeeMap) Then
                                                'Add this in
                                                If IsNumeric(mLineS(k)) Then
                                                    If Not mAltRatesInFile.ContainsKey(mGroupIDStaff) Then
                                                        mAltRatesInFile.Add(mGroupIDStaff, New List(Of String))
                                                    End If
                                                    If Not mAltRatesInFile.Item(mGroupIDStaff).Contains(_altMappings.DBEmps.Keys(mEmpID).EmployeeMap) Then
                                                        mAltRatesInFile.Item(mGroupIDStaff).Add(_altMappings.DBEmps.Keys(mEmpID).EmployeeMap)
                                                    End If
                                                    mAltStaffRatesKeep.Item(_altMappings.DBEmps.Keys(mEmpID).EmployeeMap) = CDbl(mLineS(k))
                                                End If
                                            End If
                                        End If
                                    End If
                                Next

                                ' Every kept rate is written onto AltRates by name, including the
                                ' zeros.
                                For k As Integer = 0 To mAltStaffRatesKeep.Count - 1
                                    Dim mKeepKey As String = mAltStaffRatesKeep.Keys(k)

                                    mNewStaff.AltRates.Item(mKeepKey).Rate = mAltStaffRatesKeep.Item(mKeepKey)
                                Next

                                ' A new staff member gets every name in mAllowances added to
                                ' NotAllowed. The same list, with all values False, goes to
                                ' MapRosterColumns along with the row.
                                mAllowance = New SortedList(Of String, Boolean)


                                For k As Integer = 0 To mAllowances.Count - 1
                                    If Not mAllowance.ContainsKey(mAllowances.Item(k)) Then
                                        mAllowance.Add(mAllowances.Item(k), False)
                                    End If
                                Next
                                For k As Integer = 0 To mAllowance.Count - 1
                                    Dim mKey As String = mAllowance.Keys(k)

                                    mNewStaff.NotAllowed.Add(mKey)
                                Next

                                Call MapRosterColumns(mNewStaff, mSiteIndex, mAllowCol, mSiteColumn, mLineS, mAllowance)

                            Else
                                ' This path re-derives the pay group and rate from this row's file
                                ' rate and remaps roster columns. It leaves alternate rates and
                                ' NotAllowed as the first row set them.
                                ApplyPayGroupRates(mStaff.Item(mSiteName).Item(mLineS(mEmpIDColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mFnameColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mSurColumn)), mAllowCol, mLineS, CDbl(mLineS(mPayRateColumn)))
                                Call MapRosterColumns(mStaff.Item(mSiteName).Item(mLineS(mEmpIDColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mFnameColumn) & StringTable.StringTable.GetMessageText(4832) & mLineS(mSurColumn)), mSiteIndex, mAllowCol, mSiteColumn, mLineS, mAllowance)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The exception text is appended to the message so the user sees the cause before the
            ' empty list is returned.
            MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(321184), StringTable.StringTable.GetMessageText(321264) & ex.Message)
            Return New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        End Try


        Return mStaff
    End Function


    ''' <summary>
    ''' The pay group comes from the cell after mAllowCol, but only when the allowance cell contains
    ''' a marker and that next cell is not one particular value. Otherwise the existing PayGroup
    ''' stays as it is. The base rate changes only when the uppercased group contains a given text
    ''' and IsRestrictedUser returns True.
    ''' </summary>
    Private Sub ApplyPayGroupRates(ByRef mStaffToAdd As ObsaTo.Core.StaffListItem, ByVal mAllowCol As Integer, ByVal mLineS() As String, ByVal mFileRate As Double)
        If mLineS(mAllowCol).Contains(StringTable.StringTable.GetMessageText(319360)) Then
            If Not mLineS(mAllowCol + 1) = StringTable.StringTable.GetMessageText(321338) Then

                mStaffToAdd.PayGroup = mLineS(mAllowCol + 1)
                If mStaffToAdd.PayGroup.ToUpper.Contains(StringTable.StringTable.GetMessageText(321394)) AndAlso IsRestrictedUser() Then
                    ' The file rate is converted to Single, multiplied and rounded to 4 places.
                    ' For 20 the branches give 23.5, 24, 24.4 and otherwise 25. Checks run in
                    ' order, so a group containing several markers takes the first listed
                    ' multiplier.
                    Dim CurrentPayRate As Single = CSng(mFileRate)
                    Dim mNewRate As Single
                    If mStaffToAdd.PayGroup.ToUpper.Contains(StringTable.StringTable.GetMessageText(321404)) Then
                        mNewRate = Math.Round(CurrentPayRate * 1.175, 4)
                    ElseIf mStaffToAdd.PayGroup.ToUpper.Contains(StringTable.StringTable.GetMessageText(321414)) Then
                        mNewRate = Math.Round(CurrentPayRate * 1.2, 4)
                    ElseIf mStaffToAdd.PayGroup.ToUpper.Contains(StringTable.StringTable.GetMessageText(321426)) Then
                        mNewRate = Math.Round(CurrentPayRate * 1.22, 4)
                    Else
                        mNewRate = Math.Round(CurrentPayRate * 1.25, 4)
                    End If
                    mStaffToAdd.BaseHourlyRate = mNewRate
                End If
            End If
        End If
    End Sub


#End Region


End Class
End Namespace
