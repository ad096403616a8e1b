' Keeps a table of candidate sites and groups them for selection by state, pay group batch and
' per-user report group. AddRow fills _siteTable and the state and batch lists. ReadReportGroups
' builds a query for the site codes currently in grdSiteList and fills _groupSites and
' _groupLabels from the result. SaveReportGroups writes _groupSites back through modSportal and
' then calls LoadReportGroups(True). The grid must hold its site rows before ReadReportGroups
' runs, because its query is limited to those codes.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits Form

    ''' <summary>
    ''' Backing value of SingleSiteOnly; the shown code reads and writes it only through that
    ''' property.
    ''' </summary>
    Private _isInitialized As Boolean = False
    Private _siteTable As DataTable = New DataTable
    Private BatchSites As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))    'Site listing in each Paygroup Batch
    Private _batchGroups As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))   'Site Listing in each State
    ''' <summary>
    ''' Maps a report group key, with its case kept, to the site codes in that group; each list
    ''' holds no duplicate codes.
    ''' </summary>
    Private _groupSites As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))
    ''' <summary>
    ''' Maps the lower-cased group key to the spelling seen first for it, so keys differing only by
    ''' case share one label.
    ''' </summary>
    Private _groupLabels As SortedList(Of String, String) = New SortedList(Of String, String)
    Private ButtonBackColor As Color = Color.LightSkyBlue
    Private SubmittedColor As Color = Color.LightGreen
    Private ProcessedColor As Color = Color.PaleVioletRed
    Private ButtonCellStyle As CellStyle = Nothing

    Private _utils As Utils = New Utils

    Private _isFiltering As Boolean = True

    Public HideCentralDate As Boolean = False


    ' The reports make their site selection with New(): the central timesheet date stays offered.
    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' The flag is stored after InitializeComponent, so designer setup runs before HideCentralDate
    ''' is set.
    ''' </summary>
    Public Sub New(ByVal HideCentralDateSelection As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HideCentralDate = HideCentralDateSelection
    End Sub

#Region " "

#Region " Send Data "

#Region " Read Report Groups "
    Public Function ReadReportGroups() As Boolean
        ' Both collections are cleared on entry, so a failed read leaves no groups from an earlier
        ' call.
        Me._groupSites.Clear()
        Me._groupLabels.Clear()

        Dim SqlCmd As String = ""
        Dim EmailForgot As String = _comodFiles.Access.EmailForgot
        Dim UserName As String = _comodFiles.Access.UserName

        Dim SiteList As New List(Of String)
        ' Rows 1 through Count-1 are read and row 0 is skipped; with 4 grid rows, rows 1 to 3 give
        ' three site codes.
        Dim NumRows As Integer = Me.grdSiteList.Rows.Count - 1
        For IDX As Integer = 1 To NumRows
            SiteList.Add(CStr(Me.grdSiteList(IDX, StringTable.StringTable.GetMessageText(43298))))
        Next
        Dim SiteSel As String = Me._utils.MakeSel(SiteList)

        SqlCmd = StringTable.StringTable.GetMessageText(533894)
        SqlCmd &= StringTable.StringTable.GetMessageText(533942)
        SqlCmd &= StringTable.StringTable.GetMessageText(534014)
        SqlCmd &= StringTable.StringTable.GetMessageText(534058)
        SqlCmd &= StringTable.StringTable.GetMessageText(534110)
        SqlCmd &= StringTable.StringTable.GetMessageText(534144)
        SqlCmd &= StringTable.StringTable.GetMessageText(534294)
        SqlCmd &= StringTable.StringTable.GetMessageText(526726)
        SqlCmd &= StringTable.StringTable.GetMessageText(534414)
        SqlCmd &= StringTable.StringTable.GetMessageText(534424) & SiteSel & StringTable.StringTable.GetMessageText(534592)
        ' The user name goes through EscapeSql and then Squote before it is appended, as does the
        ' email below.
        SqlCmd &= StringTable.StringTable.GetMessageText(534642) & Me._utils.Squote(Me._utils.EscapeSql(UserName))

        ' The email condition is added only when EmailForgot is not empty; otherwise the query
        ' filters on user name alone.
        If _comodFiles.Access.EmailForgot <> "" Then
            SqlCmd &= StringTable.StringTable.GetMessageText(534692)
            SqlCmd &= StringTable.StringTable.GetMessageText(534704) & Me._utils.Squote(Me._utils.EscapeSql(EmailForgot)) & StringTable.StringTable.GetMessageText(173226)
        End If

        SqlCmd &= StringTable.StringTable.GetMessageText(16844)
        SqlCmd &= StringTable.StringTable.GetMessageText(534852)

        Dim DT1 As DataTable = modSportal.Get_SportalTable(SqlCmd)

        ' A null or empty result jumps to lnDone, which clears _groupSites and returns False.
        If DT1 Is Nothing Then GoTo lnDone
        If DT1.Rows.Count <= 0 Then GoTo lnDone

        ' Repeated rows add nothing. If "North" and then "north" arrive, _groupSites gets two
        ' keys, because SortedList compares strings case-sensitively. _groupLabels gets the single
        ' entry "north" mapped to "North".
        For Each dr As DataRow In DT1.Rows
            Dim keyID As String = CStr(dr(StringTable.StringTable.GetMessageText(534930)))
            '' --  ---------------------------------------------------------------  --- ''
            If Not Me._groupSites.ContainsKey(keyID) Then
                Me._groupSites.Add(keyID, New List(Of String))
            End If
            If Not Me._groupSites(keyID).Contains(CStr(dr(StringTable.StringTable.GetMessageText(43298)))) Then
                Me._groupSites(keyID).Add(CStr(dr(StringTable.StringTable.GetMessageText(43298))))
            End If
            '' --  ---------------------------------------------------------------  --- ''
            If Not Me._groupLabels.ContainsKey(LCase(keyID)) Then
                Me._groupLabels.Add(LCase(keyID), keyID)
            End If
            '' --  ---------------------------------------------------------------  --- ''
        Next

        ' True means at least one row was loaded.
        Return True

lnDone:
        Me._groupSites.Clear()
        Return False
    End Function
#End Region

#Region " Save Report Groups "
    Public Function SaveReportGroups() As Boolean

        Dim SqlCmd As String = ""
        Dim EmailForgot As String = _comodFiles.Access.EmailForgot
        Dim UserName As String = _comodFiles.Access.UserName

        Dim lst As New List(Of String)
        ' Keys are taken in SortedList order, so the list passed to MakeSqlSelList is sorted.
        For i0 As Integer = 0 To Me._groupSites.Count - 1
            lst.Add(Me._groupSites.Keys(i0))
        Next
        Dim SelList As String = modSportal.MakeSqlSelList(lst)

        ' One command is run first, built from every group key, the email and the user name. It
        ' runs before the per-pair batch below.
        modSportal.Run_SportalSqlCmd(StringTable.StringTable.GetMessageText(534966) & StringTable.StringTable.GetMessageText(535092) & SelList & StringTable.StringTable.GetMessageText(535138) _
                                     & StringTable.StringTable.GetMessageText(534704) & Me._utils.Squote(Me._utils.EscapeSql(EmailForgot)) & StringTable.StringTable.GetMessageText(173226) _
                                     & StringTable.StringTable.GetMessageText(534642) & Me._utils.Squote(Me._utils.EscapeSql(UserName)) _
                                     & StringTable.StringTable.GetMessageText(114056))

        SqlCmd = ""
        ' Builds one batch with a statement for each group and site pair. For example, two groups
        ' with 3 and 1 sites give 4 statements.
        For i1 As Integer = 0 To Me._groupSites.Count - 1
            Dim tID As String = Me._groupSites.Keys(i1)

            For i2 As Integer = 0 To Me._groupSites(tID).Count - 1
                Dim sID As String = Me._groupSites(tID)(i2)

                SqlCmd &= StringTable.StringTable.GetMessageText(535156)
                SqlCmd &= StringTable.StringTable.GetMessageText(535272)
                SqlCmd &= StringTable.StringTable.GetMessageText(535312)
                SqlCmd &= StringTable.StringTable.GetMessageText(535358)
                SqlCmd &= StringTable.StringTable.GetMessageText(535404)
                SqlCmd &= StringTable.StringTable.GetMessageText(535434)
                SqlCmd &= StringTable.StringTable.GetMessageText(535472)

                ' When EmailForgot is empty, a fixed fragment takes the place of the quoted email
                ' value.
                If _comodFiles.Access.EmailForgot = "" Then
                    SqlCmd &= StringTable.StringTable.GetMessageText(535604)
                Else
                    SqlCmd &= StringTable.StringTable.GetMessageText(535494) & Me._utils.Squote(Me._utils.EscapeSql(_comodFiles.Access.EmailForgot)) & StringTable.StringTable.GetMessageText(114056)
                End If

                SqlCmd &= StringTable.StringTable.GetMessageText(16830) & Me._utils.Squote(Me._utils.EscapeSql(UserName))
                SqlCmd &= StringTable.StringTable.GetMessageText(16830) & Me._utils.Squote(Me._utils.EscapeSql(tID))
                SqlCmd &= StringTable.StringTable.GetMessageText(16830) & Me._utils.Squote(Me._utils.EscapeSql(sID))
                SqlCmd &= StringTable.StringTable.GetMessageText(535618)
                ' Each statement ends with this fragment so the statements can be joined into the
                ' single string run below.
                SqlCmd &= StringTable.StringTable.GetMessageText(4824)
            Next
        Next

        modSportal.Run_SportalSqlCmd(SqlCmd)

        ' Reloads the groups after writing; the method returns True whatever the two commands did.
        Me.LoadReportGroups(True)
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Adds a site or updates its existing row, matched by SiteCode. It also records the site under
    ''' its State and under its PayGroupBatch. A repeat call with the same code overwrites the row's
    ''' fields but never removes the site from a list it already joined.
    ''' </summary>
    Public Sub AddRow(ByVal SiteCode As String, ByVal Selectitem As Boolean, ByVal SiteName As String, ByVal State As String, ByVal PayGroupBatch As String, ByVal LastTSDate As Date, ByVal SepCodeforPayrollMainSite As String, ByVal RType As Integer)

        Dim SqlCmd As String = ""
        SqlCmd = StringTable.StringTable.GetMessageText(535632) & Me._utils.Squote(SiteCode)

        Dim drs As DataRow() = Me._siteTable.Select(SqlCmd)
        Dim dr As DataRow

        If drs.Length = 0 Then
            dr = Me._siteTable.NewRow
            ' The new row is attached to the table before its fields are set, so every branch
            ' below fills a row that is already in _siteTable.
            Me._siteTable.Rows.Add(dr)
        Else
            dr = drs(0)
        End If

        dr(StringTable.StringTable.GetMessageText(320574)) = Selectitem
        dr(StringTable.StringTable.GetMessageText(320590)) = SiteName
        dr(StringTable.StringTable.GetMessageText(371502)) = State
        dr(StringTable.StringTable.GetMessageText(533750)) = PayGroupBatch
        ' The date is kept twice, as formatted text in one column and as a Date value in another.
        dr(StringTable.StringTable.GetMessageText(533780)) = Format(LastTSDate, StringTable.StringTable.GetMessageText(219136))
        dr(StringTable.StringTable.GetMessageText(533822)) = LastTSDate
        dr(StringTable.StringTable.GetMessageText(43298)) = SiteCode

        ' An empty separate code falls back to the site's own code, so this column is always
        ' filled.
        If SepCodeforPayrollMainSite = "" Then
            dr(StringTable.StringTable.GetMessageText(45302)) = SiteCode
        Else
            dr(StringTable.StringTable.GetMessageText(45302)) = SepCodeforPayrollMainSite
        End If

        dr(StringTable.StringTable.GetMessageText(533866)) = RType

        '' --  ---------------------------------------------------------------  --- ''
        If Not Me._batchGroups.ContainsKey(State) Then
            Me._batchGroups.Add(State, New List(Of String))
        End If
        If Not Me._batchGroups(State).Contains(SiteCode) Then
            Me._batchGroups(State).Add(SiteCode)
        End If

        ' A Nothing batch leaves the site grouped by state only; an empty string still creates a
        ' batch entry.
        If PayGroupBatch Is Nothing Then Exit Sub

        If Not Me.BatchSites.ContainsKey(PayGroupBatch) Then
            Me.BatchSites.Add(PayGroupBatch, New List(Of String))
        End If
        If Not Me.BatchSites(PayGroupBatch).Contains(SiteCode) Then
            Me.BatchSites(PayGroupBatch).Add(SiteCode)
        End If
        '' --  ---------------------------------------------------------------  --- ''
    End Sub

#End Region

#End Region

#Region " Sending Selected Sites/Paygroup/State "

    ''' <summary>
    ''' Setting True hides chkToggle and setting False shows it; the getter returns the stored flag.
    ''' </summary>
    Public Property SingleSiteOnly() As Boolean
        Get
            Return _isInitialized
        End Get
        Set(value As Boolean)
            _isInitialized = value

            Me.chkToggle.Visible = Not _isInitialized
        End Set
    End Property

#End Region

End Class
End Namespace
