' Modal picker that returns an employee code, or "*ALL*", and optionally a site name. In a
' centralised payroll bureau location the constructor fills a site list first, and changing the
' site reloads staff for it. Otherwise the staff are loaded at once and the site panel is hidden.
' Reloading reads staff through ReadStaff into mStaff, and RefreshStaff filters that cached list
' into cboStaff. The constructor itself calls ShowDialog, so callers read the public fields after
' New returns.
Namespace WelroDex
Public Class frmDropDown

    Private mStaff As clStaff
    Public selectedEmployeeCode As String, selectedSiteName As String = ""

    <Serializable()> Private Class SiteItem
        Public SiteName As String
        Public SeparatePayrollSite As String
        Public Sub New(ByVal newSiteName As String, ByVal newSeparatePayrollSite As String)
            SiteName = newSiteName
            SeparatePayrollSite = newSeparatePayrollSite
        End Sub
        ''' <summary>
        ''' Prefers the separate payroll site when set, e.g. SiteName "North" with
        ''' SeparatePayrollSite "Main" gives "Main", and with "" gives "North".
        ''' </summary>
        Public ReadOnly Property GetEffectiveSiteName() As String
            Get
                If SeparatePayrollSite <> "" Then Return SeparatePayrollSite
                Return SiteName
            End Get
        End Property
    End Class

    <Serializable()> Private Class StaffItem2
        Public EmployeeCode, EmployeeName As String
        Public Sub New(ByVal code As String, ByVal name As String)
            EmployeeCode = code
            EmployeeName = name
        End Sub
    End Class

    Public Sub New(ByVal frm As Form)
        MyBase.New()

        InitializeComponent()
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            ShowSiteLocations()
            ' In this branch staff are only loaded by cboStore_SelectedIndexChanged, so selecting
            ' the first site is what drives the first load.
            If cboStore.Count > 0 Then cboStore(False) = 0
        Else
            ShowStaff()
            ' cboStore stays empty here, so ShowStaff reads with an empty site and RefreshStaff
            ' applies no site filter.
            Me.SplitContainer1.Panel1Collapsed = True
        End If
        dtpTo.Value = CStr(Now)
        ShowDialog()
    End Sub

    Private Sub ShowSiteLocations()
        Dim c As clGarviDexSettings.clSite
        For sf As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
            c = _comodFiles.GarviDex.Sites(sf)
            cboStore.Add(c.FullSiteName, c.FullSiteName, New SiteItem(c.SiteName, c.SeparatePayrollForMainSite), False)
            c = Nothing
        Next
    End Sub

#Region " Controls "

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        selectedEmployeeCode = CType(cboStaff.SelectedKey, StaffItem2).EmployeeCode
        ' Returns the raw SiteName, not the effective payroll site used when reading staff.
        If cboStore(False) > -1 Then selectedSiteName = CType(cboStore.SelectedKey, SiteItem).SiteName
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub cboStore_SelectedIndexChanged(ByVal sender As Object) Handles cboStore.SelectedIndexChanged
        ShowStaff()
    End Sub

    Private Sub chkShowTerm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTerm.CheckedChanged
        ' Only refilters the already loaded mStaff, without rereading staff.
        RefreshStaff()
    End Sub

#End Region

    Private Sub RefreshStaff()
        Dim gp As clGroups.clPayGroup
        Dim tot As Integer
        Dim grp As Integer, s As Integer
        Dim sCode As String

        ' Pay groups are taken as they stand at the current time, not at the picked date.
        gp = _comodFiles.Groups.At(Now)
        sCode = ""
        If cboStore(False) > -1 Then sCode = CType(cboStore.SelectedKey, SiteItem).SiteName

        cboStaff.Clear()
        tot = mStaff.Count - 1
        For s = 0 To tot
            If Not mStaff(s).IsNonPayrollEntry Then
                ' An empty site code lets employees from every site through.
                If sCode = "" OrElse mStaff(s).Sites.Contains(sCode) Then
                    If chkShowTerm.Checked OrElse Not mStaff(s).IsTerminated Then
                        grp = gp.IndexOfGroup(mStaff(s).PayGroup)
                        ' Employees whose pay group has no accruals are left out of the list.
                        If gp.Groups(grp).Accruals.Count > 0 Then
                            ' The terminated prefix is added only to the second argument; the key
                            ' object carries the plain name.
                            cboStaff.Add(mStaff(s).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), If(mStaff(s).IsTerminated, "(Terminated) ", "") & mStaff(s).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), New StaffItem2(mStaff(s).Code, mStaff(s).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)), False)
                        End If
                    End If
                End If
            End If
        Next

        cboStaff.RefreshAndSort()
        ' Inserted after sorting so "*ALL*" stays at index 0 and is selected by default.
        cboStaff.Insert(0, "*ALL*", "*ALL*", New StaffItem2("*ALL*", "*ALL*"))
        cboStaff(False) = 0
    End Sub

    Private Sub ShowStaff()
        Dim lst As New ObsaTo.Core.StaffList
        ' Reads for the effective payroll site of the chosen store, or for "" when no sites are
        ' listed.
        _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, If(cboStore.Count > 0, CType(cboStore.SelectedKey, SiteItem).GetEffectiveSiteName, ""), mStaff, Nothing, lst, False, False, False, True, True, False, True, Nothing, False)
        ' Replaces the cached list before RefreshStaff filters it.
        mStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(lst)
        RefreshStaff()
    End Sub

    Private Sub frmDropDown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frm As Form
        frm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

End Class
End Namespace
