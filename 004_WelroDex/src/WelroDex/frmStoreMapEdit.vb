' Dialog that adds or edits one row of the parent store-map form's list, linking a payroll
' location typed in txtMeridian to a store chosen in cboStore and an optional prefix. The full
' constructor stores the parent, the mode and the payroll format. Shown then sets the labels,
' fills the combo and, when editing, copies the parent's selected row into the controls. OK
' validates the input, checks for duplicates and returns the values through the parent's
' ExtAddMapping or ExtUpdateMapping before closing. The overridable members let a derived form
' supply its own store picker.
Namespace WelroDex
Public Class frmStoreMapEdit
    Protected mfrmParent As frmStoreMap
    Protected mbForEdit As Boolean

    ''' <summary>
    ''' Default used when the parameterless constructor leaves the format unset.
    ''' </summary>
    Private mPayrollFormat As enmPayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO

    ''' <summary>
    ''' For the new-look form built on this one, which sets the fields itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ParentForm As frmStoreMap, ByVal ForEdit As Boolean, ByVal PayrollFormat As enmPayrollFormat)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mPayrollFormat = PayrollFormat
        mfrmParent = ParentForm
        mbForEdit = ForEdit
    End Sub

    Private Sub frmStoreMapEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        ' Only TABS and LANDMARK change the labels; other formats keep the designer text.
        Select Case mPayrollFormat
            Case enmPayrollFormat.TABS
                lblMain.Text = "Branch:"
                lblSub.Text = "Flare HR Worksite"
            Case enmPayrollFormat.LANDMARK
                lblMain.Text = "Store:" & IIf(_comodFiles.GarviDex.UsePayrollDept, " (You can select from existing Flare HR Worksites, or to adjust MicroPay Departments, select 'Departments Import' under the import section and link from MicroPay to FlareHR Worksites", " (You can select from existing Stores")
        End Select
        ' This setting is applied after the format labels, so it overrides them and hides the
        ' prefix input.
        If _comodFiles.GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            lblMain.Text = "Employee Store:"
            txtPrefix.Visible = False
            lblSub.Visible = False
        End If

        FillStoreCombo()
        If mbForEdit = True Then
            Me.Text = "Edit Mapping"
            ' Edit mode needs at least one selected row in the parent list. Column 0 holds the
            ' location, Tag holds the site name and sub-item 2 holds the prefix.
            txtMeridian.Text = mfrmParent.lvwMap.SelectedItems(0).Text
            SelectComboItemBySiteName(CStr(mfrmParent.lvwMap.SelectedItems(0).Tag))
            txtPrefix.Text = mfrmParent.lvwMap.SelectedItems(0).SubItems(2).Text
        Else
            Me.Text = "Add Mapping"
        End If
    End Sub

    Protected Overridable Sub FillStoreCombo()
        For lngCounter As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
            ' The site name, passed as the third argument, is the value the edit path later
            ' selects by key.
            cboStore.Add(_comodFiles.GarviDex.Sites.Item(lngCounter).FullSiteName, _comodFiles.GarviDex.Sites.Item(lngCounter).FullSiteName, _comodFiles.GarviDex.Sites.Item(lngCounter).SiteName, False)
        Next
    End Sub

    Protected Overridable Sub SelectComboItemBySiteName(ByVal SiteName As String)

        cboStore.SelectByKey(SiteName, False, False)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Protected Overridable Function NoSiteSelected() As Boolean
        ' A result of -1 is treated as no store chosen.
        Return cboStore(False) = -1
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        If txtMeridian.Text.Trim() = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please enter the " & IIf(mPayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO, "Meridian store", "payroll location"), MsgBoxStyle.OkOnly, Nothing)
            txtMeridian.Focus()
            Exit Sub
        End If

        If NoSiteSelected() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have not specified a store or worksite.", MsgBoxStyle.OkOnly, Nothing)
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                cboStore.Focus()
            End If
            Exit Sub
        End If

        ' TABS rejects duplicates outright. Other formats only warn, with Cancel as the default
        ' button, and the user may continue.
        If mPayrollFormat = enmPayrollFormat.TABS Then
            If Not IsUniqueMapping(mbForEdit) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This mapping already exists.", MsgBoxStyle.OkOnly, Nothing)
                txtMeridian.SelectAll()
                txtMeridian.Focus()
                Exit Sub
            End If
        Else
            If _comodMain.ListAlreadyContains(mfrmParent.lvwMap, txtMeridian.Text, mbForEdit, True) Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The " & IIf(mPayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO, "Meridian store", "payroll location") & " is already mapped." & vbCrLf & "Continue anyway?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                    txtMeridian.SelectAll()
                    txtMeridian.Focus()
                    Exit Sub
                End If
            End If
        End If

        If mbForEdit = True Then
            ' The prefix is trimmed here but the location is passed as typed.
            mfrmParent.ExtUpdateMapping(Me.txtMeridian.Text, SelectedFullSiteName(), Me.txtPrefix.Text.Trim(), SelectedSite())
        Else
            mfrmParent.ExtAddMapping(txtMeridian.Text, SelectedFullSiteName(), txtPrefix.Text.Trim(), SelectedSite())
        End If

        Me.Close()
    End Sub

    Protected Overridable Function SelectedSite() As String

        Return cboStore.SelectedKey
    End Function

    Protected Overridable Function SelectedFullSiteName() As String

        Return cboStore.Text
    End Function

    Private Function IsUniqueMapping(ByVal ForEdit As Boolean) As Boolean
        Dim blDoesIt As Boolean
        For lngCounter As Integer = 0 To mfrmParent.lvwMap.Items.Count - 1
            ' A row matches when both the location and the prefix are equal, ignoring case. Only
            ' the typed prefix is trimmed before comparing.
            blDoesIt = mfrmParent.lvwMap.Items(lngCounter).Text.ToUpper = Me.txtMeridian.Text.ToUpper AndAlso mfrmParent.lvwMap.Items(lngCounter).SubItems.Item(2).Text.ToUpper = Me.txtPrefix.Text.ToUpper.Trim
            If blDoesIt Then
                ' A match on an unselected row always fails. A match on the selected row passes
                ' only in edit mode, because it is the row being edited. For example, saving row
                ' "A"/"X" unchanged passes, but adding "A"/"X" while that row is selected fails.
                If Not mfrmParent.lvwMap.Items(lngCounter).Selected Then
                    Return False
                End If
                If Not ForEdit Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    Private Sub frmStoreMapEdit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Skips skinning when the form is hosted by the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
