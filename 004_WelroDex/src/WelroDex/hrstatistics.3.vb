' Builds an HR staff roster report on this form. LoadReports fills grdReports with a fixed list of
' six report field names, loads the site list, and then runs LoadStaffList through a modal
' progress dialog using the LoadInfo wrapper. LoadStaffList rebuilds the shared _staffTable from
' the staff lists of every site ticked in grdSites, keeping one row per staff code. The binding of
' _detailGrid to that table, and its placement on a single "Roster" tab, come after the modal
' ShowDialog call, so they see the table as the load left it.
Namespace WelroDex
Partial Public Class hrstatistics
    Inherits Form

#Region "Modularised Code"

    ''' <summary>
    ''' Rebuilds _staffTable from scratch on each call and then reads each ticked site in turn, so a
    ''' staff code seen at several sites is kept only once, from the first site its entry belongs
    ''' to. The form controls are re-enabled at the end whether or not the load succeeded.
    ''' </summary>
    Public Sub LoadStaffList()

        Dim tStaff As clStaff
        Dim vFile As clsSiteFiles
        Dim vItem As clStaff.Entry
        Dim sFilterCode As String
        Dim rowfact As DataRow
        Dim masterGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim sSite, sGroup As String
        Dim vAccess As clAccess
        Dim row, itemCount, itemIndex As Integer

        Dim dtSource As DataTable

        'Clear the Result Table
        dtSource = _staffTable
        ' Columns are cleared as well as rows, so the schema is rebuilt on every call and repeated
        ' loads never add duplicate columns.
        dtSource.Rows.Clear()
        dtSource.Columns.Clear()

        'Build the columns
        dtSource.Columns.Add("UserRef", GetType(System.String))
        dtSource.Columns.Add("Group", GetType(System.String))
        dtSource.Columns.Add("StaffCode", GetType(System.String))
        dtSource.Columns.Add("SurName", GetType(System.String))
        dtSource.Columns.Add("FirstName", GetType(System.String))
        ' The three date columns are typed Object so each can hold either a Date or DBNull.Value.
        dtSource.Columns.Add("DOB", GetType(System.Object))
        dtSource.Columns.Add("StartDate", GetType(System.Object))
        dtSource.Columns.Add("TermDate", GetType(System.Object))
        dtSource.Columns.Add("Gender", GetType(System.String))
        dtSource.Columns.Add("PayGroup", GetType(System.String))

        SetRealDataValues()

        tStaff = New clStaff

        'Local Variables
        Dim rnd As Random = New Random
        Dim Staff As ObsaTo.Core.StaffList

        ' Any other error ends the load with a message (not a cancel from the progress dialog,
        ' which aborts the thread); the form controls are re-enabled after this block either way.
        Try

            Dim BHO As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

            vAccess = _comodMain.Clone(_comodFiles.Access)

            ' Removing the tabs takes _detailGrid out of view while the table is rebuilt;
            ' LoadReports puts it back on a new tab afterwards.
            tcReports.TabPages.Clear()

            itemCount = 0

            Staff = New ObsaTo.Core.StaffList

            sSite = ""
            sGroup = ""

            masterGrid = grdSites
            ' Row 0 is the grid's header, so the scan starts at 1; column 0 is the tick box that
            ' selects a site.
            For row = 1 To masterGrid.Rows.Count - 1

                If CBool(masterGrid(row, 0)) Then

                    If Not String.IsNullOrEmpty(CStr(masterGrid(row, 2))) Then
                        ' Column 2 holds the server and username joined by "(" (LoadSiteList), and
                        ' the part after the first "(" is the site; a value with no "(" throws into
                        ' the outer Catch and ends the load.
                        sSite = masterGrid(row, 2).ToString.Split("("c)(1)
                        sGroup = CStr(masterGrid(row, 1))
                    Else
                        ' A ticked row with an empty column 2 keeps its group but leaves sSite
                        ' empty, so the site is skipped below.
                        sSite = ""
                        sGroup = CStr(masterGrid(row, 1))
                    End If

                    If sSite <> "" Then

                        tStaff = Nothing
                        vFile = CompilerShims.RosterHelpers.GetSiteFiles(Me, sSite, BHO, vAccess)

                        ' tStaff is rebuilt for each site from that site's staff list, and it
                        ' drives the entry loop below.
                        tStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(vFile.Site_Stafflist())

                        ' An error in one staff entry skips only that entry; later entries and
                        ' sites are still read.
                        Try
                            Staff = vFile.AdjustForDummysites_FromCentralised(vFile.Site_Stafflist())

                            itemIndex = -1
                            For Each vItem In tStaff
                                itemIndex += 1

                                Try

                                itemCount += 1

                                ' Single quotes are doubled for the DataTable.Select filter. A
                                ' code O'Neil becomes O''Neil, which gives the expression
                                ' StaffCode = 'O''Neil'.
                                sFilterCode = Replace(vItem.Code, "'", "''")

                                ' An entry whose first site is "-1" is treated as belonging to the
                                ' site being read.
                                If vItem.Sites(0) = "-1" Then
                                    vItem.Sites(0) = sSite
                                End If

                                ' A row is added only when the code is not yet in the table and
                                ' the entry's first site is the current one; both operands of And
                                ' are always evaluated.
                                If _staffTable.Select("StaffCode = '" & sFilterCode & "'").Length = 0 And vItem.Sites(0) = sSite Then

                                    rowfact = _staffTable.NewRow

                                    ' With a debugger attached, entries found in Slist take their
                                    ' dates and gender from its "|"-separated value. Field 0 is
                                    ' the DOB, field 1 the gender ("F" gives FEMALE, anything else
                                    ' MALE), and field 2 the start date; the DOB is then marked as
                                    ' known.
                                    If (Debugger.IsAttached) Then
                                        If Slist.ContainsKey(vItem.Code) Then
                                            vItem.StartDateSet = True
                                            vItem.StartDate = CDate(Slist(vItem.Code).Split("|")(2))
                                            vItem.Gender = CStr(Slist(vItem.Code).Split("|")(1))
                                            vItem.Gender = If(vItem.Gender = "F", "FEMALE", "MALE")
                                            vItem.DOB = CDate(Slist(vItem.Code).Split("|")(0))
                                            vItem.UnknownDOB = False
                                        End If
                                    End If

                                    rowfact("UserRef") = sSite
                                    rowfact("Group") = sGroup
                                    rowfact("StaffCode") = vItem.Code
                                    rowfact("SurName") = vItem.Surname
                                    rowfact("FirstName") = vItem.FirstName
                                    rowfact("Gender") = vItem.Gender

                                    ' Unknown or unset dates are stored as DBNull.Value rather
                                    ' than as a default Date.
                                    If vItem.UnknownDOB = True Then
                                        rowfact("DOB") = DBNull.Value
                                    Else
                                        rowfact("DOB") = vItem.DOB
                                    End If

                                    If (vItem.StartDateSet = True) Then
                                        rowfact("StartDate") = vItem.StartDate
                                    Else
                                        rowfact("StartDate") = DBNull.Value
                                    End If

                                    If (vItem.TermDateSet = True) Then
                                        rowfact("TermDate") = vItem.TermDate
                                    Else
                                        rowfact("TermDate") = DBNull.Value
                                    End If

                                    rowfact("PayGroup") = vItem.PayGroup

                                    _staffTable.Rows.Add(rowfact)

                                End If

                                Catch exItem As Exception
                                End Try

                            Next
                        Catch ex As Exception
                        End Try

                    End If

                End If

            Next

            masterGrid = Nothing

        Catch ex As Exception
            If Not TypeOf ex Is Threading.ThreadAbortException Then MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        'Enable form controls
        _comodLockForm.ForceReEnableControls(Nothing)

    End Sub

    ''' <summary>
    ''' Prepares the report field selector and the site list, runs the staff load under a modal
    ''' progress dialog, then shows the resulting table on a "Roster" tab.
    ''' </summary>
    Public Sub LoadReports()

        Dim preFix_Named() As String
        Dim bGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim rowCout, rowNum As Integer

        Dim vForm As Form

        preFix_Named = {"Gender", "PIRMS", "PersonalPINNo", "QuaneTorPINNO", "StaffNo", "Site"}

        'Update the rowsource Grid selector
        bGrid = grdReports
        ' With Cols.Fixed set to 0, neither column is a row-header column, and both hold data.
        bGrid.Cols.Count = 2
        bGrid.Cols.Fixed = 0
        bGrid.Cols(0).Caption = "InEx"
        bGrid.Cols(0).DataType = GetType(System.Boolean)
        bGrid.Cols(1).Caption = "Surname"

        'Name the columns
        bGrid.Cols(0).Name = "InEx"
        bGrid.Cols(1).Name = "Surname"

        ' Rows.Count = 1 keeps only the header row. The loop then appends one ticked row per name,
        ' six in all for indices 0 to 5.
        bGrid.Rows.Count = 1

        rowCout = preFix_Named.Length - 1

        'Select All in grids
        For rowNum = 0 To rowCout
            bGrid.AddItem("")
            Dim vRow As C1.Win.C1FlexGrid.Row = bGrid.Rows(bGrid.Rows.Count - 1)
            vRow("InEx") = "True"
            vRow("Surname") = preFix_Named(rowNum)
        Next

        bGrid.AutoSizeCols()
        ' Sorting on column 1 alone orders the names alphabetically, so the grid order does not
        ' follow the array order.
        bGrid.Cols(1).Sort = C1.Win.C1FlexGrid.SortFlags.Ascending
        bGrid.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 1, 1)

        ' The splitter is placed just past both columns, plus a 10-pixel margin.
        SplitContainer1.SplitterDistance = bGrid.Cols(0).Width + bGrid.Cols(1).Width + 10

        bGrid = Nothing

        'Read the data into the Grid 
        LoadSiteList()

        ' LoadInfo is wrapped in a ThreadStart for the progress dialog to run; ShowDialog blocks
        ' here until the dialog closes.
        Dim vFunction As System.Threading.ThreadStart = New System.Threading.ThreadStart(AddressOf LoadInfo)

        vForm = New ProgressDlg("Extracting Ethnicity", vFunction, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(vForm, True)
        CType(vForm, ProgressDlg).ShowDialog()

        ' Existing rows are dropped before the grid is bound to _staffTable.
        _detailGrid.Rows.Count = 1
        _detailGrid.DataSource = _staffTable

        'Clear Entries from the tab list
        tcReports.TabPages.Clear()

        Dim tab As New TabPage
        'Add our query grid to a tab
        tab.Text = ("Roster")
        tab.Name = "tpRoster"
        ' _detailGrid is moved onto the new tab each time, after the old tabs have been cleared.
        tab.Controls.Add(_detailGrid)
        tcReports.TabPages.Add(tab)
        _detailGrid.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Parameterless wrapper so that LoadStaffList fits the ThreadStart signature.
    ''' </summary>
    Public Sub LoadInfo()
        LoadStaffList()
    End Sub
#End Region

End Class
End Namespace
