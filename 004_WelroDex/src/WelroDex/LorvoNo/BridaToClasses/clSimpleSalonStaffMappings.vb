' Keeps staff link records loaded from a DataTable, writes them back to link_StaffMapping as
' batched UPDATE statements, deletes rows whose link IDs are no longer held, and looks mappings up
' by staff code or by company and operator. A nested index groups mappings by DomeOperatorID, each
' paired with its site mapping. FindMapping uses it to resolve an operator at a site: first by
' exact site, then by any site sharing the central site code, and it records the outcome in an
' exception record. clExceptionInfo collects those records and renders them as a sorted DataTable.
' BuildIndex must fill OperatorIndex before FindMapping or ResolveStaffCode read it.
Imports WelroDex.LorvoNo.ssClasses
Imports System.Data

Namespace WelroDex.LorvoNo.BridaToClasses

<Serializable()>
Partial Public Class clSimpleSalonStaffMappings
    ''' <summary>
    ''' One link_StaffMapping row, with every field held as a String.
    ''' </summary>
    Public Class clStaffMapping
        Public StaffLinkID As String
        Public DomeCompanyID As String
        Public DomeOperatorID As String
        Public CentralSiteCode As String
        Public Sitecode As String
        Public StaffCode As String
        Public SiteCompanyID As String
        Public OperatorID As String
        ''' <summary>
        ''' Blank values let callers such as BuildIndex compare fields with "" without checking for
        ''' Nothing first.
        ''' </summary>
        Public Sub New()
            StaffLinkID = ""
            DomeCompanyID = ""
            DomeOperatorID = ""
            CentralSiteCode = ""
            Sitecode = ""
            StaffCode = ""
            SiteCompanyID = ""
            OperatorID = ""
        End Sub
        ''' <summary>
        ''' Reads columns by name, so a missing column throws, and a DBNull value fails the
        ''' conversion to String.
        ''' </summary>
        Public Sub New(ByVal dr As DataRow)
            StaffLinkID = dr("StaffLinkID")
            DomeCompanyID = dr("DomeCompanyID")
            DomeOperatorID = dr("DomeOperatorID")
            CentralSiteCode = dr("CentralSiteCode")
            Sitecode = dr("Sitecode")
            StaffCode = dr("StaffCode")
            SiteCompanyID = dr("SiteCompanyID")
            OperatorID = dr("OperatorID")
        End Sub
        Public Function getUpdateSQL() As String
            Dim u As New Utils
            Return "UPDATE link_StaffMapping SET DomeCompanyID='@DomeCompanyID',DomeOperatorID='@DomeOperatorID',CentralSiteCode='@CentralSiteCode',Sitecode='@Sitecode',StaffCode='@StaffCode',SiteCompanyID='@SiteCompanyID',OperatorID='@OperatorID' WHERE Sitecode='@Sitecode' AND StaffCode='@StaffCode'" _
                .Replace("@DomeCompanyID", u.EscapeSql(DomeCompanyID)) _
                .Replace("@DomeOperatorID", u.EscapeSql(DomeOperatorID)) _
                .Replace("@CentralSiteCode", u.EscapeSql(CentralSiteCode)) _
                .Replace("@Sitecode", u.EscapeSql(Sitecode)) _
                .Replace("@StaffCode", u.EscapeSql(StaffCode)) _
                .Replace("@SiteCompanyID", u.EscapeSql(SiteCompanyID)) _
                .Replace("@OperatorID", u.EscapeSql(OperatorID))
        End Function
        ''' <summary>
        ''' Returns True whenever Run_SportalSqlCmd returns without throwing.
        ''' </summary>
        Public Function DoUpdate() As Boolean
            Dim u As New Utils
            Run_SportalSqlCmd(Me.getUpdateSQL())
            Return True
        End Function
    End Class
    ''' <summary>
    ''' The records FindMapping produces, kept as a list so MakeDataTable can sort and tabulate
    ''' them.
    ''' </summary>
    Public Class clExceptionInfo
        Inherits List(Of clExceptStaff)
        Public Class clExceptStaff
            Public EType As eExcept
            Public DomeID As String
            Public EmpMainSite As String
            Public NewSiteCode As String
            Public StaffCode As String
            Public FirstName As String
            Public Surname As String
        End Class
        ''' <summary>
        ''' FindMapping starts each record at OK and changes it only when the exact-site match
        ''' fails.
        ''' </summary>
        Public Enum eExcept
            NO_LINKED_DOMEID
            STAFF_NOT_IN_SITE
            STAFF_PAYROLL_CREATE
            STAFF_NEEDS_ALSO_WORKS_AT
            OK = 99
        End Enum
        ''' <summary>
        ''' OK and any value not listed decode to "Other".
        ''' </summary>
        Public Function DecodeEnum(ByVal eItem As eExcept) As String
            Dim s As String
            Select Case eItem
                Case eExcept.NO_LINKED_DOMEID
                    s = "No Linked SilkId"
                Case eExcept.STAFF_NOT_IN_SITE
                    s = "Staff not registered in site"
                Case eExcept.STAFF_PAYROLL_CREATE
                    s = "Staff with worked hours missing from sales data"
                Case eExcept.STAFF_NEEDS_ALSO_WORKS_AT
                    s = "Staff not registered for Branch sales export"
                Case Else
                    s = "Other"
            End Select
            Return s
        End Function
        ''' <summary>
        ''' Adds the columns without types, and only BridaToEmployee gets a default (""). Each row
        ''' also sets that column explicitly.
        ''' </summary>
        Public Function MakeDataTable() As DataTable
            Dim t As New DataTable
            With t
                .Columns.Add.ColumnName = clCols.eName
                .Columns.Add.ColumnName = clCols.CurrentSiteCode
                .Columns.Add.ColumnName = clCols.NewSiteCode
                .Columns.Add.ColumnName = clCols.StaffCode
                .Columns.Add.ColumnName = clCols.FirstName
                .Columns.Add.ColumnName = clCols.Surname
                .Columns.Add.ColumnName = clCols.eType
                .Columns.Add.ColumnName = clCols.DomeId
                With .Columns.Add
                    .ColumnName = clCols.BridaToEmployee
                    .DefaultValue = ""
                End With
                ' Sorts this list in place, so the caller's list order changes as a side effect of
                ' building the table.
                Me.Sort(AddressOf bby)
                For Each c As clExceptStaff In Me
                    Dim dr As DataRow = .NewRow
                    dr.Item(clCols.CurrentSiteCode) = c.EmpMainSite
                    dr.Item(clCols.DomeId) = c.DomeID
                    dr.Item(clCols.eName) = DecodeEnum(c.EType)
                    dr.Item(clCols.eType) = c.EType
                    dr.Item(clCols.FirstName) = c.FirstName
                    dr.Item(clCols.NewSiteCode) = c.NewSiteCode
                    dr.Item(clCols.StaffCode) = c.StaffCode
                    dr.Item(clCols.Surname) = c.Surname
                    dr.Item(clCols.BridaToEmployee) = ""
                    .Rows.Add(dr)
                Next
            End With
            Return t
        End Function
        Public Class clCols
            Public Shared eName As String = "eName"
            Public Shared DomeId As String = "DomeId"
            Public Shared [Select] As String = "Select"
            Public Shared CurrentSiteCode As String = "CurrentSiteCode"
            Public Shared NewSiteCode As String = "NewSiteCode"
            Public Shared StaffCode As String = "StaffCode"
            Public Shared FirstName As String = "FirstName"
            Public Shared Surname As String = "Surname"
            Public Shared eType As String = "eType"
            Public Shared BridaToEmployee As String = "BridaToEmployee"
        End Class

        ''' <summary>
        ''' Sorts by the decoded text first and the first name second. For example, "No Linked
        ''' SilkId &gt; Zoe" comes before "Staff not registered in site &gt; Ann". A FirstName of
        ''' Nothing concatenates as empty text.
        ''' </summary>
        Private Function bby(ByVal a As clExceptStaff, ByVal b As clExceptStaff) As Integer
            Return (DecodeEnum(a.EType) & " > " & a.FirstName).CompareTo(DecodeEnum(b.EType) & " > " & b.FirstName)
        End Function
    End Class

    Partial Friend Class DomeOperatorIndex
        ''' <summary>
        ''' Maps each DomeOperatorID to every site and staff pair linked to it. BuildIndex clears it
        ''' rather than creating it, so it must already exist.
        ''' </summary>
        Public OperatorIndex As SortedList(Of String, List(Of SiteStaffPair))
        ''' <summary>
        ''' Supplies the StaffMappings and SiteMappings that BuildIndex and FindMapping read.
        ''' </summary>
        Private SlScl As clLorvoNoConfig

        ''' <summary>
        ''' Rebuilds the index from scratch. A staff item is skipped when its Sitecode has no site
        ''' mapping or its DomeOperatorID is empty. An operator linked at several sites gets one
        ''' pair per site, in Items order.
        ''' </summary>
        Public Sub BuildIndex()
            Dim StaffItem As clStaffMapping
            Dim Sitecode As String
            Dim Site As clSimpleSalonSiteMappings.clSiteMapping
            OperatorIndex.Clear()
            With SlScl
                For i As Integer = 0 To .StaffMappings.Items.Count - 1
                    StaffItem = .StaffMappings.Items(i)
                    Sitecode = StaffItem.Sitecode
                    Site = .SiteMappings(Sitecode)
                    If Site IsNot Nothing Then
                        If StaffItem.DomeOperatorID <> "" Then
                            If Not OperatorIndex.ContainsKey(StaffItem.DomeOperatorID) Then
                                OperatorIndex.Add(StaffItem.DomeOperatorID, New List(Of SiteStaffPair))
                            End If
                            OperatorIndex(StaffItem.DomeOperatorID).Add(New SiteStaffPair(Site, StaffItem))
                        End If
                    End If
                Next
            End With
        End Sub

        ''' <summary>
        ''' Returns "" when there is no mapping, the plain staff code for the requested site, or
        ''' code@site when the mapping came from another site. For example, staff S12 found only at
        ''' site B while site A was asked for gives "S12@B".
        ''' </summary>
        Public Function ResolveStaffCode(ByVal SiteCode As String, ByVal DomeOperatorID As String, ByRef ExceptInfo As clExceptionInfo.clExceptStaff, ByVal Operators As SortedList(Of String, SSoperators.Operator)) As String
            Dim Mapping As clStaffMapping = FindMapping(SiteCode, DomeOperatorID, ExceptInfo, Operators)
            If Mapping Is Nothing Then
                Return ""
            ElseIf SiteCode <> Mapping.Sitecode Then
                Return Mapping.StaffCode & "@" & Mapping.Sitecode
            Else
                Return Mapping.StaffCode
            End If
        End Function

        ''' <summary>
        ''' Ends with one of three results: an exact site match (EType stays OK), a match at a
        ''' sibling site with the same CentralSiteCode (returned, but flagged), or Nothing with
        ''' NO_LINKED_DOMEID.
        ''' </summary>
        Public Function FindMapping(ByVal SiteCode As String, ByVal DomeOperatorID As String, ByRef ExceptInfo As clExceptionInfo.clExceptStaff, ByVal Operators As SortedList(Of String, SSoperators.Operator)) As clStaffMapping
            ' Always creates a new record, so the caller gets one even when the function returns
            ' Nothing.
            ExceptInfo = New clExceptionInfo.clExceptStaff
            Dim Site As clSimpleSalonSiteMappings.clSiteMapping
            Dim Found As Boolean
            With ExceptInfo
                .EType = clExceptionInfo.eExcept.OK
                .EmpMainSite = SiteCode
                .DomeID = DomeOperatorID
                .NewSiteCode = SiteCode
                ' Names are filled only when the operator appears in Operators; otherwise they
                ' stay Nothing.
                If Operators.ContainsKey(DomeOperatorID) Then
                    .FirstName = Operators(DomeOperatorID).firstname
                    .Surname = Operators(DomeOperatorID).lastname
                End If
            End With
            If Not OperatorIndex.ContainsKey(DomeOperatorID) Then
                ExceptInfo.EType = clExceptionInfo.eExcept.NO_LINKED_DOMEID
                Return Nothing
            End If
            ' An unknown site reports the same NO_LINKED_DOMEID as an unlinked operator.
            Site = SlScl.SiteMappings(SiteCode)
            If Site Is Nothing Then
                ExceptInfo.EType = clExceptionInfo.eExcept.NO_LINKED_DOMEID
                Return Nothing
            End If
            Found = False
            For i As Integer = 0 To OperatorIndex(DomeOperatorID).Count - 1
                ' An exact match needs both CentralSiteCode and Sitecode to agree. The first
                ' matching pair wins.
                If Site.CentralSiteCode = OperatorIndex(DomeOperatorID)(i).Site.CentralSiteCode AndAlso Site.Sitecode = OperatorIndex(DomeOperatorID)(i).Site.Sitecode Then
                    ExceptInfo.StaffCode = OperatorIndex(DomeOperatorID)(i).Staff.StaffCode
                    Found = True
                    Return OperatorIndex(DomeOperatorID)(i).Staff
                End If
            Next
            ' Found is still False here, because a match in the loop above returns immediately.
            If Not Found Then
                Dim OtherSiteStaff As clStaffMapping = Nothing
                For i As Integer = 0 To OperatorIndex(DomeOperatorID).Count - 1
                    ' Fallback: takes the first pair whose site shares the requested site's
                    ' CentralSiteCode.
                    If Site.CentralSiteCode = OperatorIndex(DomeOperatorID)(i).Site.CentralSiteCode Then
                        ExceptInfo.StaffCode = OperatorIndex(DomeOperatorID)(i).Staff.StaffCode
                        ExceptInfo.EmpMainSite = OperatorIndex(DomeOperatorID)(i).Staff.Sitecode
                        Found = True
                        OtherSiteStaff = OperatorIndex(DomeOperatorID)(i).Staff
                        Exit For
                    End If
                    ' Each non-matching entry overwrites EmpMainSite, so when nothing matches it
                    ' ends at the last entry's site. For example, entries at sites X then Y with
                    ' no central match leave EmpMainSite = Y.
                    ExceptInfo.EmpMainSite = OperatorIndex(DomeOperatorID)(i).Staff.Sitecode
                Next
                If Found Then
                    ' The sibling mapping is returned either way. Only the exception type differs
                    ' with IsJV, and ResolveStaffCode turns the result into code@site.
                    If Site.IsJV() Then
                        ExceptInfo.EType = clExceptionInfo.eExcept.STAFF_NOT_IN_SITE
                    Else
                        ExceptInfo.EType = clExceptionInfo.eExcept.STAFF_NEEDS_ALSO_WORKS_AT
                    End If
                    Return OtherSiteStaff
                End If
                ExceptInfo.EType = clExceptionInfo.eExcept.NO_LINKED_DOMEID
            End If
            Return Nothing
        End Function

        Partial Friend Class SiteStaffPair
            ''' <summary>
            ''' Keeps the site mapping next to the staff item, so FindMapping compares site codes
            ''' without looking the site up again.
            ''' </summary>
            Public Site As clSimpleSalonSiteMappings.clSiteMapping
            Public Staff As clStaffMapping
        End Class
    End Class

    Public Items As List(Of clStaffMapping)
    ''' <summary>
    ''' The source table that MakeTable turns into Items.
    ''' </summary>
    Private StaffItemTb As DataTable
    ''' <summary>
    ''' Holds the StaffLinkIDs as loaded. DoUpdate removes those still in Items and deletes the rows
    ''' for whatever remains.
    ''' </summary>
    Private LinkIds As List(Of String)
    Public Sub New()
        Items = New List(Of clStaffMapping)
        LinkIds = New List(Of String)
    End Sub
    ''' <summary>
    ''' Adds the mapping unless one already links the same staff code at the same site to the same
    ''' operator.
    ''' </summary>
    Public Sub AddIfNew(ByVal Mapping As clStaffMapping)
        ' A linear scan. When a match already exists, its other fields are left unchanged.
        For Each m As clStaffMapping In Items
            If m.Sitecode = Mapping.Sitecode AndAlso m.StaffCode = Mapping.StaffCode AndAlso m.DomeOperatorID = Mapping.DomeOperatorID Then Return
        Next
        Items.Add(Mapping)
    End Sub
    ''' <summary>
    ''' Replaces Items with one mapping per row of StaffItemTb and records each row's link ID for
    ''' the delete pass in DoUpdate.
    ''' </summary>
    Private Sub MakeTable()
        Items.Clear()
        LinkIds.Clear()
        For Each r As DataRow In StaffItemTb.Rows
            Dim c As New clStaffMapping(r)
            Items.Add(c)
            LinkIds.Add(c.StaffLinkID)
        Next
    End Sub
    ''' <summary>
    ''' Flushes when i Mod 20 = 0, so the first batch holds only item 0 and later batches hold 20
    ''' items. With 45 items the calls run 1, 20 and 20 statements, and the last 4 statements go out
    ''' with the delete.
    ''' </summary>
    Public Function DoUpdate() As Boolean
        Dim tb As New Utils
        Dim Sql As String = ""

        For i As Integer = 0 To Items.Count - 1
            ' List.Remove drops only the first occurrence, so the loop repeats until every copy of
            ' the ID is gone.
            While LinkIds.Contains(Items(i).StaffLinkID)
                LinkIds.Remove(Items(i).StaffLinkID)
            End While
            If Sql <> "" Then
                Sql = Sql & vbCrLf
            End If
            Sql += Items(i).getUpdateSQL()
            If i Mod 20 = 0 Then
                modSportal.Run_SportalSqlCmd(Sql)
                Sql = ""
            End If
        Next
        ' The IDs left are rows that were loaded but are no longer in Items. Their DELETE is
        ' appended to whatever statements are still unsent.
        If LinkIds.Count > 0 Then
            Dim sel As String = tb.MakeSel(LinkIds)
            Sql += " DELETE FROM link_StaffMapping"
            Sql = Sql & " WHERE StaffLinkID IN " & sel
        End If
        If Sql <> "" Then
            modSportal.Run_SportalSqlCmd(Sql)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Matches on staff code alone and returns the first item found, whatever its site.
    ''' </summary>
    Public Function getMappingByStaffCode(ByVal StaffCode As String) As clStaffMapping
        Dim i As Integer = FindStaffItem(StaffCode)
        If i >= 0 Then
            Return Items(i)
        Else
            Return Nothing
        End If
    End Function
    Private Function FindStaffItem(ByVal StaffCode As String) As Integer
        For i As Integer = 0 To Items.Count - 1
            If Items(i).StaffCode = StaffCode Then
                Return i
            End If
        Next

        Return -1
    End Function
    ''' <summary>
    ''' Returns the first item whose OperatorID matches and whose SiteCompanyID contains CompanyId
    ''' as a substring.
    ''' </summary>
    Public Function getMappingbySiteOperatorID(ByVal CompanyId As String, ByVal OperatorId As String) As clStaffMapping
        Dim i As Integer = FindOperator(CompanyId, OperatorId)
        If i >= 0 Then
            Return Items(i)
        Else
            Return Nothing
        End If

    End Function
    Public Function getMappingbyDomeOperatorID(ByVal CompanyId As String, ByVal OperatorId As String) As clStaffMapping
        Throw New Exception("Un-finished routine")
    End Function
    Private Function FindOperator(ByVal CompanyId As String, ByVal OperatorId As String) As Integer
        For i As Integer = 0 To Items.Count - 1
            If Items(i).OperatorID = OperatorId AndAlso Items(i).SiteCompanyID.Contains(CompanyId) Then
                Return i
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' A sortedlist of staff mappings By Staffcode, Since staffcodes should be specific enough to not duplicate
    ''' </summary>
    ''' <returns>It is possible for duplicate items to be in the list (and many) each item is a unique staff code.</returns>
    Public Function getSortedListByStaffCodes() As SortedList(Of String, clStaffMapping)

        ' When a staff code repeats, the first item keeps the key and the later ones are left out.
        Dim SortedList As New SortedList(Of String, clStaffMapping)
        Dim StaffCode As String
        For n As Integer = 0 To Me.Items.Count - 1
            StaffCode = Me.Items(n).StaffCode
            If Not SortedList.ContainsKey(StaffCode) Then
                SortedList.Add(StaffCode, Me.Items(n))
            End If
        Next
        Return SortedList
    End Function
    ''' <summary>
    ''' Keeps every mapping per staff code. Contains compares list entries by reference, so only the
    ''' same object twice is skipped.
    ''' </summary>
    Public Function getSortedListOfItemsByStaffCodes() As SortedList(Of String, List(Of clStaffMapping))

        Dim SortedList As New SortedList(Of String, List(Of clStaffMapping))
        Dim StaffCode As String
        For n As Integer = 0 To Me.Items.Count - 1
            StaffCode = Me.Items(n).StaffCode
            If Not SortedList.ContainsKey(StaffCode) Then
                SortedList.Add(StaffCode, New List(Of clStaffMapping))
            End If
            If Not SortedList.Item(StaffCode).Contains(Me.Items(n)) Then
                SortedList.Item(StaffCode).Add(Me.Items(n))
            End If
        Next
        Return SortedList
    End Function
    ''' <summary>
    ''' Keys are the whole SiteCompanyID string, then OperatorID. Items with an empty OperatorID are
    ''' skipped, and the first item wins a repeated pair.
    ''' </summary>
    Public Function getSortedListByCompanyIdByOperatorID() As SortedList(Of String, SortedList(Of String, clStaffMapping))

        Dim SortedList As New SortedList(Of String, SortedList(Of String, clStaffMapping))
        Dim CompanyId As String
        Dim OperatorId As String
        Dim StaffCode As String
        For n As Integer = 0 To Me.Items.Count - 1
            StaffCode = Me.Items(n).StaffCode
            CompanyId = Me.Items(n).SiteCompanyID
            OperatorId = Me.Items(n).OperatorID
            If OperatorId <> "" Then
                If Not SortedList.ContainsKey(CompanyId) Then
                    SortedList.Add(CompanyId, New SortedList(Of String, clStaffMapping))
                End If
                If Not SortedList(CompanyId).ContainsKey(OperatorId) Then
                    SortedList.Item(CompanyId).Add(OperatorId, Me.Items(n))
                End If
            End If
        Next
        Return SortedList
    End Function

    ''' <summary>
    ''' Looks StaffCode up as a key in a list built by getSortedListByStaffCodes.
    ''' </summary>
    Public Function getMappingByStaffCode(ByVal UsingList As SortedList(Of String, clStaffMapping), ByVal StaffCode As String, ForsiteCode As String) As clStaffMapping
        If UsingList.ContainsKey(StaffCode) Then
            Return UsingList.Item(StaffCode)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Splits CompanyId on commas and returns the hit from the first company that has the operator.
    ''' No trimming is done, so "10, 20" looks up " 20".
    ''' </summary>
    Public Function getMappingbySiteOperatorID(ByVal UsingList As SortedList(Of String, SortedList(Of String, clStaffMapping)), ByVal CompanyId As String, ByVal OperatorID As String) As clStaffMapping
        Dim cl As List(Of String) = CompanyId.Split(",").ToList
        For Each c As String In cl
            If UsingList.ContainsKey(c) Then
                If UsingList(c).ContainsKey(OperatorID) Then
                    Return UsingList(c).Item(OperatorID)
                End If
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
