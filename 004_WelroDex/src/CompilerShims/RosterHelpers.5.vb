' Builds site settings and handles other small roster tasks: merging DataTables, checking staff
' visibility, and looking up the timesheet or pay group for a period. Site settings start from the
' result of Clone on _comodFiles.GarviDex, then take in the sites listed in _comodFiles.Access, so
' both stores must be loaded first. Merging keys each source row on parallel lists of column
' names. Staff visibility depends on two Access permissions. Single-site auto-selection acts
' through late binding on whatever form it receives.
Imports System.Xml, System.Xml.Serialization
Imports System.IO, System.IO.Compression

Imports System.Reflection, System.ComponentModel
Imports WelroDex
Imports WelroDex._comodMain
Imports System.Security.Cryptography
Imports System.ServiceModel

Namespace CompilerShims
Partial Module RosterHelpers

    Function BuildSiteSettings() As clGarviDexSettings

        'bootstrap garvidex settings
        BuildSiteSettings = Clone(_comodFiles.GarviDex)

        ' The username swap is skipped only when both bureau flags are set. Sites(0) must exist,
        ' or indexing fails.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then

            If _comodFiles.GarviDex.Sites(0).SiteName = "Username" Then
                ' Only the result is renamed, not _comodFiles.GarviDex.
                BuildSiteSettings.Sites(0).SiteName = Cloud.Session.modSession.Username
            End If

        End If

        With _comodFiles.Access

            For iCount As Integer = 0 To _comodFiles.Access.Sites.Count - 1

                Dim Site As New clGarviDexSettings.clSite

                ' InstallCode becomes the password and Username becomes the short site name, which
                ' is the key used for the duplicate check below.
                Site.Password = _comodFiles.Access.Sites(iCount).InstallCode
                Site.SiteName = _comodFiles.Access.Sites(iCount).Username
                Site.Server = _comodFiles.Access.Sites(iCount).Server
                Site.FullSiteName = _comodFiles.Access.Sites(iCount).Name

                ' Sites.IndexOf is given the name string, not the site object, so a site whose
                ' name is already listed is skipped.
                If BuildSiteSettings.Sites.IndexOf(Site.SiteName) < 0 Then
                    BuildSiteSettings.Sites.Add(Site)
                End If

            Next

        End With

    End Function

    ''' <summary>
    ''' Frm is typed Object, so btnOpen_Click is resolved at run time, and any exception it raises
    ''' is swallowed.
    ''' </summary>
    Sub AutoSelectSingleSite(ByVal Frm As Object)

        Try

            Dim oType As Type = Assembly.GetExecutingAssembly().GetType("WelroDex.frmMain")

            Dim test As System.Type = System.Type.GetType("WelroDex.frmMain")

            ' This holds only when the grid has exactly two rows.
            If TypeOf Frm Is frmRGSiteListSelection AndAlso CType(Frm, frmRGSiteListSelection).grdSiteList.Rows.Count - 1 = 1 Then

                Frm.btnOpen_Click()

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the first timesheet in the list for the period, or a new empty Timesheet when none
    ''' is found.
    ''' </summary>
    Function FindTimesheetForPeriod(ByVal Parent As Form, ByVal Site As clsSiteFiles, ByVal Start As Date, ByVal Finish As Date) As ObsaTo.Core.Timesheet

        FindTimesheetForPeriod = New ObsaTo.Core.Timesheet

        Dim LstTimesheets = Site.Site_ListOfTimeSheets(Parent, Start, Finish, False, False, True)

        If LstTimesheets.Count > 0 Then
            FindTimesheetForPeriod = LstTimesheets(0)
        End If

    End Function

    ''' <summary>
    ''' Headings name the key columns in Table and Columns the matching ones in TableToCopy, so the
    ''' two arrays must be the same length and in the same order.
    ''' </summary>
    Sub MergeTableData(ByVal Table As DataTable, ByVal TableToCopy As DataTable, ByVal Headings As String(), ByVal Columns As String())

        For Each Col As DataColumn In TableToCopy.Columns

            Dim ColName As String = Col.ColumnName

            ' Missing columns are added first so every source column can be written below.
            If Not Table.Columns.Contains(ColName) Then

                Dim NewCol = New DataColumn

                With NewCol
                    .ColumnName = ColName
                    .DataType = Col.DataType
                    .Caption = Col.Caption
                End With

                Table.Columns.Add(NewCol)

            End If

        Next

        Dim Q As String

        Dim Rows() As DataRow

        Dim iRow As Integer

        Dim Row As DataRow

        For Each Row In TableToCopy.Rows

            Q = ""

            For i = 0 To Headings.Count - 1

                ' Quotes are doubled for filter syntax: with Headings {"Name"}, Columns {"Staff"}
                ' and value O'Neil, Q is [Name]='O''Neil'.
                Q &= "[" & Headings(i) & "]=" & "'" & Replace(Row(Columns(i)).ToString(), "'", "''") & "'"

                If i >= Headings.Count - 1 Then
                    Continue For
                End If

                Q &= " AND "

            Next

            ' With empty Headings, Q is "" and Select returns every row, so the first row is
            ' filled.
            Rows = Table.Select(Q)

            If Rows.Count > 0 Then

                'Found the matching data row, fill in its empty values
                iRow = Table.Rows.IndexOf(Rows(0))

                For Each Col In TableToCopy.Columns

                    ' Only the first match is used, and only its blank or DBNull cells are filled.
                    ' A DBNull source value is copied only into String columns, where it becomes
                    ' "".
                    If Table.Rows(iRow)(Col.ColumnName).ToString() = "" AndAlso (Not IsDBNull(Row(Col.ColumnName)) OrElse Table.Columns(Col.ColumnName).DataType Is GetType(String)) Then
                        Table.Rows(iRow)(Col.ColumnName) = Row(Col.ColumnName).ToString()
                    End If

                Next

            Else

                Dim NewRow As DataRow = Table.NewRow()

                For Each Col In TableToCopy.Columns

                    If Not IsDBNull(Row(Col.ColumnName)) OrElse Table.Columns(Col.ColumnName).DataType Is GetType(String) Then
                        NewRow(Col.ColumnName) = Row(Col.ColumnName).ToString()
                    End If

                Next

                Table.Rows.Add(NewRow)

            End If

        Next

    End Sub

    Function CanViewStaffItem(ByVal Staff As ObsaTo.Core.StaffListItem) As Boolean

        CanViewStaffItem = True

        ' Items marked as hidden need SEE_ADMIN_FINANCIALS, and without SEE_FINANCIALS no item is
        ' viewable.
        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) AndAlso Staff.HideFromNonAdminUsers Then
            CanViewStaffItem = False
        End If

        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            CanViewStaffItem = False
        End If

    End Function

    Function FindPayGroupForDate(ByVal FullRoster As ObsaTo.Core.Roster, ByVal RP As ObsaTo.Core.PayGroups) As ObsaTo.Core.PayGroup

        FindPayGroupForDate = New ObsaTo.Core.PayGroup

        Dim CurrentDate = FullRoster.StartDate

        ' Rosters of type ROSTER look up the group active at the roster's start date. Other types
        ' take RP.Current.
        If FullRoster.Type = ObsaTo.Core.RosterType.ROSTER Then
            FindPayGroupForDate = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(RP, CurrentDate)
        Else
            FindPayGroupForDate = RP.Current
        End If

    End Function


End Module
End Namespace
