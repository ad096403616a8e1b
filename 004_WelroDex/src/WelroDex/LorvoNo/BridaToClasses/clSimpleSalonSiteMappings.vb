' Holds a list of site mappings loaded from data rows and writes them back as batched SQL. Each
' clSiteMapping reads its fields from a DataRow and unscrambles a combined API key and secret,
' then builds its own update statement from a template with the pair scrambled again. The outer
' class finds items by site code or company ID, builds a display DataTable of non-central sites
' with the name of their central site, and sends all item updates in batches. The set of link IDs
' recorded at load time is shared state that DoUpdate uses to find rows no longer in Items.
Imports System.Data.OleDb
Namespace WelroDex.LorvoNo.BridaToClasses
<Serializable()> _
Public Class clSimpleSalonSiteMappings


    ''' <summary>
    ''' One site's mapping; every string field starts as "" and both flags as False, so a row that
    ''' is never loaded still gives empty, not Nothing, values.
    ''' </summary>
    <Serializable()> _
    Public Class clSiteMapping
        Public SiteLinkID As String = ""
        Public DomeCompanyID As String = ""
        Public SiteCompanyID As String = ""
        Public Sitecode As String = ""
        Public Sitename As String = ""
        Public IsCentral As Boolean = False
        Public CentralSiteCode As String = ""
        Public SiteEnabled As Boolean = False
        Public Function IsJV() As Boolean
            ' Compares the central site code with "JV"; AsDatatable keys the same "JV" code to a
            ' fixed payroll name.
            Return CentralSiteCode = "JV"
        End Function
        Public APIKey As String = "" 'rfid api key store here temporarily un till we have a formal api database for the cloud
        Public APISecret As String = ""
        Public Sub New()
        End Sub
        Public Sub New(ByVal DR As System.Data.DataRow)
            Dim U As New Utils
            SiteLinkID = U.DBValue(DR(SiteDTNames.SiteLinkID))
            DomeCompanyID = CStr(U.DBValue(DR(SiteDTNames.CompanyId)))
            SiteCompanyID = U.DBValue(DR(SiteDTNames.SiteCompanyID))
            Sitecode = U.DBValue(DR(SiteDTNames.SiteCode))
            Sitename = CStr(U.DBValue(DR(SiteDTNames.Sitename)))
            IsCentral = CBool(U.DBValue(DR(SiteDTNames.IsCentral)))
            CentralSiteCode = U.DBValue(DR(SiteDTNames.CentralSiteCode))
            Me.SiteEnabled = CBool(U.DBValue(DR(SiteDTNames.Enable)))
            ' The stored value holds the key and the secret as one scrambled string; it is
            ' unscrambled and split on "~" below.
            Dim o = U.DBValue(DR(SiteDTNames.APIKEY))
            Try
                Dim items() As String = CType(UnScrambleDataStr(o), String).Split(CType("~", Char))
                ' Only an exact two-part result is used, so "abc~xyz" gives key "abc" and secret
                ' "xyz", while a value with no "~" or with an extra "~" leaves both "".
                If items.Length = 2 Then
                    APIKey = items(0)
                    APISecret = items(1)
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Function getUpdateSQL() As String
            Dim U As New Utils
            ' Each placeholder text in the template is replaced by the escaped field value, so the
            ' statement is built by text substitution and not with parameters.
            Dim Sql As String = StringTable.GetMessageText(1043864).Replace(StringTable.GetMessageText(1043618), U.EscapeSql(DomeCompanyID)) _
                                .Replace(StringTable.GetMessageText(1043766), U.EscapeSql(SiteCompanyID)) _
                                .Replace(StringTable.GetMessageText(1043720), U.EscapeSql(Sitecode)) _
                                .Replace(StringTable.GetMessageText(1047158), U.EscapeSql(Sitename)) _
                                .Replace(StringTable.GetMessageText(1047180), U.EscapeSql(IsCentral)) _
                                .Replace(StringTable.GetMessageText(1043684), U.EscapeSql(CentralSiteCode)) _
                                .Replace(StringTable.GetMessageText(1047204), U.EscapeSql(SiteEnabled))
            Dim api = APIKey
            ' Joins key and secret with "~" before scrambling, the reverse of the constructor, so
            ' a key or secret that itself contains "~" will not split back into two parts on
            ' reload.
            api = api & "~" & APISecret
            api = ScrambleDataStr(api)
            Return Sql.Replace(StringTable.GetMessageText(1047232), U.EscapeSql(api))
        End Function
        Public Function DoUpdate() As Boolean
            Dim U As New Utils
            Run_SportalSqlCmd(getUpdateSQL)
            Return True
        End Function
    End Class


    ''' <summary>
    ''' Kept in insertion order; both lookups return the first match in this order.
    ''' </summary>
    Public Items As New List(Of clSiteMapping)

    ''' <summary>
    ''' Link IDs seen at load time; DoUpdate removes those still present in Items, and whatever
    ''' remains drives its final statement.
    ''' </summary>
    Private LoadedLinkIDs As New List(Of String)
    Private SourceTable As DataTable

    ''' <summary>
    ''' Builds a new table with one row per non-central site; central sites are used only to look up
    ''' payroll site names and are not rows themselves.
    ''' </summary>
    Public Function AsDatatable() As DataTable
        Dim res As New DataTable
        With res
            With .Columns.Add()
                .ColumnName = SiteDTNames.PayrollSitename
                .DefaultValue = ""
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.Enable
                .DefaultValue = False
                .DataType = GetType(Boolean)
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.Sitename
                .DefaultValue = ""
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.SiteCode
                .DefaultValue = ""
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.CompanyId
                .DefaultValue = ""
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.CentralSiteCode
                .DefaultValue = ""
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.SiteLinkID
                .DefaultValue = -1
            End With
            With .Columns.Add()
                .ColumnName = SiteDTNames.IsCentral
                .DefaultValue = False
                .DataType = GetType(Boolean)
            End With
            ' This column is never set below, so every row keeps its default value.
            With .Columns.Add()
                .ColumnName = StringTable.GetMessageText(645864)
                .DefaultValue = StringTable.GetMessageText(23304)
            End With
        End With

        Dim payrollSites As New SortedList(Of String, String)
        ' Keyed by site code, so a central site with code "JV", or two central sites with the same
        ' code, makes Add throw.
        payrollSites.Add("JV", StringTable.GetMessageText(645918))
        For Each si As clSiteMapping In Items
            If si.IsCentral Then
                payrollSites.Add(si.Sitecode, si.Sitename)
            End If
        Next

        For Each si As clSiteMapping In Items
            If Not si.IsCentral Then
                Dim dr As DataRow = res.NewRow()
                dr(SiteDTNames.CentralSiteCode) = si.CentralSiteCode
                dr(SiteDTNames.CompanyId) = si.SiteCompanyID
                dr(SiteDTNames.Enable) = si.SiteEnabled
                dr(SiteDTNames.IsCentral) = si.IsCentral
                ' A site whose CentralSiteCode matches no central site and is not "JV" makes this
                ' lookup throw; e.g. a central site "C1" named "North" gives its linked sites
                ' PayrollSitename "North".
                dr(SiteDTNames.PayrollSitename) = payrollSites(si.CentralSiteCode)
                dr(SiteDTNames.SiteCode) = si.Sitecode
                dr(SiteDTNames.SiteLinkID) = si.SiteLinkID
                dr(SiteDTNames.Sitename) = si.Sitename
                res.Rows.Add(dr)
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Replaces Items with one mapping per row of SourceTable and records each link ID for
    ''' DoUpdate.
    ''' </summary>
    Private Sub LoadItems()
        Items.Clear()
        For Each dr As DataRow In SourceTable.Rows
            Dim si As New clSiteMapping(dr)
            Items.Add(si)
            LoadedLinkIDs.Add(si.SiteLinkID)
        Next

    End Sub
    ''' <summary>
    ''' Returns Nothing when no item has the given site code; the setter replaces the first match or
    ''' appends, without checking that the new value has that code.
    ''' </summary>
    Default Public Property Item(ByVal SiteCode As String) As clSiteMapping
        Get
            Dim foundAt As Integer
            Do
                foundAt = FindIndex(SiteCode, True)
                If foundAt < 0 Then
                    Return Nothing
                Else
                    'Found it..
                    Return Items(foundAt)
                End If
            Loop
        End Get
        Set(ByVal value As clSiteMapping)
            Do
                Dim foundAt As Integer = FindIndex(SiteCode, True)
                If foundAt >= 0 Then
                    Items(foundAt) = value 'replace it
                    Return
                Else
                    Items.Add(value)
                    Return
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Looks up by company ID through FindIndex; the setter replaces the first match or appends.
    ''' </summary>
    Public Property ByCompanyIDMapping(ByVal CompanyId As String) As clSiteMapping
        Get
            Dim foundAt As Integer
            Do
                foundAt = FindIndex(CompanyId, False)
                If foundAt < 0 Then
                    Return Nothing
                Else
                    'Found it..
                    Return Items(foundAt)
                End If
            Loop
        End Get
        Set(ByVal value As clSiteMapping)
            Dim foundat As Integer = FindIndex(CompanyId, False)
            If foundat < 0 Then
                Items.Add(value)
            Else
                'replace the item
                Items.Item(foundat) = value 'replace
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses exact comparison, so passing "JV" returns the joint-venture sites.
    ''' </summary>
    Public Function FilterListToCentralCode(ByVal CentralSiteCode As String) As List(Of clSiteMapping)
        Dim res As New List(Of clSiteMapping)
        For i As Integer = 0 To Items.Count - 1
            If Items(i).CentralSiteCode = CentralSiteCode Then
                res.Add(Items(i))
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' Returns the index of the first match or -1; by site code it uses exact comparison.
    ''' </summary>
    Friend Function FindIndex(ByVal value As String, Optional ByVal bySiteCode As Boolean = True) As Integer
        Dim m As Integer
        For m = 0 To Me.Items.Count() - 1
            If bySiteCode Then
                If Me.Items(m).Sitecode = value Then
                    'found it
                    Return m
                End If
            Else
                ' A company ID containing both the value and a fixed marker text also counts as a
                ' match, before the exact comparison below.
                If Me.Items(m).SiteCompanyID.Contains(value) AndAlso Me.Items(m).SiteCompanyID.Contains(StringTable.GetMessageText(21468)) Then
                    Return m
                End If
                If Me.Items(m).SiteCompanyID = value Then
                    Return m
                End If
            End If
        Next
        Return -1
    End Function
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Joins each item's update statement with a separator text and sends the batch whenever i is a
    ''' multiple of 20, so item 0 goes alone and items 1 to 20 go together at i = 20.
    ''' </summary>
    Public Function DoUpdate() As Boolean
        Dim U As New Utils
        Dim Sql As String = ""
        For i As Integer = 0 To Items.Count - 1
            ' Crossing off each current link ID leaves LoadedLinkIDs holding only IDs that were
            ' loaded but are no longer in Items.
            If LoadedLinkIDs.Contains(Items(i).SiteLinkID) Then
                LoadedLinkIDs.Remove(Items(i).SiteLinkID)
            End If
            If Sql <> "" Then Sql &= StringTable.GetMessageText(4824)
            Sql = Sql & Items(i).getUpdateSQL
            If i Mod 20 = 0 Then
                Run_SportalSqlCmd(Sql)
                Sql = ""
            End If
        Next
        If LoadedLinkIDs.Count > 0 Then
            ' The remaining link IDs are turned into a selection and added after two fixed
            ' statement texts, in the same batch as any unsent updates.
            Dim sel As String = U.MakeSel(LoadedLinkIDs)
            Sql = Sql & StringTable.GetMessageText(645948)
            Sql = Sql & StringTable.GetMessageText(646098) & sel
        End If
        If Sql <> "" Then Run_SportalSqlCmd(Sql)
        Return True
    End Function


End Class
End Namespace
