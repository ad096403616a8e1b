' Cleans the department lists of non-terminated staff for one site against that site's department
' set. It also runs a staff site-removal check through _comodLockForm.DoProcess and turns the
' result into a SiteUsage. Private request classes carry inputs and results between the public
' routines and the callbacks they hand to DoProcess. ValidateSiteRemoval fills a
' SiteRemovalRequest, passes it with CheckStaffSiteRemoval, and reads Succeeded, SiteUsage2 and
' ErrorText from the object DoProcess returns.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex.StaffUtilsv2_0

Partial Public Module modAPIStaffv2_0

#Region "Clean Unassigned Department Entries"

    Public Sub FixInvalidDepartments(ByRef ToFix As StaffList, ByVal SiteCode As String, ByVal SiteDepartments As Departments)
        For I As Integer = ToFix.Items.Count - 1 To 0 Step -1
            ' Staff with a termination date keep their department list exactly as it is.
            If ToFix.Items(I).TerminationDate.Set Then Continue For
            ' With no departments defined for the site, no entry can match, so the whole list is
            ' replaced by a new empty one instead of being checked entry by entry.
            If SiteDepartments.Items.Count = 0 Then
                ToFix.Items(I).SiteInfo(SiteCode).Departments = New APIUnorderedUniqueList(Of String)
                Continue For
            End If
            ' Runs from the end so that RemoveAt(J) only shifts entries already checked. For
            ' example, removing index 3 of five leaves indexes 0 to 2 still to visit, unchanged.
            For J As Integer = ToFix.Items(I).SiteInfo(SiteCode).Departments.Count - 1 To 0 Step -1
                ' Each entry is converted with CStr and looked up among the keys of
                ' SiteDepartments.Items. Any entry that is not a key is removed.
                If SiteDepartments.Items.ContainsKey(CStr(ToFix.Items(I).SiteInfo(SiteCode).Departments(J))) = False Then
                    ToFix.Items(I).SiteInfo(SiteCode).Departments.RemoveAt(J)
                End If
            Next
        Next
    End Sub

#End Region

#Region "Dependency Processing"

    ''' <summary>
    ''' On success only outSiteUsage is set and True is returned. On failure False is returned;
    ''' outError is set only when the check reports an error, and a cancelled job leaves it as it was.
    ''' </summary>
    Public Function ValidateSiteRemoval(ByVal WL As Core, ByVal SiteName As String, ByVal StaffId As Long, ByVal SiteCodesToRemove As List(Of String), ByRef outSiteUsage As SiteUsage, ByRef outError As String) As Boolean
        Dim p As New SiteRemovalRequest
        p.SiteName3 = SiteName
        p.SiteCodesToRemove = SiteCodesToRemove
        p.StaffId = StaffId
        p.CoreSession = WL

        Dim r As SiteRemovalRequest = _comodLockForm.DoProcess( _
            Nothing, _
            AddressOf CheckStaffSiteRemoval, _
            p, _
            "", _
            "", _
            False, _
            True, _
            False _
        )

        ' A Nothing result returns False and leaves both ByRef outputs untouched.
        If r Is Nothing Then Return False
        If r.Succeeded = True Then
            outSiteUsage = New SiteUsage(r.SiteUsage2)
            Return True
        Else
            ' ErrorText is copied as it stands, so the caller gets Nothing if the check never set
            ' it.
            outError = r.ErrorText
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Holds before and after copies of a staff member's list, detail and HR records for one staff
    ''' id and site, together with the result fields ErrorMessage and IsSaved.
    ''' </summary>
    Private Class AuditRequest
        Public SiteCode As String
        Public IsRemoved As Boolean
        Public OriginalStaffList As StaffList
        Public UpdatedStaffList As StaffList
        Public OriginalDetailItem As StaffDetailListItem
        Public UpdatedDetailItem As StaffDetailListItem
        Public OriginalStaffItem As StaffListItem
        Public UpdatedStaffItem As StaffListItem
        Public IsTerminated As Boolean
        Public OriginalHrItem As HRStaffListItem
        Public UpdatedHrItem As HRStaffListItem
        Public DepartmentName As String
        Public PayGroupName As String
        Public StaffId As Long
        Public SiteDepartments As Departments
        Public EffectiveDate As DateTime
        Public StaffDetails As StaffDetailList
        Public HrStaffList As HRStaffList
        Public ErrorMessage As String
        Public IsSaved As Boolean
        Public CoreApi As Core
        Public AuditLog As AuditList
        Public StaffStates As StaffListWithStates
    End Class

    ''' <summary>
    ''' ValidateSiteRemoval sets SiteName3, SiteCodesToRemove, StaffId and CoreSession on this
    ''' object, and afterwards reads Succeeded, SiteUsage2 and ErrorText from the returned one.
    ''' </summary>
    Private Class SiteRemovalRequest
        Public SiteName3 As String
        Public SiteCodesToRemove As List(Of String)
        Public StaffId As Long
        Public SiteUsage2 As StaffSiteUsage
        Public StaffListBefore As StaffList
        Public StaffListAfter As StaffList
        Public StaffItemBefore As StaffListItem
        Public StaffItemAfter As StaffListItem
        Public IsValid As Boolean
        Public DetailBefore As StaffDetailListItem
        Public DetailAfter As StaffDetailListItem
        Public IsChanged As Boolean
        Public HrItemBefore As HRStaffListItem
        Public HrItemAfter As HRStaffListItem
        Public SiteCodeFilter As String
        Public StaffCodeFilter As String
        Public StaffListResult As StaffList
        ''' <summary>
        ''' Created with each instance, so a new request never holds Nothing here or in
        ''' RemovedCodes.
        ''' </summary>
        Public LocalRefresh As New LocalCopyRefresh(False)
        Public ErrorText As String
        Public RemovedCodes As New List(Of String)
        Public Succeeded As Boolean
        Public CoreSession As Core
    End Class

    Private Class MobileUserListRequest
        Public Title As String
        ''' <summary>
        ''' Both lists start empty rather than Nothing for every new request.
        ''' </summary>
        Public MobileStaffListFileLines As New List(Of String)
        Public Code As String
        Public Codes As New List(Of String)
        Public IsActive As Boolean
        Public CoreApi As Core
    End Class

    Partial Private Class StaffCodeComparer
        Implements IComparer(Of StaffListItem)

        ''' <summary>
        ''' The constructor replaces this initial empty list with the result of _comodMain.Clone
        ''' applied to the codes passed in.
        ''' </summary>
        Private mStaffCodes As New List(Of String)

        Public Sub New(ByVal StaffCodes As List(Of String))
            mStaffCodes = _comodMain.Clone(Of List(Of String))(StaffCodes)
        End Sub
    End Class

End Module

End Namespace
