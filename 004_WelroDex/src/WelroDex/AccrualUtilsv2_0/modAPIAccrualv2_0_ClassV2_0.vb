' Declares two private classes inside the partial module that hold state for accrual API work and
' contain only fields. One holds a staff code, site code, item id and date together with balances,
' lists and settings. The other holds a pay group's current and previous accrual items with site
' balances and staff codes. The fields are public, so code that creates either class sets and
' reads them directly.
Imports clAutoCode
Imports clCommon
Imports clAPI
Imports clRoles
Imports clGroups
Imports clSubmitted
Imports ObsaTo
Imports ObsaTo.Core

Imports WelroDex.StaffUtilsv2_0._StaffListItem


Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

#Region "'------------------------- members of class AccrualCallResult "

    Private Class AccrualCallResult
        Public StaffCode As String
        Public ItemId As Long
        Public AfterDate As DateTime
        Public StaffBalances As ObsaTo.Core.StaffAccrualBalances
        Public SiteBalances As ObsaTo.Core.SiteAccrualBalances
        Public StaffList As ObsaTo.Core.StaffList
        Public Accruals As ObsaTo.Core.AccrualsList
        Public GarviDexSettings As ObsaTo.Core.GarviDexSettings
        Public SiteCode As String
        Public IncludeRoleMinutes As Boolean
        Public Api As Core
    End Class

#End Region

#Region "'------------------------- members of class AccrualListResult "

    Private Class AccrualListResult
        Public PayGroupName As String
        Public Id As Long
        Public CurrentItem As ObsaTo.Core.AccrualsListItem
        Public PreviousItem As ObsaTo.Core.AccrualsListItem
        Public StartDate As DateTime
        Public SiteBalances As ObsaTo.Core.SiteAccrualBalances
        Public SiteName As String
        ''' <summary>
        ''' StaffCodes starts as an empty list rather than Nothing, so codes can be added without
        ''' creating the list first.
        ''' </summary>
        Public StaffCodes As List(Of String) = New List(Of String)
        Public IsActive As Boolean
        Public Api As Core
        Public IsRefreshed As Boolean
        ''' <summary>
        ''' Each instance builds its own LocalCopyRefresh, constructed with False.
        ''' </summary>
        Public LocalCopy As New LocalCopyRefresh(False)
    End Class

#End Region

End Module
End Namespace
