' Loads a staff file for bulk import and shows it in a list view whose columns depend on the
' payroll format and on a custom import flag. On load, the form first builds sorted lists of
' alternate-rate and allowance names from each award's current pay group. It then lays out
' headings from those lists, reads saved mappings, asks for a file and remembers its folder.
' Finally it parses the file into a two-level keyed staff list, starts an audit and applies the
' changes. The headings, award details and rate and allowance lists are shared state filled in
' that order, so headings can only name columns built before them.
Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents lvwStaff As System.Windows.Forms.ListView
    Protected WithEvents lblStaffCount As System.Windows.Forms.Label
    Protected WithEvents lblSiteCount As System.Windows.Forms.Label
    ''' <summary>
    ''' Column headings in display order. AddHeadingToGrid makes one column per entry, so empty
    ''' strings give blank columns and the entry count is the column count.
    ''' </summary>
    Public mHeadings As New List(Of String)
    Public mAwardDetails As New SortedList(Of String, clGroups)
    Protected RunningParallel As Boolean = False
    Protected ColsChanged As New SortedList(Of String, List(Of String))

    Private TotalCount As Integer = 0
    Private UpdateCount As Integer = 0
    Private DeleteCount As Integer = 0
    Private InsertCount As Integer = 0
    ''' <summary>
    ''' The generic bulk import, without award details or the parallel payroll, for the site's own
    ''' payroll format.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        ' The format comes from the site's stored settings, so the parallel flag keeps its False
        ' default and the award details stay empty.
        Me.PayrollFormat = _comodFiles.GarviDex.PayrollFormat
    End Sub

    Public Sub New(ByVal AwardDetails As SortedList(Of String, clGroups), ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat)
        Me.InitializeComponent()
        Me.mAwardDetails = AwardDetails
        Me.RunningParallel = RunningParallel
        Me.PayrollFormat = PayrollFormat
    End Sub

    ''' <summary>
    ''' The bulk import without award details, for a given payroll format, run alongside the
    ''' parallel payroll or not.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat)
        Me.New(Nothing, RunningParallel, PayrollFormat)
    End Sub

    ''' <summary>
    ''' Returns True whatever the format; the custom flag only ends the check early.
    ''' </summary>
    Private Function CanUseBulkImport() As Boolean
        If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            Return True
        End If
        Select Case PayrollFormat
            Case Else
        End Select
        Return True
    End Function

    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles Me.Load
        Dim lngAltRate As Integer
        Dim lngAllowance As Integer
        ' The designer loads the form too, and stopping here keeps it from showing a file dialog
        ' or reading session state at design time.
        If Me.DesignMode Then
            Return
        End If
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Both name lists must exist before the headings below, which append their names.
        If PayrollFormatSupportsAltRates() Then
            BuildAltRates()
        End If

        If PayrollFormatSupportsAllowances() Then
            BuildAllowances()
        End If

        mHeadings.Clear()
        ' Five blank headings give five leading unnamed columns ahead of any field column.
        mHeadings.AddRange({"", "", "", "", ""})
        Select Case PayrollFormat
            Case enmPayrollFormat.ASCENDER
                ' For this format the fixed fields fill columns six to thirteen, with blanks
                ' between them. Then each alternate rate and each allowance not already present is
                ' appended, and a final blank column closes the block. Example: rates {A,B} and
                ' allowances {B,C} add A, B and C.
                mHeadings.AddRange({SysFields.EmpNo, SysFields.Name, SysFields.PosTitle, SysFields.Area, "", SysFields.PayGroup, "", ""})
                For lngAltRate = 0 To mAltRates.Count - 1
                    If Not mHeadings.Contains(mAltRates(lngAltRate)) Then
                        mHeadings.Add(mAltRates(lngAltRate))
                    End If
                Next
                For lngAllowance = 0 To mAllowances.Count - 1
                    If Not mHeadings.Contains(mAllowances(lngAllowance)) Then
                        mHeadings.Add(mAllowances(lngAllowance))
                    End If
                Next
                mHeadings.Add("")
        End Select

        If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            ' These six fields are appended after whatever the format added, so with both branches
            ' taken the list holds Emp No twice.
            mHeadings.AddRange({SysFields.EmpNo, SysFields.PayGroup, SysFields.Award, SysFields.Name, SysFields.PosTitle, SysFields.Area})
        End If

        Me.AddHeadingToGrid()
        ' Visibility is applied only once the columns exist.
        ApplyColumnVisibility()

        MappingUtilsv2_0.modAPIMappingsv2_0.Read(Me, Cloud.Session.modSession.Username, Me._mappings, _altMappings, True, False)
        If CanUseBulkImport() Then
            ' The last folder is only a convenience, so any failure setting it is ignored and the
            ' dialog opens at its default.
            Try
                Me.ofdMain.InitialDirectory = LocOpts.Control.LastSelectedMeridianDir
            Catch
            End Try
            ' Cancelling closes the form and ends the load, so nothing is parsed or audited.
            If ofdMain.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ReadLocOpts(Me)
                Try
                    ' The chosen file's folder is saved for the next import; a failure is ignored
                    ' as above.
                    LocOpts.Control.LastSelectedMeridianDir = My.Computer.FileSystem.GetParentPath(ofdMain.FileName)
                Catch
                End Try
                _comodSerialise.WriteLocOpts(Me)
            Else
                Me.Close()
                Return
            End If
        End If

        ' A fresh empty list replaces any earlier one before parsing, so a parse that throws
        ' leaves it empty.
        _importedStaff = New SortedList(Of String, SortedList(Of String, ObsaTo.Core.StaffListItem))
        Try
            If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
                Me._importedStaff = ReadStaffListFile(Me.ofdMain.FileName)
            Else
                Select Case PayrollFormat
                    Case enmPayrollFormat.ASCENDER
                        Me._importedStaff = ParseImportFile(Me.ofdMain.FileName)
                    Case Else
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                        Return
                End Select
            End If
        Catch ex As Exception
            ' Any parse error is shown with its message and closes the form before an audit is
            ' created.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
            Return
        End Try
        ' The audit records the user, the access object and the file name, and is built only after
        ' the file has parsed.
        _importAudit = New clsBulkStaffFileImportAudit(Cloud.Session.modSession.Username, _comodFiles.Access, ofdMain.FileName)
        CanUseBulkImport()
        ImportStaffChanges()
    End Sub

    ''' <summary>
    ''' Clears the list view's items and columns, then adds one column per heading with the heading
    ''' as both key and text. Every column is then sized to its header.
    ''' </summary>
    Public Overridable Sub AddHeadingToGrid()
        Dim count As Integer = mHeadings.Count - 1
        Dim lngCount As Integer
        Dim hdrKey As String
        Dim hdr As String
        lvwStaff.Clear()
        lvwStaff.Columns.Clear()
        For lngCount = 0 To count
            hdrKey = mHeadings(lngCount)
            hdr = mHeadings(lngCount)
            lvwStaff.Columns.Add(hdrKey, hdr)
        Next
        lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

    ''' <summary>
    ''' True for two fixed user names; BuildAltRates uses it to drop the discount rate for them.
    ''' </summary>
    Private Function IsRestrictedUser() As Boolean
        If Cloud.Session.modSession.Username = "j.sample" Then Return True
        Return Cloud.Session.modSession.Username = "_demousr"
    End Function

    ''' <summary>
    ''' The empty Case for the one supported format falls through to the final Return True; every
    ''' other format returns False.
    ''' </summary>
    Public Function PayrollFormatSupportsAltRates() As Boolean
        Select Case PayrollFormat
            Case = enmPayrollFormat.ASCENDER
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Same test as PayrollFormatSupportsAltRates, read through a local copy of the format.
    ''' </summary>
    Public Function PayrollFormatSupportsAllowances() As Boolean
        Dim pf = PayrollFormat
        Select Case pf
            Case enmPayrollFormat.ASCENDER
            Case Else
                Return False
        End Select
        Return True
    End Function


    ''' <summary>
    ''' Collects the distinct display names of every column flagged for an alternate rate, across
    ''' each award's pay group current at Now. The column scan repeats once per entry in the group's
    ''' Groups, so a pay group with no Groups adds nothing. The Contains check keeps each name once.
    ''' </summary>
    Private Sub BuildAltRates()
        Dim lngGroupCount As Integer
        Dim lngGroups As Integer
        Dim lngGroup As clGroups.clPayGroup
        Dim lngColGroup As Integer
        Dim lngCols As Integer
        Dim lngCol As clGroups.clColumn
        Dim inColumn As Integer
        mAltRates = New List(Of String)
        For lngGroupCount = 0 To mAwardDetails.Values.Count - 1
            lngGroup = mAwardDetails.Values(lngGroupCount).GetPayGroupAt(Now())
            lngGroups = lngGroup.Groups.Count - 1
            For lngColGroup = 0 To lngGroups
                lngCols = lngGroup.Columns.Count - 1
                For inColumn = 0 To lngCols
                    lngCol = lngGroup.Columns(inColumn)
                    If lngCol.UseAltRate Then
                        If mAltRates.Contains(lngCol.NameOrAliasOrAltBaseRate()) = False Then
                            mAltRates.Add(lngCol.NameOrAliasOrAltBaseRate())
                        End If
                    End If
                    lngCol = Nothing
                Next
            Next
        Next
        ' Restricted users lose the discount rate after collection, so it never reaches the
        ' headings.
        If IsRestrictedUser() Then
            If mAltRates.Contains(colDisc) Then
                mAltRates.Remove(colDisc)
            End If
        End If
        ' Sorting gives the rate columns a fixed alphabetical order whatever the award order.
        mAltRates.Sort()
    End Sub

    ''' <summary>
    ''' Same scan as BuildAltRates, but it keeps optional columns by name or alias, uses the pay
    ''' group current at Today rather than Now, and applies no user filter.
    ''' </summary>
    Private Sub BuildAllowances()
        Dim lngGroup As Integer
        Dim lngColGroup As Integer
        Dim lngCol As clGroups.clColumn
        Dim inGroupIndex As Integer
        Dim ldGroup As clGroups.clPayGroup
        Dim inColumnsCount As Integer
        mAllowances = New List(Of String)
        For lngGroup = 0 To mAwardDetails.Values.Count - 1
            ldGroup = mAwardDetails.Values(lngGroup).GetPayGroupAt(Today)
            For lngColGroup = 0 To ldGroup.Groups.Count - 1
                inColumnsCount = ldGroup.Columns.Count - 1
                For inGroupIndex = 0 To inColumnsCount
                    lngCol = ldGroup.Columns(inGroupIndex)
                    If lngCol.IsOpt Then
                        If Not mAllowances.Contains(lngCol.NameOrAlias) Then
                            mAllowances.Add(lngCol.NameOrAlias)
                        End If
                    End If
                    lngCol = Nothing
                Next
            Next
        Next
        mAllowances.Sort()
    End Sub

    ''' <summary>
    ''' The staff fields every import format shows under fixed headings.
    ''' </summary>
    Public NotInheritable Class SysFields
        ''' <summary>
        ''' These strings are both the heading text and the column keys that AddHeadingToGrid gives.
        ''' </summary>
        Public Const EmpNo As String = "Emp No"
        Public Const Name As String = "Name"
        Public Const PosTitle As String = "Position Title"
        Public Const Area As String = "Area"
        Public Const PayGroup As String = "Pay Group"
        Public Const Award As String = "Award"
    End Class

    ''' <summary>
    ''' The staff discount rate, which the restricted demonstration users are not shown.
    ''' </summary>
    Private Const colDisc As String = "Discount"
End Class
End Namespace
