' Orders the end-of-day roster rows and holds the form's fixed texts and date formats.
' RosterBuildContext carries the shift and staff lookups, the name-format switches and the
' staff-code order for one build pass, and its constructor lets a later pass reuse those same
' objects and owning form. CompareEntries takes two shift keys, reads the sort mode from the
' owning form on every call, and returns a negative, zero or positive result in the usual comparer
' style. The lookups and Owner must be filled before any comparison runs.
Imports System.ServiceModel
Imports Renci.SshNet
Imports C1.Win.C1FlexGrid
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    ''' <summary>
    ''' All fields are public and keep their defaults (Nothing or False) after New(Nothing), so the
    ''' caller must assign them before calling CompareEntries.
    ''' </summary>
    Friend NotInheritable Class RosterBuildContext

        ''' <summary>
        ''' Holds one shift per row key. Every key passed to CompareEntries must be present here,
        ''' because the SortedList indexer throws on an unknown key.
        ''' </summary>
        Public ShiftsByKey As SortedList(Of String, Timesheet.Shift)
        ''' <summary>
        ''' Holds staff details per row key. Unlike ShiftsByKey, a key may be missing, and the row
        ''' then sorts under a message-table prefix joined to the key instead of a formatted name.
        ''' </summary>
        Public StaffItemsByKey As SortedList(Of String, StaffListItem)
        ''' <summary>
        ''' Passed unchanged to every FullName call, so it shapes the text that name ties are broken
        ''' on.
        ''' </summary>
        Public NameFormat As String
        ''' <summary>
        ''' This flag and IncludeDepartment are forwarded to FullName, so they change the name
        ''' strings being compared, not the choice of sort step.
        ''' </summary>
        Public IncludeRosterCode As Boolean
        Public IncludeDepartment As Boolean
        ''' <summary>
        ''' Only read in ROSTER mode; when True, rows sort by name alone and skip the empty-shift
        ''' and department steps.
        ''' </summary>
        Public IncludeRole As Boolean
        ''' <summary>
        ''' Only read in ROSTER_STAFF_NAME_ORDER mode, where a staff code's position in this list
        ''' sets the row order.
        ''' </summary>
        Public StaffCodes As List(Of String)
        ''' <summary>
        ''' Must be set: every comparison reads TimeSortOrder from it, and ROLE mode also uses its
        ''' role sorter.
        ''' </summary>
        Public Owner As frmEndOfDay_API

        ''' <summary>
        ''' Starts from the lookups of an earlier pass, or empty when previous is Nothing.
        ''' </summary>
        Public Sub New(ByVal previous As RosterBuildContext)
            If previous Is Nothing Then Exit Sub
            ' These assignments share the earlier pass's lists and form rather than building new
            ' ones, so a change made through either context is seen by both.
            Me.ShiftsByKey = previous.ShiftsByKey
            Me.StaffItemsByKey = previous.StaffItemsByKey
            Me.NameFormat = previous.NameFormat
            Me.IncludeRosterCode = previous.IncludeRosterCode
            Me.IncludeDepartment = previous.IncludeDepartment
            Me.IncludeRole = previous.IncludeRole
            Me.StaffCodes = previous.StaffCodes
            Me.Owner = previous.Owner
        End Sub

        ''' <summary>
        ''' A negative result places key1 first. The String.Compare calls use the default
        ''' culture-sensitive comparison, so name and department order follows the current culture.
        ''' </summary>
        Friend Function CompareEntries(ByVal key1 As String, ByVal key2 As String) As Integer
            Dim num1 As Integer
            Dim shift1 As Timesheet.Shift
            Dim shift2 As Timesheet.Shift
            Dim text1 As String
            Dim text2 As String
            Dim dto As StaffListItem
            Dim dto2 As StaffListItem
            Dim ts As modEnums.enmTimeSort
            Dim payroll1 As String
            Dim payroll2 As String
            Dim index1 As Integer
            Dim index2 As Integer
            Dim role1 As String
            Dim role2 As String
            Dim dept1 As String
            Dim dept2 As String

            shift1 = Me.ShiftsByKey(key1)
            shift2 = Me.ShiftsByKey(key2)
            ' These are the fallback sort texts for rows with no staff item; FullName replaces
            ' them when one exists.
            text1 = StringTable.StringTable.GetMessageText(16318) & key1
            text2 = StringTable.StringTable.GetMessageText(16318) & key2

            dto = Nothing
            If Me.StaffItemsByKey.ContainsKey(key1) Then
                dto = Me.StaffItemsByKey(key1)
            End If
            dto2 = Nothing
            If Me.StaffItemsByKey.ContainsKey(key2) Then
                dto2 = Me.StaffItemsByKey(key2)
            End If

            ts = Me.Owner.TimeSortOrder
            Select Case ts
                Case modEnums.enmTimeSort.ROSTER
                    If dto IsNot Nothing Then
                        text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    If dto2 IsNot Nothing Then
                        text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    ' Example in ROSTER mode with IncludeRole False: if shift1 has no splits and
                    ' shift2 has one, the result is 1, so empty shifts go last. Two shifts with
                    ' splits compare their first split's department, and names decide only when
                    ' the departments match.
                    If Me.IncludeRole Then
                        num1 = String.Compare(text1, text2)
                    ElseIf shift1.Splits.Count = 0 Then
                        If shift2.Splits.Count = 0 Then
                            num1 = String.Compare(text1, text2)
                        Else
                            num1 = 1
                        End If
                    ElseIf shift2.Splits.Count = 0 Then
                        num1 = -1
                    ElseIf shift1.Splits(0).Department <> shift2.Splits(0).Department Then
                        num1 = String.Compare(shift1.Splits(0).Department, shift2.Splits(0).Department)
                    Else
                        num1 = String.Compare(text1, text2)
                    End If

                Case modEnums.enmTimeSort.FIRST_NAME
                    If dto IsNot Nothing Then
                        text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, False, False, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    If dto2 IsNot Nothing Then
                        text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, False, False, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    num1 = String.Compare(text1, text2)

                Case modEnums.enmTimeSort.SURNAME
                    If dto IsNot Nothing Then
                        text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, True, False, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    If dto2 IsNot Nothing Then
                        text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, True, False, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    num1 = String.Compare(text1, text2)

                Case modEnums.enmTimeSort.PAYROLL_CODE
                    payroll1 = ""
                    payroll2 = ""
                    If dto IsNot Nothing Then
                        payroll1 = dto.ExternalPayrollCode
                        text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    If dto2 IsNot Nothing Then
                        payroll2 = dto2.ExternalPayrollCode
                        text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                    End If
                    ' Both names and codes go to ComparePayrollCodes. A row with no staff item
                    ' passes an empty payroll code and the prefixed key as its name.
                    num1 = _comodMain.ComparePayrollCodes(text1, text2, payroll1, payroll2)

                Case modEnums.enmTimeSort.START_TIME
                    ' Shifts with no splits go after those with times. Equal start times return 0
                    ' with no name tiebreak, so those rows keep whatever relative order the sort
                    ' produces.
                    If shift1.Splits.Count = 0 AndAlso shift2.Splits.Count = 0 Then
                        num1 = 0
                    ElseIf shift1.Splits.Count = 0 Then
                        num1 = 1
                    ElseIf shift2.Splits.Count = 0 Then
                        num1 = -1
                    Else
                        num1 = shift1.Splits(0).StartTime.CompareTo(shift2.Splits(0).StartTime)
                    End If

                Case modEnums.enmTimeSort.END_TIME
                    If shift1.Splits.Count = 0 AndAlso shift2.Splits.Count = 0 Then
                        num1 = 0
                    ElseIf shift1.Splits.Count = 0 Then
                        num1 = 1
                    ElseIf shift2.Splits.Count = 0 Then
                        num1 = -1
                    Else
                        ' End time comes from the last split, while start time comes from the
                        ' first, so a split shift sorts by when its final part ends.
                        num1 = shift1.Splits(shift1.Splits.Count - 1).EndTime.CompareTo(shift2.Splits(shift2.Splits.Count - 1).EndTime)
                    End If

                Case modEnums.enmTimeSort.ROLE
                    ' Rows compare on the string the role sorter returns for each shift, and
                    ' formatted names decide only when those strings are equal.
                    role1 = Me.Owner._roleSorting.GetFirstRoleJobNameStringAndSort(shift1)
                    role2 = Me.Owner._roleSorting.GetFirstRoleJobNameStringAndSort(shift2)
                    If role1 <> role2 Then
                        num1 = String.Compare(role1, role2)
                    Else
                        If dto IsNot Nothing Then
                            text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                        End If
                        If dto2 IsNot Nothing Then
                            text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                        End If
                        num1 = String.Compare(text1, text2)
                    End If

                Case modEnums.enmTimeSort.ROSTER_STAFF_NAME_ORDER
                    ' Example: indexes 2 and 5 give -1, and indexes -1 and 0 give 1, so unlisted
                    ' codes go after listed ones. Two unlisted codes both give -1 and return 0.
                    index1 = Me.StaffCodes.IndexOf(shift1.StaffCode)
                    index2 = Me.StaffCodes.IndexOf(shift2.StaffCode)
                    If index1 = index2 Then
                        num1 = 0
                    ElseIf index1 = -1 Then
                        num1 = 1
                    ElseIf index2 = -1 Then
                        num1 = -1
                    ElseIf index1 < index2 Then
                        num1 = -1
                    Else
                        num1 = 1
                    End If

                Case Else
                    ' Department order, also used for roster by employee
                    dept1 = StringTable.StringTable.GetMessageText(643866)
                    If shift1.Splits.Count > 0 Then
                        dept1 = shift1.Splits(0).Department
                    End If
                    dept2 = StringTable.StringTable.GetMessageText(643866)
                    If shift2.Splits.Count > 0 Then
                        dept2 = shift2.Splits(0).Department
                    End If
                    If dept1 <> dept2 Then
                        num1 = String.Compare(dept1, dept2)
                    Else
                        If dto IsNot Nothing Then
                            text1 = modAPIStaffListItem.FullName(Me.NameFormat, dto, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                        End If
                        If dto2 IsNot Nothing Then
                            text2 = modAPIStaffListItem.FullName(Me.NameFormat, dto2, Not _comodFiles.LocOpts.ShowSurnameLast, True, Me.IncludeRosterCode, Me.IncludeDepartment, False, False, False, False)
                        End If
                        num1 = String.Compare(text1, text2)
                    End If
            End Select

            Return num1
        End Function

    End Class

    ''' <summary>
    ''' The values are fixed at 0, 1 and 2, so code that stores or compares them as integers keeps
    ''' working only if these numbers stay the same.
    ''' </summary>
    Public Enum enumOptions As Integer
        ONLY_SHOW_EXCEPTIONS = 0
        HIDE_NO_PAY = 1
        SHOW_ALL_STAFF = 2
    End Enum

    ''' <summary>
    ''' The form's own texts: the caption of the hide-labels box and the title parts.
    ''' </summary>
    Private NotInheritable Class pLangStrings
        ''' <summary>
        ''' These Shared ReadOnly texts are read from the message table once per run, so a later
        ''' change to the table is not picked up.
        ''' </summary>
        Public Shared ReadOnly HideDepartment As String = StringTable.StringTable.GetMessageText(619726)
        Public Shared ReadOnly HideRole As String = StringTable.StringTable.GetMessageText(620324)
        Public Shared ReadOnly ProcessShifts As String = StringTable.StringTable.GetMessageText(620364)
        ''' <summary>
        ''' This is a constant rather than a message-table text, so the separator is the same in
        ''' every language.
        ''' </summary>
        Public Const Comma_ As String = ", "
    End Class

    ''' <summary>
    ''' The date in the title, as the faster end-of-day form shows it.
    ''' </summary>
    Private Shared ReadOnly ALMOST_LONG_DATE_FORMAT As String = StringTable.StringTable.GetMessageText(219136)

    ''' <summary>
    ''' The printed date range, with no leading zero on the day, e.g. 3/07/2024.
    ''' </summary>
    Private Const cDateFormatSingleDigitDay As String = "d/MM/yyyy"

End Class
End Namespace
