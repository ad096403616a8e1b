' Helper routines for timesheets. They collate per-day department notes into tab-separated text
' and compare a day's public-holiday parts on a timesheet with those derived from site holiday
' settings. They also seed manual pay-group columns with staff default allowances and fetch a
' site's audit list through a form-locking process. The note builders walk Timesheet.Days by date
' and read each day's DepartmentInfo entries. AddManualCols feeds AddStaffShiftMinutes, which
' writes into shifts on the timesheet's start date, and the holiday check relies on
' SamePubHolPeriod to compare parts by start and end dates only.
Option Explicit On

Imports System.Web.Script.Serialization

Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetv2_0

#Region "Collate Notes"

        ''' <summary>
        ''' Covers DayCnt + 1 consecutive days from StartDate, because the loop runs 0 to DayCnt
        ''' inclusive; for example, DayCnt 6 covers seven days. Each non-blank department note gives
        ''' one line: the date formatted with a message-table pattern, a tab, the department key and
        ''' a tab when the key isn't empty, then the trimmed note and a CRLF. A non-empty result
        ''' therefore always ends with a line break.
        ''' </summary>
        Public Function CollatedNotes(ByVal Timesheet As ObsaTo.Core.Timesheet, ByVal DayCnt As Integer) As String
            CollatedNotes = ""
            Dim i As Integer
            Dim dctr As Integer = 0
            Dim d As Date
            For i = 0 To DayCnt
                ' dctr rises in step with i, so it is the day offset from the start date, and each
                ' day is looked up by that date key.
                d = Timesheet.StartDate.AddDays(dctr)
                Dim rDay As ObsaTo.Core.Timesheet.Day = Timesheet.Days.Item(d)
                Dim di As Integer = rDay.DepartmentInfo.Count - 1
                Dim j As Integer
                For j = 0 To di
                    Dim dk As String = rDay.DepartmentInfo.Keys(j)
                    Dim tDI As ObsaTo.Core.Timesheet.DeptInfo = rDay.DepartmentInfo.Item(dk)
                    With tDI
                        ' Notes made only of whitespace are skipped; Continue For moves on to the
                        ' next department.
                        If .Notes.Trim = "" Then Continue For
                        CollatedNotes &= Format(Timesheet.StartDate.AddDays(dctr), StringTable.StringTable.GetMessageText(16946)) & _
                        vbTab & _
                        If(dk = "", "", dk & vbTab) & .Notes.Trim & _
                        vbCrLf
                    End With
                Next
                dctr += 1
            Next
        End Function

#End Region

#Region "Timesheet Pubhols"

        ''' <summary>
        ''' Compares the two lists as sets: every derived part needs a timesheet part with the same
        ''' start and end, and the reverse. Duplicate counts are not compared, so two identical
        ''' timesheet parts still match one derived part.
        ''' </summary>
        Public Function CheckIfPubHolsMatchTimesheet(ByVal DateToCheck As Date, _
                                                     ByVal TSPubHols As List(Of ObsaTo.Core.Timesheet.PHPart), _
                                                     ByVal SitePubHols As ObsaTo.Core.PubHols, _
                                                     ByVal SiteLocHols As ObsaTo.Core.PubHols, _
                                                     ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings) As Boolean
            'Returns true when both are blank.
            Dim PubHolDayLST As List(Of ObsaTo.Core.Timesheet.PHPart) = PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(DateToCheck, SitePubHols, SiteLocHols, True, SiteGarviDex)
            Dim CurrentDayMatches As Boolean = False

            If PubHolDayLST.Count = 0 And TSPubHols.Count = 0 Then Return True 'both empty counts as a match
            ' Exactly one empty side can never match, so the loops below only run when both lists
            ' have parts.
            If PubHolDayLST.Count = 0 And TSPubHols.Count <> 0 Then Return False
            If PubHolDayLST.Count <> 0 And TSPubHols.Count = 0 Then Return False

            ' First pass: each part derived from the site's public and local holidays must appear
            ' on the timesheet.
            For Each aPubHoliLST As ObsaTo.Core.Timesheet.PHPart In PubHolDayLST
                CurrentDayMatches = False
                For Each aPubHoliTS As ObsaTo.Core.Timesheet.PHPart In TSPubHols
                    If SamePubHolPeriod(aPubHoliLST, aPubHoliTS) = True Then
                        CurrentDayMatches = True
                    End If
                Next
                If CurrentDayMatches = False Then Return False
            Next

            ' Second pass in the opposite direction catches timesheet parts that the site data
            ' doesn't produce.
            For Each aPubHoliTS As ObsaTo.Core.Timesheet.PHPart In TSPubHols
                CurrentDayMatches = False
                For Each aPubHoliLST As ObsaTo.Core.Timesheet.PHPart In PubHolDayLST
                    If SamePubHolPeriod(aPubHoliLST, aPubHoliTS) = True Then
                        CurrentDayMatches = True
                    End If
                Next
                If CurrentDayMatches = False Then Return False
            Next

            Return True

        End Function

        ''' <summary>
        ''' Two parts are the same period when both start and end are equal; any other fields on the
        ''' part are ignored.
        ''' </summary>
        Private Function SamePubHolPeriod(ByVal aLST As ObsaTo.Core.Timesheet.PHPart, ByVal aTS As ObsaTo.Core.Timesheet.PHPart) As Boolean
            SamePubHolPeriod = False
            If aLST.StartDate = aTS.StartDate AndAlso aLST.EndDate = aTS.EndDate Then
                Return True
            End If
        End Function

#End Region

#Region "Import and Export"

        ''' <summary>
        ''' Seeds every pay-group column marked manual with each staff member's default allowance
        ''' for that column's name. This happens once per staff code that has a shift on the
        ''' timesheet.
        ''' </summary>
        Public Sub AddManualCols(ByRef subRet As ObsaTo.Core.Timesheet, _
                                 ByVal StaffList As ObsaTo.Core.StaffList, _
                                 ByVal SiteCode As String, _
                                 ByVal SiteDepts As ObsaTo.Core.Departments, _
                                 ByVal PayGroupUse As ObsaTo.Core.PayGroup)

            ' Maps each staff code to the first list item with that code; later duplicates are
            ' dropped.
            Dim ExCodes As New SortedList(Of String, ObsaTo.Core.StaffListItem) 'StaffCode,Name
            For z = 0 To StaffList.Items.Count - 1
                Dim TheStaffLi As String = StaffList.Items(z).Code
                If Not ExCodes.ContainsKey(TheStaffLi) Then
                    ExCodes.Add(TheStaffLi, StaffList.Items(z))
                End If
            Next

            ' Keyed by column index so the index can go straight to TSColumns, while the name is
            ' used to look up the allowance.
            Dim ColInds As New SortedList(Of Integer, String)
            Dim li, i, j, k As Integer
            For j = 0 To PayGroupUse.Columns.Count - 1 'Add all the cols
                If PayGroupUse.Columns(j).IsManual = True Then
                    If Not ColInds.ContainsKey(j) Then
                        ColInds.Add(j, PayGroupUse.Columns(j).Name)
                    End If
                End If
            Next
            ' Holds the staff codes already handled: a code is handled at its first shift in
            ' date-key order and skipped on every later shift.
            Dim ExCodelist As New List(Of String)
            For k = 0 To subRet.Days.Count - 1 'Add the rows
                Dim TheDate As Date = subRet.Days.Keys(k)
                For i = 0 To CType(subRet.Days.Item(TheDate), ObsaTo.Core.Timesheet.Day).Shifts.Count - 1
                    Dim TheCode As String = CType(subRet.Days(TheDate), ObsaTo.Core.Timesheet.Day).Shifts(i).StaffCode
                    If Not ExCodelist.Contains(TheCode) Then
                        ' Codes not in the staff list get no values but are still recorded below,
                        ' so they aren't checked again.
                        If ExCodes.ContainsKey(TheCode) Then
                            Dim csLI As ObsaTo.Core.StaffListItem = ExCodes(TheCode)
                            Dim CurrentDepartment As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(csLI, SiteCode, SiteDepts)
                            For j = 0 To ColInds.Keys.Count - 1
                                Dim colYIND As Integer = ColInds.Keys(j)
                                Dim Amount As Single = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultAllows(csLI, ColInds(colYIND))
                                ' A shift on the start date is updated in place by its index. For
                                ' a code first met on another day, -1 tells AddStaffShiftMinutes
                                ' to append a new shift to the start date instead.
                                li = If(TheDate = subRet.StartDate, i, -1)
                                AddStaffShiftMinutes(subRet, TheCode, li, colYIND, Amount, CurrentDepartment)
                            Next
                        End If
                        ExCodelist.Add(TheCode)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Only used for extra pay or rough rate rosters. Takes only first shift. Splits don't matter too much as will just take one split from all shifts anyway.
        ''' </summary>
        Private Sub AddStaffShiftMinutes(ByRef subRet As ObsaTo.Core.Timesheet, ByVal Code As String, _
                                         ByVal DayIndexToCheck As Integer, ByVal ColIndex As Integer, ByVal NewValue As Single, _
                                         ByVal NewDeptCode As String)
            Dim NewShift As ObsaTo.Core.Timesheet.Shift
            Dim NewSplit As ObsaTo.Core.Timesheet.Split
            ' Zero or negative amounts write nothing, so existing values stay and no empty shift
            ' is created.
            If NewValue <= 0 Then
                Exit Sub
            End If
            If DayIndexToCheck = -1 Then 'create the entire day
                ' The new shift gets a single split that carries both the department and this
                ' column's value.
                NewShift = New ObsaTo.Core.Timesheet.Shift
                NewShift.StaffCode = Code
                NewSplit = New ObsaTo.Core.Timesheet.Split
                NewSplit.Department = NewDeptCode
                ' The amount is scaled by 60 and then by 1000; for example, 1.5 becomes 90
                ' minutes, stored as 90000.
                NewSplit.TSColumns(ColIndex).MinsNoSpanTimes1000 = NewValue * 60 * 1000 'The actual pay times here are minutes with secs set to 0.
                NewShift.Splits.Add(NewSplit)
                subRet.Days.Item(subRet.StartDate).Shifts.Add(NewShift)
                Exit Sub
            End If
            ' The index refers to the start date's shift list, the same list the caller indexed.
            ' The department argument is not applied on this path.
            Dim exShift As ObsaTo.Core.Timesheet.Shift = subRet.Days.Item(subRet.StartDate).Shifts.Item(DayIndexToCheck)
            ' A shift with no splits gets an empty one, so that Splits(0) exists below.
            If exShift.Splits.Count = 0 Then
                NewSplit = New ObsaTo.Core.Timesheet.Split
                exShift.Splits.Add(NewSplit)
            End If
            'put value in the first split
            exShift.Splits.Item(0).TSColumns(ColIndex).MinsNoSpanTimes1000 = NewValue * 60 * 1000 'convert to mins for roster, set the new value
        End Sub

#End Region

        ''' <summary>
        ''' Returns CRLF-separated lines with no trailing break. In department mode, each non-empty
        ''' note on each day gives date, tab, department key, tab, note. Otherwise only the note
        ''' stored under the empty department key is used, giving date, tab, note. Notes aren't
        ''' trimmed here, so a note of spaces counts as non-empty.
        ''' </summary>
        Public Function GetTimesheetNotes(ByVal Timesheet As ObsaTo.Core.Timesheet, ByVal EndOfDayByDepartment As Boolean, _
                                          ByVal IncludeEmptyDays As Boolean, Optional ByVal DateFormatString As String = "d/MM/yy") As String

            Dim i, TSDayCount As Integer
            Dim aDate, aDate2 As Date
            Dim LastCheck As Boolean

            GetTimesheetNotes = ""

            If EndOfDayByDepartment Then
                'print depts, day by day, dept by dept
                For TSDayCount = 0 To Timesheet.Days.Count - 1
                    aDate = Timesheet.Days.Keys(TSDayCount)
                    ' LastCheck records whether this day wrote any department note, so that an
                    ' empty day can still get a line.
                    LastCheck = False

                    Dim DeptCount, count As Integer
                    DeptCount = Timesheet.Days(aDate).DepartmentInfo.Count - 1

                    For count = 0 To DeptCount

                        Dim aDept As String = Timesheet.Days(aDate).DepartmentInfo.Keys(count)
                        Dim aNote As String = Timesheet.Days(aDate).DepartmentInfo(aDept).Notes

                        If aNote <> "" Then
                            ' A separator goes in only before the second and later lines, which
                            ' keeps the result free of leading and trailing breaks.
                            If GetTimesheetNotes <> "" Then
                                GetTimesheetNotes &= vbCrLf
                            End If
                            'print date, dept and note
                            GetTimesheetNotes &= Format(aDate, DateFormatString) & vbTab & aDept & vbTab & aNote
                            LastCheck = True
                        End If

                    Next

                    If LastCheck = False Then
                        If IncludeEmptyDays = True Then
                            If GetTimesheetNotes <> "" Then
                                GetTimesheetNotes &= vbCrLf
                            End If
                            ' In this mode an empty day appears as the date followed by one tab.
                            GetTimesheetNotes &= Format(aDate, DateFormatString) & vbTab
                        End If
                    End If

                Next

                Return GetTimesheetNotes
            End If

            For i = 0 To Timesheet.Days.Count - 1

                aDate2 = Timesheet.Days.Keys(i)

                Dim aNote As String
                ' Days without an entry for the empty key are treated as having no note rather
                ' than failing the lookup.
                If Timesheet.Days(aDate2).DepartmentInfo.ContainsKey("") = True Then
                    aNote = Timesheet.Days(aDate2).DepartmentInfo("").Notes
                Else
                    aNote = ""
                End If

                ' With IncludeEmptyDays true every day is listed, as the date and a tab when the
                ' note is empty.
                If aNote <> "" Or IncludeEmptyDays = True Then
                    If GetTimesheetNotes <> "" Then
                        GetTimesheetNotes &= vbCrLf
                    End If
                    GetTimesheetNotes &= Format(aDate2, DateFormatString) & vbTab & aNote
                End If
            Next

            Return GetTimesheetNotes

        End Function

#Region "Audit"

        ''' <summary>
        ''' Requests the audit list for a site and start date by handing a TimesheetListRequest to
        ''' _comodLockForm.DoProcess, with LoadTimesheetAudit as the work routine. Returns false
        ''' when nothing comes back. It also returns false when IsSaved is false, after showing the
        ''' request's Note in a message box captioned with the assembly name. outAuditList is
        ''' assigned only on success.
        ''' </summary>
        Public Function GetAudit(ByVal Form As System.Windows.Forms.Form, _
                                 ByVal SiteName As String, _
                                 ByVal StartDate As Date, _
                                 ByRef outAuditList As ObsaTo.Core.AuditList, _
                                 Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

            Dim ret As New TimesheetListRequest

            With ret
                .Title = SiteName
                .SaveDate = StartDate

                .Owner = _comodMain.BridaToAPIv2_0

                ' The returned object is cast back to the request type; ReEnableControlsOnSuccess
                ' is passed through to DoProcess unchanged.
                Dim passaThru As TimesheetListRequest = CType(_comodLockForm.DoProcess(Form, AddressOf LoadTimesheetAudit, ret, "", "", False, ReEnableControlsOnSuccess, False), TimesheetListRequest)

                If passaThru Is Nothing Then Return False
                If passaThru.IsSaved = False Then
                    MessageBox.Show(Form, passaThru.Note, My.Application.Info.AssemblyName)
                    Return False
                End If

                ' Audits is cast to AuditList, and CType throws if it holds an object of another
                ' type.
                outAuditList = CType(passaThru.Audits, ObsaTo.Core.AuditList)
                Return True

            End With
        End Function

#End Region
    End Module
End Namespace
