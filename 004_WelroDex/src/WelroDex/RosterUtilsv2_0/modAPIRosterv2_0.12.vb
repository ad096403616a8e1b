' Declares private holder classes for roster data and a comparer for roster shifts, all inside one
' module. The holder classes carry only public fields and no behaviour. The comparer receives its
' filter, departments, staff lookup, sort order, sort keys and three switches through its
' constructor and keeps them in private fields.
Option Explicit On
Option Strict On

Namespace WelroDex.RosterUtilsv2_0
    Partial Public Module modAPIRosterv2_0

        ''' <summary>
        ''' None of these fields is initialised, so each object starts with Nothing references and
        ''' False.
        ''' </summary>
        Private Class ProcessResult
            Public Rosters As ObsaTo.Core.RosterList
            Public Audits As ObsaTo.Core.AuditList
            Public Text As String
            Public IsEnabled As Boolean
        End Class

        Private Class DeleteResult
            Public Code As String
            Public StartDate As DateTime
            Public Name As String
            Public IsActive As Boolean
        End Class

        ''' <summary>
        ''' Flags is a List that is not created here, so it stays Nothing until something assigns
        ''' it.
        ''' </summary>
        Private Class ReadResult
            Public OriginalRoster As ObsaTo.Core.Roster
            Public TargetRoster As ObsaTo.Core.Roster
            Public Timesheet As ObsaTo.Core.Timesheet
            Public Staff As ObsaTo.Core.StaffList
            Public RosterShifts As ObsaTo.Core.RosterShiftsList
            Public TimesheetShifts As ObsaTo.Core.TimesheetShiftsList
            Public Flags As List(Of Boolean)
            Public Notes As String
            Public IsDirty As Boolean
        End Class

        Private Class RosterRequest
            Public Title As String
            Public StartDate As DateTime
            Public EndDate As DateTime
            Public Roster As ObsaTo.Core.Roster
            Public PreviousRoster As ObsaTo.Core.Roster
            Public NextRoster As ObsaTo.Core.Roster
            ''' <summary>
            ''' Each RosterRequest gets its own refresher, built with False, and its own empty
            ''' message list, so Messages can be added to without a null check.
            ''' </summary>
            Public Refresher As New ObsaTo.Core.LocalCopyRefresh(False)
            Public Label As String
            Public Messages As New List(Of String)
            Public IsFlagged As Boolean
            Public CoreRef As ObsaTo.Core
        End Class

        Partial Private Class RosterShiftComparer
            Implements IComparer(Of ObsaTo.Core.Roster.Shift)

            Private SortOrder As modEnums.enmRosterSort
            Private StaffItems As SortedList(Of String, ObsaTo.Core.StaffListItem)
            ''' <summary>
            ''' The constructor always replaces this initial list, so the New here is overwritten in
            ''' every instance.
            ''' </summary>
            Private SortKeys As New List(Of String)
            Private Filter As String
            Private IncludeInactive As Boolean
            Private ShowTerminated As Boolean
            Private GroupByDepartment As Boolean
            Private Departments As ObsaTo.Core.Departments

            Public Sub New(filterText As String, departmentList As ObsaTo.Core.Departments, staffList As SortedList(Of String, ObsaTo.Core.StaffListItem), sort As modEnums.enmRosterSort, keys As List(Of String), inactive As Boolean, terminated As Boolean, byDepartment As Boolean)
                Filter = filterText
                Departments = departmentList
                StaffItems = staffList
                SortOrder = sort
                ' Unlike staffList and departmentList, which are kept as the references passed in,
                ' keys goes through _comodMain.Clone before it is stored.
                SortKeys = _comodMain.Clone(Of List(Of String))(keys)
                IncludeInactive = inactive
                ShowTerminated = terminated
                GroupByDepartment = byDepartment
            End Sub
        End Class

    End Module
End Namespace
