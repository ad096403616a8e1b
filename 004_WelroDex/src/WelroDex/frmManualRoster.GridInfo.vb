' Nests a plain data holder inside the roster form, gathering in public fields what describes one
' split: its place, timing, flags, grid position and the lookup collections and colours that go
' with it.
#Region " Imports "

Imports System.ServiceModel
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster

#End Region

Namespace WelroDex

Partial Public Class frmManualRoster
    Inherits Form

    ''' <summary>
    ''' Has no logic of its own, so fields stay Nothing, zero or False until the caller sets them.
    ''' </summary>
    Public Class GridSplitInfo
#Region " Public Properties "

        Public SiteCode As String
        Public SiteName As String
        Public StaffCode As String
        Public SplitDate As Date
        Public ShiftIndex As Integer
        Public SplitIndex As Integer
        Public Department As String
        Public Role As String
        Public IsLeave As Boolean
        Public IsLocked As Boolean
        Public StartTime As Date
        Public EndTime As Date
        Public SplitEndtype
        ''' <summary>
        ''' Records where the split sits in the C1FlexGrid.
        ''' </summary>
        Public CellRangeInGrid As C1.Win.C1FlexGrid.CellRange
        ''' <summary>
        ''' Kept beside the copied fields; this class does not keep them in step with it.
        ''' </summary>
        Public OriginalSplit As Split
        Public StaffList As clStaff
        Public Colours As clColours
        Public Departments As clGarviDexSettings.clDepartments
        Public Roles As clSiteSettings.clAllowances
        Public DeptColor As stColorPair
        Public RoleColor As stColorPair

#End Region

    End Class

End Class

End Namespace
