' Orders staff on the end-of-day form by comparing two staff codes through their shifts, under
' whichever sort order the owning form holds. FormStateCopy carries the data the comparison needs:
' shifts keyed by staff code, the location, the staff list, display flags and a name order.
' CompareShifts reads these along with the form's _sortOrder and FirstUnroledSplitIndex. Fill
' every field before sorting. Each call first looks up both codes in Shifts, and many branches
' build display names from the location, staff list and flags. The method returns negative, zero
' or positive, so it fits a Comparison(Of String) sort.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Public Enum enumOptions
        ONLY_SHOW_EXCEPTIONS
        HIDE_NO_PAY
        SHOW_ALL_STAFF
    End Enum

    Partial Friend NotInheritable Class FormStateCopy

        ''' <summary>
        ''' Keyed by staff code. CompareShifts indexes it with both arguments, so a code missing
        ''' from the list throws KeyNotFoundException before any sort order is checked.
        ''' </summary>
        Public Shifts As SortedList(Of String, Timesheet.Shift)
        Public LocationCode As String
        Public Staff As StaffList
        Public IsLocked As Boolean
        Public IsVisible As Boolean
        Public IsExpanded As Boolean
        ''' <summary>
        ''' Staff codes in the order the ROSTER_STAFF_NAME_ORDER branch should follow. A code's list
        ''' index is its rank.
        ''' </summary>
        Public Names As List(Of String)
        ''' <summary>
        ''' Owning form, read on every call for the current sort order and, under ROLE, for the
        ''' split index to use.
        ''' </summary>
        Public Form As frmEndOfDay_API_Faster

        ''' <summary>
        ''' The arguments are staff codes. They serve both as keys into Shifts and as the staff
        ''' identifier passed to StaffName.
        ''' </summary>
        Friend Function CompareShifts(ByVal a As String, ByVal b As String) As Integer

            Dim aShift As Timesheet.Shift = Shifts(a)
            Dim bShift As Timesheet.Shift = Shifts(b)

            Select Case Form._sortOrder
                Case modEnums.enmTimeSort.ROSTER
                    ' When expanded, roster order ignores splits and departments and sorts purely
                    ' by the displayed name.
                    If IsExpanded Then
                        Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, "", False, False))
                    End If

                    ' A staff member with no splits sorts after one with splits. Two with no
                    ' splits fall back to name order.
                    If aShift.Splits.Count = 0 Then
                        If bShift.Splits.Count = 0 Then
                            Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, "", False, False))
                        End If
                        Return 1
                    End If

                    If bShift.Splits.Count = 0 Then
                        Return -1
                    End If

                    ' Only the first split's department counts. Staff sharing it are ordered by
                    ' name.
                    If aShift.Splits(0).Department = bShift.Splits(0).Department Then
                        Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, "", False, False))
                    End If

                    Return String.Compare(aShift.Splits(0).Department, bShift.Splits(0).Department)
                Case modEnums.enmTimeSort.FIRST_NAME
                    ' FIRST_NAME and SURNAME differ only in the fourth StaffName argument, True
                    ' here and False below. That argument replaces the location's ShowSurnameLast
                    ' option used by the other branches.
                    Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, False, True, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, False, True, b, IsLocked, IsVisible, False, False, "", False, False))
                Case modEnums.enmTimeSort.SURNAME
                    Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, False, False, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, False, False, b, IsLocked, IsVisible, False, False, "", False, False))
                Case modEnums.enmTimeSort.PAYROLL_CODE
                    Dim aPayrollCode As String = ""
                    Dim bPayrollCode As String = ""
                    ' The two empty strings go into each StaffName call and then on to
                    ' ComparePayrollCodes beside the names, which decides the order.
                    Return _comodMain.ComparePayrollCodes(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, aPayrollCode, False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, bPayrollCode, False, False), aPayrollCode, bPayrollCode)
                Case modEnums.enmTimeSort.START_TIME
                    'Since the roster arrays might hold differing numbers of shifts for a given day per staff, we only compare the Start time of the first shift
                    If aShift.Splits.Count = 0 AndAlso bShift.Splits.Count = 0 Then
                        ' Empty shifts tie with each other and sort after any shift that has
                        ' splits.
                        Return 0
                    End If
                    If aShift.Splits.Count = 0 Then
                        Return 1
                    End If
                    If bShift.Splits.Count = 0 Then
                        Return -1
                    End If
                    Return aShift.Splits(0).StartTime.CompareTo(bShift.Splits(0).StartTime)
                Case modEnums.enmTimeSort.END_TIME
                    'Since the roster arrays might hold differing numbers of shifts for a given day per staff, we only compare the End time of the last shift
                    If aShift.Splits.Count = 0 AndAlso bShift.Splits.Count = 0 Then
                        Return 0
                    End If
                    If aShift.Splits.Count = 0 Then
                        Return 1
                    End If
                    If bShift.Splits.Count = 0 Then
                        Return -1
                    End If
                    ' Uses the last split, so a two-split day ending at the later split's EndTime
                    ' is ranked by that time, not the first split's.
                    Return aShift.Splits(aShift.Splits.Count - 1).EndTime.CompareTo(bShift.Splits(bShift.Splits.Count - 1).EndTime)
                Case modEnums.enmTimeSort.ROLE
                    ' A role is taken only when the shift has splits and the form returns an index
                    ' of 0 or more. Otherwise the role stays at the default message text.
                    Dim aIndex As Integer = Form.FirstUnroledSplitIndex(aShift)
                    Dim aRole As String = StringTable.StringTable.GetMessageText(643866)
                    If aShift.Splits.Count > 0 AndAlso aIndex > -1 Then
                        aRole = aShift.Splits(aIndex).Role
                    End If

                    Dim bIndex As Integer = Form.FirstUnroledSplitIndex(bShift)
                    Dim bRole As String = StringTable.StringTable.GetMessageText(643866)
                    If bShift.Splits.Count > 0 AndAlso bIndex > -1 Then
                        bRole = bShift.Splits(bIndex).Role
                    End If

                    ' Only two empty roles fall back to name order.
                    If aRole = "" AndAlso bRole = "" Then
                        Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, "", False, False))
                    End If

                    ' Arguments are swapped, so roles sort descending: role "B" against "A"
                    ' returns negative and comes first.
                    Return String.Compare(bRole, aRole)
                Case modEnums.enmTimeSort.ROSTER_STAFF_NAME_ORDER
                    ' Looks up the shift's StaffCode, not the key argument. A code absent from
                    ' Names gets -1.
                    Dim aPosition As Integer = Names.IndexOf(aShift.StaffCode)
                    Dim bPosition As Integer = Names.IndexOf(bShift.StaffCode)

                    ' Equal positions include both being -1, so all unlisted staff compare as
                    ' equal to one another.
                    If aPosition = bPosition Then
                        Return 0
                    End If

                    ' Unlisted staff sort last. With Names = {"S2","S1"}, "S1" at 1 against "S2"
                    ' at 0 returns 1, placing "S1" second.
                    If aPosition = -1 Then
                        Return 1
                    ElseIf bPosition = -1 Then
                        Return -1
                    ElseIf aPosition < bPosition Then
                        Return -1
                    End If
                    Return 1
                Case Else
                    ' Any other sort order groups by first-split department. A shift with no
                    ' splits uses the default message text as its department.
                    Dim aDepartment As String = StringTable.StringTable.GetMessageText(643866)
                    If aShift.Splits.Count > 0 Then
                        aDepartment = aShift.Splits(0).Department
                    End If

                    Dim bDepartment As String = StringTable.StringTable.GetMessageText(643866)
                    If bShift.Splits.Count > 0 Then
                        bDepartment = bShift.Splits(0).Department
                    End If

                    ' Same department, including two shifts both on the default text, falls back
                    ' to name order.
                    If aDepartment = bDepartment Then
                        Return String.Compare(StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, a, IsLocked, IsVisible, False, False, "", False, False), StaffUtilsv2_0.modAPIStaffv2_0.StaffName(LocationCode, Staff, True, _comodFiles.LocOpts.ShowSurnameLast, b, IsLocked, IsVisible, False, False, "", False, False))
                    End If

                    Return String.Compare(aDepartment, bDepartment)
            End Select
        End Function

    End Class

End Class
End Namespace
