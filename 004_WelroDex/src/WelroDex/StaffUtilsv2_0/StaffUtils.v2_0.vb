' Wraps staff-related calls on the core API and session objects and provides helpers that reshape
' staff lists and shift templates. Each call wrapper builds a fresh request object, passes input
' fields from the caller's request, and lets the call fill the fresh object's result fields. The
' fresh object is returned to the caller, so it carries only what the call or the wrapper put into
' it. The update wrappers also copy the caller's before/after data and refresh outcome onto the
' result when a local refresh was asked for. The remaining functions convert a StaffList into
' code-keyed collections, split off non-payroll staff, and rotate a seven-day shift template so
' the week starts on a chosen day.
#Region " Imports "

Imports WelroDex._comodMain

#End Region

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

#Region " Variables "

  ''' <summary>
  ''' Module-level field, so a single value is shared by every caller of this module for the life of
  ''' the application.
  ''' </summary>
  Private _emailSent As Boolean = False

#End Region

#Region " _GetStaffAudit "

#Region " Call Function "

  ''' <summary>
  ''' Reads SiteCode and StaffId from call_details; the audit log and error message are only given
  ''' values by the API call below. IsSaved on the result holds the call's Boolean outcome, and no
  ''' input fields of call_details are copied onto it.
  ''' </summary>
  Private Function QueryStaffAudit(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                   ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    cst.IsSaved = call_details.CoreApi.GetStaffAudit(call_details.SiteCode, _
                                                     call_details.StaffId, _
                                                     cst.AuditLog, _
                                                     cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _GetStaffWithDepartments "

#Region " Call Function "

  ''' <summary>
  ''' Only SiteCode is read from call_details. The original list, updated list, departments and
  ''' error message are all handed to GetStaffWithDepartments to be filled on the new result object.
  ''' </summary>
  Private Function QueryStaffWithDepartments(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                             ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    cst.IsSaved = call_details.CoreApi.GetStaffWithDepartments(call_details.SiteCode, _
                                                               cst.OriginalStaffList, _
                                                               cst.UpdatedStaffList, _
                                                               cst.SiteDepartments, _
                                                               cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _GetStaffWithStates "

#Region " Call Function "

  ''' <summary>
  ''' Same pattern as the other queries, with site code in and staff states plus error message out
  ''' on the new result.
  ''' </summary>
  Private Function QueryStaffWithStates(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                        ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    cst.IsSaved = call_details.CoreApi.GetStaffWithStates(call_details.SiteCode, _
                                                          cst.StaffStates, _
                                                          cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _GetStaffDetail "

#Region " Call Function "

  ''' <summary>
  ''' EffectiveDate is passed along with SiteCode, so the details returned depend on the date the
  ''' caller set on its request.
  ''' </summary>
  Private Function QueryStaffDetail(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                    ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    cst.IsSaved = call_details.CoreApi.GetStaffDetail(call_details.SiteCode, _
                                                      call_details.EffectiveDate, _
                                                      cst.StaffDetails, _
                                                      cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _GetHRStaffList "

#Region " Call Function "

  ''' <summary>
  ''' Mirrors QueryStaffDetail, taking SiteCode and EffectiveDate, but fills HrStaffList on the
  ''' result instead of StaffDetails.
  ''' </summary>
  Private Function QueryHrStaffList(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                    ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    cst.IsSaved = call_details.CoreApi.GetHRStaffList(call_details.SiteCode, _
                                                      call_details.EffectiveDate, _
                                                      cst.HrStaffList, _
                                                      cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _GetStaffItemWithNotes "

#Region " Call Function "

  Private Function QueryStaffItemWithNotes(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                           ByVal call_details As AuditRequest) As AuditRequest

    Dim cst As New AuditRequest

    ' IsRemoved and IsTerminated are taken from call_details rather than cst. Whatever is
    ' exchanged through them therefore belongs to the caller's request object, and the returned
    ' cst does not carry them.
    cst.IsSaved = call_details.CoreApi.GetStaffItemWithNotes(call_details.SiteCode, _
                                                             call_details.StaffId, _
                                                             cst.OriginalStaffItem, _
                                                             cst.UpdatedStaffItem, _
                                                             call_details.IsRemoved, _
                                                             cst.OriginalDetailItem, _
                                                             cst.UpdatedDetailItem, _
                                                             call_details.IsTerminated, _
                                                             cst.OriginalHrItem, _
                                                             cst.UpdatedHrItem, _
                                                             cst.DepartmentName, _
                                                             cst.PayGroupName, _
                                                             cst.ErrorMessage)

    Return cst

  End Function

#End Region

#End Region

#Region " _UpdateStaff_ "

#Region " Call Function "

  ''' <summary>
  ''' Sends the audit description, SiteName3, both staff lists and the caller's LocalRefresh to
  ''' UpdateStaff. RemovedCodes and ErrorText come back on the new result, and Succeeded holds the
  ''' call's outcome.
  ''' </summary>
  Private Function UpdateStaffRecord(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                     ByVal call_details As SiteRemovalRequest) As SiteRemovalRequest

    Dim cst As New SiteRemovalRequest

    cst.Succeeded = call_details.CoreSession.UpdateStaff(_comodMain.GetAuditDescription(), _
                                                         call_details.SiteName3, _
                                                         call_details.StaffListBefore, _
                                                         call_details.StaffListAfter, _
                                                         call_details.LocalRefresh, _
                                                         cst.RemovedCodes, _
                                                         cst.ErrorText)

    ' cst is new, so without this copy the caller would get default values in place of the lists
    ' and refresh outcome held by call_details after the call. The copy into cst.LocalRefresh
    ' depends on a new SiteRemovalRequest already holding a LocalRefresh object. When DoRefresh is
    ' False, none of these fields are set on the result.
    If call_details.LocalRefresh.DoRefresh Then
      cst.StaffListBefore = call_details.StaffListBefore
      cst.StaffListAfter = call_details.StaffListAfter
      cst.LocalRefresh.RefreshFailed = call_details.LocalRefresh.RefreshFailed
      cst.LocalRefresh.FailReason = call_details.LocalRefresh.FailReason
    End If

    Return cst

  End Function

#End Region

#End Region

#Region " _UpdateStaffItemWithNotes "

#Region " Call Function "

  Private Function SaveStaffItemWithNotes(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                          ByVal call_details As SiteRemovalRequest) As SiteRemovalRequest

    Dim cst As New SiteRemovalRequest

    ' Passes the staff item, detail item and HR item as before/after pairs, together with IsValid,
    ' IsChanged, both filters and the caller's LocalRefresh. Only ErrorText is supplied from cst.
    cst.Succeeded = call_details.CoreSession.UpdateStaffItemWithNotes(_comodMain.GetAuditDescription(), _
                                                                      call_details.SiteName3, _
                                                                      call_details.StaffItemBefore, _
                                                                      call_details.StaffItemAfter, _
                                                                      call_details.IsValid, _
                                                                      call_details.DetailBefore, _
                                                                      call_details.DetailAfter, _
                                                                      call_details.IsChanged, _
                                                                      call_details.HrItemBefore, _
                                                                      call_details.HrItemAfter, _
                                                                      call_details.SiteCodeFilter, _
                                                                      call_details.StaffCodeFilter, _
                                                                      call_details.LocalRefresh, _
                                                                      cst.ErrorText)

    ' Same reasoning as in UpdateStaffRecord. All six before/after items and both filters are
    ' carried back on the result only when the caller asked for a local refresh, and
    ' cst.LocalRefresh must already exist on a new request.
    If call_details.LocalRefresh.DoRefresh Then
      cst.StaffItemBefore = call_details.StaffItemBefore
      cst.StaffItemAfter = call_details.StaffItemAfter
      cst.DetailBefore = call_details.DetailBefore
      cst.DetailAfter = call_details.DetailAfter
      cst.HrItemBefore = call_details.HrItemBefore
      cst.HrItemAfter = call_details.HrItemAfter
      cst.SiteCodeFilter = call_details.SiteCodeFilter
      cst.StaffCodeFilter = call_details.StaffCodeFilter
      cst.LocalRefresh.RefreshFailed = call_details.LocalRefresh.RefreshFailed
      cst.LocalRefresh.FailReason = call_details.LocalRefresh.FailReason
    End If

    Return cst

  End Function

#End Region

#End Region

#Region " _ReplaceSelectedStaffMembers "

#Region " Call Function "

  Private Function ReplaceSelectedStaff(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                        ByVal call_details As SiteRemovalRequest) As SiteRemovalRequest

    Dim cst As New SiteRemovalRequest

    ' A LocalCopyRefresh constructed with False is passed instead of call_details.LocalRefresh. No
    ' refresh state from the caller takes part, and nothing beyond Succeeded, RemovedCodes and
    ' ErrorText is placed on the result.
    cst.Succeeded = call_details.CoreSession.ReplaceSelectedStaffMembers(_comodMain.GetAuditDescription(), _
                                                                         call_details.SiteName3, _
                                                                         call_details.StaffListResult, _
                                                                         New ObsaTo.Core.LocalCopyRefresh(False), _
                                                                         cst.RemovedCodes, _
                                                                         cst.ErrorText)

    Return cst

  End Function

#End Region

#End Region

#Region " _ValidateStaffSiteRemoval  "

#Region " Call Function "

  Private Function CheckStaffSiteRemoval(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                         ByVal call_details As SiteRemovalRequest) As SiteRemovalRequest

    Dim cst As New SiteRemovalRequest

    ' Given a staff id and the site codes to be removed from that staff member, the call fills
    ' SiteUsage2 and ErrorText on the result. Succeeded reports the validation outcome.
    cst.Succeeded = call_details.CoreSession.ValidateStaffSiteRemoval(call_details.SiteName3, _
                                                                      call_details.StaffId, _
                                                                      call_details.SiteCodesToRemove, _
                                                                      cst.SiteUsage2, _
                                                                      cst.ErrorText)

    Return cst

  End Function

#End Region

#End Region

#Region " _RemoveNonPayrollStaff "

  ''' <summary>
  ''' Removes non-payroll staff from a staff list.
  ''' </summary>
  ''' <param name="inoutStaffList">[in/out] Staff list.</param>
  ''' <param name="outNonPayrollStaff">[out] Non-payroll staff.</param>
  Public Sub RemoveNonPayrollStaff(ByRef inoutStaffList As ObsaTo.Core.StaffList, _
                                   ByRef outNonPayrollStaff As ObsaTo.Core.StaffList)

    ' Any list the caller passed in as outNonPayrollStaff is discarded and replaced, so the out
    ' list holds only items moved by this call. If no item is non-payroll, it is empty.
    outNonPayrollStaff = New ObsaTo.Core.StaffList

    ' Walks from the end so RemoveAt never shifts an index that has not yet been visited. A side
    ' effect is reversed order: with non-payroll items at indices 1 and 3, the out list holds the
    ' copy of item 3 first, then item 1.
    For StaffIndex As Integer = inoutStaffList.Items.Count - 1 To 0 Step -1

      If inoutStaffList.Items(StaffIndex).IsNonPayroll Then

        ' A copy is added before the original is removed from the input list. The FASTER flag
        ' selects APIClone; otherwise a JSON serialise/deserialise round trip builds a new
        ' StaffListItem from the serialised fields.
        If ObsaTo.Core.FASTER Then
          outNonPayrollStaff.Items.Add(ObsaTo.Core.APIClone(Of ObsaTo.Core.StaffListItem)(inoutStaffList.Items(StaffIndex)))
        Else
          outNonPayrollStaff.Items.Add(ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffListItem)(ObsaTo.Core.JSONSerialise(inoutStaffList.Items(StaffIndex))))
        End If

        inoutStaffList.Items.RemoveAt(StaffIndex)

      End If

    Next

  End Sub

#End Region

#Region " Additional Functions "

#Region " _UpdateMobileStaffList "

#Region " Call Function "

  ''' <summary>
  ''' IsActive on the result holds the Boolean returned by UpdateMobileStaffList. The single code it
  ''' returns is written into cst.Code.
  ''' </summary>
  Private Function SaveMobileStaffList(ByVal update_percentage As _comodLockForm.delUpdatePercentage, _
                                       ByVal call_details As MobileUserListRequest) As MobileUserListRequest

    Dim cst As New MobileUserListRequest

    cst.IsActive = call_details.CoreApi.UpdateMobileStaffList(_comodMain.GetAuditDescription(), _
                                                              call_details.Title, _
                                                              call_details.MobileStaffListFileLines, _
                                                              cst.Code)
    ' In VB, a Nothing string compares equal to "", so both an empty and a Nothing code are
    ' skipped. This relies on Codes existing on a new MobileUserListRequest.
    If cst.Code <> "" Then cst.Codes.Add(cst.Code)

    Return cst

  End Function

#End Region

#End Region

#Region " _ConvertTo_clStaff "

  ''' <summary>
  ''' A Nothing list yields an empty clStaff instead of an error. Otherwise each item is mapped by
  ''' MapStaffItemToEntry and added in the list's original order.
  ''' </summary>
  Public Function ConvertToclStaffForPrinting(ByVal StaffList As ObsaTo.Core.StaffList) As clStaff

    Dim cstaff As clStaff
    Dim staff_index As Integer

    cstaff = New clStaff

    If StaffList IsNot Nothing Then

      For staff_index = 0 To StaffList.Items.Count - 1

        cstaff.Add(MapStaffItemToEntry(StaffList.Items(staff_index)))

      Next

    End If

    Return cstaff

  End Function

  ''' <summary>
  ''' Keys the mapped entries by each item's Code, so they come back in the default string
  ''' comparer's order, not list order. A repeated Code makes SortedList.Add throw
  ''' ArgumentException, and a Nothing Code throws ArgumentNullException.
  ''' </summary>
  Public Function ConvertToclStaffToList(ByVal StaffList As ObsaTo.Core.StaffList) As SortedList(Of String, clStaff.Entry)

    Dim c_Staff As SortedList(Of String, clStaff.Entry)
    Dim staff_list_index As Integer

    c_Staff = New SortedList(Of String, clStaff.Entry)

    If StaffList IsNot Nothing Then

      For staff_list_index = 0 To StaffList.Items.Count - 1

        c_Staff.Add(StaffList.Items(staff_list_index).Code, MapStaffItemToEntry(StaffList.Items(staff_list_index)))

      Next

    End If

    Return c_Staff

  End Function

  ''' <summary>
  ''' Unlike the StaffList overload, there is no Nothing check here, so StaffList must not be
  ''' Nothing or reading Count throws. Items are mapped in list order.
  ''' </summary>
  Public Function ConvertToclStaffForPrinting(ByVal StaffList As List(Of ObsaTo.Core.StaffListItem)) As clStaff

    Dim cstaff As clStaff
    Dim staff_index As Integer

    cstaff = New clStaff

    For staff_index = 0 To StaffList.Count - 1

      cstaff.Add(MapStaffItemToEntry(StaffList.Item(staff_index)))

    Next

    Return cstaff

  End Function

#End Region

#Region " _ConvertTo_clStaffExt "

  ''' <summary>
  ''' Same keying rules as ConvertToclStaffToList, including failure on duplicate or Nothing codes.
  ''' Each entry is built by BuildStaffEntry, which also receives SiteCode, so the entries depend on
  ''' the site passed in.
  ''' </summary>
  Public Function ConvertToclStaffExtToList(ByVal SiteCode As String, _
                                            ByVal StaffList As ObsaTo.Core.StaffList) As SortedList(Of String, clStaffExt.Entry)

    Dim c_Staff As SortedList(Of String, clStaffExt.Entry)
    Dim staff_list_index As Integer

    c_Staff = New SortedList(Of String, clStaffExt.Entry)

    If StaffList IsNot Nothing Then

      For staff_list_index = 0 To StaffList.Items.Count - 1

        c_Staff.Add(StaffList.Items(staff_list_index).Code, BuildStaffEntry(SiteCode, StaffList.Items(staff_list_index)))

      Next

    End If

    Return c_Staff

  End Function

#End Region

#Region " _ConvertTo sorted list "

  ''' <summary>
  ''' Keys the StaffListItem values themselves by Code, with no mapping step. A duplicate or Nothing
  ''' Code makes Add throw, and a Nothing list gives an empty SortedList.
  ''' </summary>
  Public Function ConvertToStaffListToSortedList(ByVal StaffList As ObsaTo.Core.StaffList) As SortedList(Of String, ObsaTo.Core.StaffListItem)

    Dim staff_list As SortedList(Of String, ObsaTo.Core.StaffListItem)
    Dim staff_list_index As Integer

    staff_list = New SortedList(Of String, ObsaTo.Core.StaffListItem)

    If StaffList IsNot Nothing Then

      For staff_list_index = 0 To StaffList.Items.Count - 1

        staff_list.Add(StaffList.Items(staff_list_index).Code, StaffList.Items(staff_list_index))

      Next

    End If

    Return staff_list

  End Function

#End Region

#Region " _MakeDisplayDays "

  ''' <summary>
  ''' Creates a list of day item entries and assigns it to the schedule view daily display.
  ''' </summary>
  ''' <param name="SiteCode">[in] Site code</param>
  ''' <param name="StaffListItem">[in] List item from the staff schedule view mobile item.</param>
  ''' <param name="LeaveTemplateWeek">[in] selected leave type</param>
  ''' <param name="StartingDateIndex">[in] starting date index on the start of week basis</param>
  ''' <returns>The days of the week, starting from the starting date index.</returns>
  Public Function StandardShiftDisplayDays(ByVal SiteCode As String, _
                                           ByVal StaffListItem As ObsaTo.Core.StaffListItem, _
                                           ByVal LeaveTemplateWeek As String, _
                                           ByVal StartingDateIndex As Integer) As List(Of ObsaTo.Core.ShiftTemplate.Day)

    ' Rotates the seven days of one shift template so the list starts at StartingDateIndex and
    ' wraps round. For example, a start of 2 gives days 2, 3, 4, 5, 6, 0, 1. StartingDateIndex
    ' must be 0 to 6: above 6, the second loop reads Days(7) onward, and below 0, the first loop
    ' starts at a negative index.
    Dim ListOfDays As New List(Of ObsaTo.Core.ShiftTemplate.Day)
    Dim DayIndex As Integer

    For DayIndex = StartingDateIndex To 6

      ' LeaveTemplateWeek goes through CInt, so it must hold a numeric string, such as "1" for
      ' template 1. A non-numeric value throws InvalidCastException, and the site and template
      ' lookups are repeated for every day.
      ListOfDays.Add(StaffListItem.SiteInfo(SiteCode).ShiftTemplates(CInt(LeaveTemplateWeek)).Days(DayIndex))

    Next

    For DayIndex = 0 To StartingDateIndex - 1

      ListOfDays.Add(StaffListItem.SiteInfo(SiteCode).ShiftTemplates(CInt(LeaveTemplateWeek)).Days(DayIndex))

    Next

    Return ListOfDays

  End Function

  ''' <summary>
  ''' Creates a list of day item entries and assigns it to the schedule view daily display.
  ''' </summary>
  ''' <param name="Shifts">[in] Shift template.</param>
  ''' <param name="StartingDateIndex">[in] starting date index on the start of week basis</param>
  ''' <returns>The days of the week keyed by day index, starting from the starting date index.</returns>
  Public Function StandardShiftDisplayDays(ByVal Shifts As ObsaTo.Core.ShiftTemplate, _
                                           ByVal StartingDateIndex As Integer) As clUnSortedList(Of Integer, ObsaTo.Core.ShiftTemplate.Day)

    ' Applies the same rotation to a template the caller already has, keeping each day's original
    ' index as its key. For a start of 5, entries are added with keys 5, 6, 0, 1, 2, 3, 4, and the
    ' same 0 to 6 range applies to StartingDateIndex.
    Dim ListOfDays As clUnSortedList(Of Integer, ObsaTo.Core.ShiftTemplate.Day)
    Dim DayIndex As Integer

    ListOfDays = New clUnSortedList(Of Integer, ObsaTo.Core.ShiftTemplate.Day)

    For DayIndex = StartingDateIndex To 6

      ListOfDays.Add(DayIndex, Shifts.Days(DayIndex))

    Next

    For DayIndex = 0 To StartingDateIndex - 1

      ListOfDays.Add(DayIndex, Shifts.Days(DayIndex))

    Next

    Return ListOfDays

  End Function

#End Region

#End Region

End Module
End Namespace
