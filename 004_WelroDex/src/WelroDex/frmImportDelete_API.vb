' Shows a dialog listing employees put forward for removal and, on OK, sets a termination date on
' the ticked ones site by site. The constructor turns each delInfo into a ticked row whose Tag
' keeps the record, and the select buttons and column sorting only change that list. On OK, each
' site mapped for the payroll format has two staff lists read. DeleteIndex then picks the ticked
' rows for that site, and PerformDeletes marks the matching staff and writes the lists back.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Public Class frmImportDelete_API
    ''' <summary>
    ''' Rows keep the input order and all start ticked. The label text is replaced only for the TABS
    ''' and LANDMARK formats, so any other format keeps the label's existing text.
    ''' </summary>
    Public Sub New(ToDelete As List(Of delInfo), PayrollFormat As enmPayrollFormat)
        InitializeComponent()
        mPayrollFormat = PayrollFormat
        If PayrollFormat = enmPayrollFormat.TABS Then
            lblInstruct.Text = "This action will remove the employee and all associated information from your ElriLio account (see below). By clicking OK you agree to remove the employee(s) in your ElriLio.com service."
        ElseIf PayrollFormat = enmPayrollFormat.LANDMARK Then
            lblInstruct.Text = "This action will remove the employee(s) from your ElriLio account, and you will no longer be able to log hours and track their attendance. By clicking OK you agree to remove the employee(s) in your ElriLio.com service."
        End If
        For i = 0 To ToDelete.Count - 1
            Dim dl = ToDelete(i)
            Dim Row As ListViewItem

            ' A SiteIndex of -1 marks an employee at more than one site; any other value is used
            ' as an index into GarviDex.Sites.
            If dl.SiteIndex = -1 Then
                Row = lvwStaff.Items.Add("MULTIPLE")
            Else
                Row = lvwStaff.Items.Add(GarviDex.Sites(dl.SiteIndex).FullSiteName)
            End If
            ' The sub-item order fixes the indexes DeleteIndex reads later: the site text is the
            ' item text at 0, then 1 is the payroll code, 2 the surname and 3 the first name.
            Row.SubItems.Add(dl.ExternalPayrollCode)
            Row.SubItems.Add(dl.Surname)
            Row.SubItems.Add(dl.FirstName)
            Row.SubItems.Add(dl.PayGroup)
            Row.Checked = True
            Row.BackColor = Color.Orange
            Row.ForeColor = Color.White
            Row.UseItemStyleForSubItems = True
            ' DeleteIndex casts this Tag back to delInfo to read the staff code, termination date
            ' and site index.
            Row.Tag = Clone(ToDelete(i))
            dl = Nothing
        Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnSelAll_Click(sender As Object, e As EventArgs) Handles btnSelAll.Click
        For i As Integer = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(i).Checked = True
        Next i
    End Sub

    Private Sub btnSelNone_Click(sender As Object, e As EventArgs) Handles btnSelNone.Click
        For i As Integer = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(i).Checked = False
        Next i
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim _NotFound As Integer
        Dim _Sites As List(Of String), _Removes As List(Of String())

        ' _NotFound counts the employees given a termination date across all sites, and the final
        ' message reports that count as deleted.
        _NotFound = 0 : _Sites = GlobalSettings.GetSiteListFromStoreMappings(mPayrollFormat)
        For i = 0 To _Sites.Count - 1
            Dim StaffList As ObsaTo.Core.StaffList = New StaffList, StaffListIS As ObsaTo.Core.StaffList = New StaffList
            ' After ReadStaff for this site, StaffList is the list DeleteIndex searches and
            ' StaffListIS is the list PerformDeletes changes.
            ReadStaff(Me, gbUsingSiteLevelDepartments, False, _Sites.Item(i), Nothing, StaffList, StaffListIS, False, False, Nothing, False, False, False, True, Nothing, False)
            _Removes = DeleteIndex(_Sites.Item(i), StaffList)
            ' A failure closes the dialog at once, so later sites are skipped and no count message
            ' appears.
            If Not PerformDeletes(StaffList, StaffListIS, _Sites.Item(i), _Removes, _NotFound) Then
                Close()
                Exit Sub
            End If
        Next i

        ForceReEnableControls(Nothing)

        Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(_NotFound) & " employees were deleted from your ElriLio account.", MsgBoxStyle.OkOnly, Nothing)
        Close()
    End Sub

    ''' <summary>
    ''' Each entry in _Removes is a six-string array from DeleteIndex, and its staff code at index 5
    ''' is looked up in StaffListIS. A match gets a termination date and raises NotFound, and both
    ''' lists are written once at the end. On the first miss, the lists are written with the changes
    ''' made so far, a message names the row, and False is returned.
    ''' </summary>
    Private Function PerformDeletes(StaffListCurrent As ObsaTo.Core.StaffList, ByRef StaffListIS As ObsaTo.Core.StaffList, sSiteName As String, _Removes As List(Of String()), ByRef NotFound As Integer) As Boolean
        Dim i As Integer, _Idx2 As Integer
        For i = 0 To _Removes.Count - 1
            _Idx2 = modAPIStaffv2_0.IndexOf(StaffListIS, _Removes(i)(5), False)
            If _Idx2 = -1 Then
                WriteStaffAPI2_0(Me, sSiteName, False, StaffListCurrent, StaffListIS, False, False)
                ' Index 3 is the first name and index 2 the surname, both taken from the row's
                ' sub-items.
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, vbCrLf + vbCrLf + vbTab + "Cannot find " + _Removes(i)(3) + vbTab + "[" + _Removes(i)(2) + "]." + vbCrLf + vbCrLf + vbTab + "But all the file up to that point have been removed.", MsgBoxStyle.OkOnly, Nothing)
                Return False
            Else
                NotFound = NotFound + 1

                StaffListIS.Items(_Idx2).TerminationDate.Set = True
                ' Index 4 was made with CStr in DeleteIndex, so CDate parses it back under the
                ' same culture settings.
                StaffListIS.Items(_Idx2).TerminationDate.Value = CDate(_Removes(i)(4))
            End If
        Next i

        WriteStaffAPI2_0(Me, sSiteName, False, StaffListCurrent, StaffListIS, False, False)
        Return True
    End Function

    ''' <summary>
    ''' Builds one array per qualifying row: 0 site text, 1 payroll code, 2 surname, 3 first name, 4
    ''' termination date, 5 staff code. btnOK passes its StaffList here, so a row's membership is
    ''' tested against that list.
    ''' </summary>
    Private Function DeleteIndex(SiteName As String, StaffListIS As StaffList) As List(Of String())
        Dim DeletesToAction As New List(Of String())
        For i = 0 To lvwStaff.Items.Count - 1
            Dim lvwRow As System.Windows.Forms.ListViewItem = lvwStaff.Items.Item(i)
            Dim mDelInfo As delInfo = CType(lvwRow.Tag, delInfo)
            Dim Idx As Integer = modAPIStaffv2_0.IndexOf(StaffListIS, mDelInfo.StaffCode, False)
            ' A row is used only when its staff code is in this site's staff list, it is ticked,
            ' and its site name matches the site being processed (or it is at multiple sites).
            If Idx <> -1 AndAlso Idx < StaffListIS.Items.Count Then
                If lvwRow.Checked Then
                    ' For example, a row with SiteIndex 2 is taken only while the site whose
                    ' SiteName equals that of Sites(2) is processed, while a row with -1 is taken
                    ' for every site whose list holds its code.
                    If mDelInfo.SiteIndex = -1 OrElse GarviDex.Sites.Item(mDelInfo.SiteIndex).SiteName = SiteName Then
                        Dim tmp(5) As String, x As Integer
                        tmp(0) = lvwRow.Text
                        For x = 1 To 3
                            tmp(x) = lvwRow.SubItems(x).Text
                        Next x
                        tmp(4) = CStr(mDelInfo.TermDate)
                        tmp(5) = mDelInfo.StaffCode
                        DeletesToAction.Add(tmp)
                    End If
                End If
            End If
            lvwRow = Nothing
        Next i
        Return DeletesToAction
    End Function

    Private Sub ColumnClick(ByVal o As Object, ByVal e As ColumnClickEventArgs) Handles lvwStaff.ColumnClick
        'Set the ListViewItemSorter property to a new ListViewItemComparer
        'object. Setting this property immediately sorts the 
        'ListView using the ListViewItemComparer object.
        lvwStaff.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    Private Sub frmImportDelete_API_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    <Serializable()> _
    Public Class delInfo
        ''' <summary>
        ''' SiteIndex -1 means multiple sites; otherwise it indexes GarviDex.Sites.
        ''' </summary>
        Public SiteIndex As Integer, TermDate As Date, ExternalPayrollCode As String
        Public Surname As String, FirstName As String, PayGroup As String
        Public StaffCode As String
        Public Sub New(SiteIndex As Integer, TermDate As Date, ExternalPayrollCode As String, Surname As String, FirstName As String, PayGroup As String, StaffCode As String)
            Me.SiteIndex = SiteIndex : Me.TermDate = TermDate : Me.ExternalPayrollCode = ExternalPayrollCode
            Me.Surname = Surname : Me.FirstName = FirstName : Me.PayGroup = PayGroup : Me.StaffCode = StaffCode
        End Sub
    End Class

    ' Implements the manual sorting of items by columns.
    Public Class ListViewItemComparer
        Implements IComparer
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        ''' <summary>
        ''' String.Compare orders culture-sensitively by text, so numbers and dates sort as strings.
        ''' Any exception, such as a column the item lacks, makes the two items compare equal.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                Return [String].Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)

            Catch
                Return 0
            End Try
        End Function
    End Class ' ListViewItemComparer

    ''' <summary>
    ''' Set only in the constructor, this value is what btnOK passes to GetSiteListFromStoreMappings
    ''' to choose the sites.
    ''' </summary>
    Private mPayrollFormat As enmPayrollFormat
End Class
End Namespace
