' Shared wrappers for the staff list form. Each casts its argument, or takes a store or staff
' entry, and forwards one call to the form, the location store, pay-group loading or the site
' access check. GetStaffAge is the only one with logic of its own.
Imports WelroDex

Namespace StaffRoster
Partial Class StaffListForm

    Friend Shared Sub RunSizeStaffListColumns(ByVal form As Object)
        DirectCast(form, StaffListForm).SizeStaffListColumns()
    End Sub

    Friend Shared Sub ShowPayrollExport(ByVal form As Object)
        DirectCast(form, StaffListForm).ShowExportForPayroll()
    End Sub

    Friend Shared Sub SaveWindowLocation(ByVal form As Object)
        _comodSerialise.WriteLocOpts(DirectCast(form, Form))
    End Sub

    ''' <summary>Loads the pay groups of the batch; "" loads the site's own.</summary>
    Private Shared Sub LoadPayGroups(ByVal payGroupBatch As String)
        _comodSerialise.CentralisedReadPayGroups(payGroupBatch)
    End Sub

    Friend Shared Function CheckFormAccess(ByVal form As Form, ByVal siteName As String, ByVal access As clAccess) As Boolean
        Return Global.App.RosterHelpers.CheckUserSiteAccess(form, siteName, access)
    End Function

    Private Shared Function GetSourceValue(ByVal store As StoreItem) As String
        Return store.Username
    End Function

    ''' <summary>Whole years from the staff member's date of birth to the given date.</summary>
    Private Shared Function GetStaffAge(ByVal staffEntry As clStaff.Entry, ByVal onDate As Date) As Integer
        ' Starts from the difference in years, then takes one off if the birthday has not yet come
        ' in onDate's year. For example, DOB 15 Aug 1990 on 10 Aug 2024 gives 34, then 33.
        Dim years As Integer = onDate.Year - staffEntry.DOB.Year
        ' Both sides drop the time of day. A DOB of 29 Feb moves to 28 Feb in a non-leap year, so
        ' the year counts from that day.
        If onDate.Date < staffEntry.DOB.Date.AddYears(years) Then years -= 1
        Return years
    End Function

End Class
End Namespace
