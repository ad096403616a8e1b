' Loads staff for the chosen sites into a FlexGrid and shows them grouped as a tree. Setting
' SiteList either blanks the grid when the list is empty or sets UpdateNeeded and runs LoadStaff
' under a modal progress dialog. BuildStaffColumns defines a twelve-column table (two Boolean, ten
' String) whose headers are resource strings. ShowAsTree finds columns by those same strings, so
' it works only after the grid holds data with those columns.
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    Dim _pendingFilterText As String = LoadResString(508068)
    Dim _pendingReportTitle As String = LoadResString(552300)

    Dim _quoteUtils As New Utils

    Public SRSites As New frmRGSiteListSelection
    Public SrPeriodSel As New frmRGDateRangeOrPeriodSelection

    Dim _periodLabels As New SortedList(Of String, String)
    Public TimeSheetDT As New DataTable

    Dim _isLoading As Boolean = False

    Dim _siteFiles As New SortedList(Of String, clsSiteFiles)
    Dim _pendingSiteCodes As New List(Of String)

    Dim _refreshPending As Boolean = False
    Public UpdateNeeded As Boolean = False

    Dim grdsitelists As New SortedList(Of String, ComboBox)

    ' Repeats grdStaff of frmRGBOOTReport.vb (line 11), the designer WithEvents copy that is built.
#If False Then
    Private Property grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
#End If


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.


    End Sub

    ''' <summary>
    ''' Stores the list straight into the field, bypassing the SiteList setter, so no staff loading
    ''' or progress dialog runs here.
    ''' </summary>
    Public Sub New(ByVal SiteList As SortedList(Of String, clGarviDexSettings))

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        _sites = SiteList


    End Sub

    Public Property SiteList As SortedList(Of String, clGarviDexSettings)
        Get
            Return _sites
        End Get
        Set(ByVal value As SortedList(Of String, clGarviDexSettings))
            _sites = value
            ' An empty list unbinds the grid and leaves one row, by default the fixed header, and
            ' UpdateNeeded stays unchanged.
            If _sites.Count = 0 Then
                grdStaff.DataSource = Nothing
                grdStaff.Rows.Count = 1
                'Blank staff grid
                Exit Property
            End If
            UpdateNeeded = True

            ' ShowDialog blocks until LoadStaff finishes and the dialog closes; a modal form is
            ' not disposed on close, hence the explicit Dispose.
            Dim progressdlg As New ProgressDlg(LoadResString(518118), AddressOf LoadStaff, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(progressdlg, True)
            progressdlg.ShowDialog()
            progressdlg.Dispose()
        End Set
    End Property


    ''' <summary>
    ''' Column 0 is the Boolean column that ShowAsTree later uses as the tree column.
    ''' </summary>
    Private Function BuildStaffColumns() As DataTable
        Dim dt As DataTable = New DataTable


        With dt.Columns
            .Add(LoadResString(320574), GetType(System.Boolean))
            .Add(LoadResString(46654), GetType(System.String))
            .Add(LoadResString(67442), GetType(System.String))
            .Add(LoadResString(45284), GetType(System.String))
            .Add(LoadResString(272234), GetType(System.String))
            .Add(LoadResString(43298), GetType(System.String))
            .Add(LoadResString(26730), GetType(System.String))
            .Add(LoadResString(552334), GetType(System.String))
            .Add(LoadResString(552354), GetType(System.String))
            .Add(LoadResString(552402), GetType(System.String))
            .Add(LoadResString(552440), GetType(System.Boolean))
            .Add(LoadResString(46220), GetType(System.String))
        End With

        Return dt
    End Function


    Public Sub ShowAsTree()
        Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = grdStaff
        Dim style As CellStyle

        grd.Tree.Column = 0
        grd.Cols.Fixed = 0
        ' Subtotal with AggregateEnum.None only inserts a caption node above each run of adjacent
        ' equal values in the grouping column, so rows should arrive sorted by that column.
        grd.Subtotal(AggregateEnum.None, 0, grd.Cols.IndexOf(LoadResString(46654)), grd.Cols.IndexOf(LoadResString(46654)), LoadResString(536996))
        grd.Cols(LoadResString(46654)).Visible = False
        grd.AutoSizeCols()

        ' Set after AutoSizeCols, which would otherwise override this width.
        grd.Cols(LoadResString(320574)).Width = 50
        grd.Cols(LoadResString(43298)).Visible = False
        grd.Cols(LoadResString(67442)).Visible = False
        grd.Cols(LoadResString(45284)).Visible = False
        grd.Cols(LoadResString(552354)).AllowEditing = True
        grd.Cols(LoadResString(552402)).AllowEditing = True
        grd.AllowEditing = True

        If Not grd.Styles.Contains(LoadResString(537048)) Then
            grd.Styles.Add(LoadResString(537068)).BackColor = Color.AliceBlue
        End If

        style = grd.Styles(LoadResString(537068))

        ' Spill merging, together with the per-row AllowMerging below, lets long node captions
        ' spill into empty neighbouring cells.
        grdStaff.AllowMerging = AllowMergingEnum.Spill

        ' Starts at 1 to skip row 0, the header when one fixed row is used.
        For counter As Integer = 1 To grdStaff.Rows.Count - 1

            If grdStaff.Rows(counter).IsNode Then
                grd.Rows(counter).Style = style
                grd.Rows(counter).AllowMerging = True
            End If

        Next
    End Sub




End Class
End Namespace
