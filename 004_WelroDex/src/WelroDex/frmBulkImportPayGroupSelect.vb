Imports ObsaTo

Namespace WelroDex
Public Class frmBulkImportPayGroupSelect

    'Create Copies Of The Parameters Below
    Public StaffAPI As New SortedList(Of String, SortedList(Of String, Core.StaffListItem))
    Public StaffNonAPI As New SortedList(Of String, SortedList(Of String, frmBulkImport_API.FullStaffDetails))
    Public AwardDetails As New SortedList(Of String, clGroups)
    Public SiteBatches As New SortedList(Of String, String)
    Public GroupsWithFixedHoursByEmployee As New List(Of String)
    Public CheckForBlankPayGroups As Boolean = False
    Private PayGroupComboBoxes As New SortedList(Of String, ComboBox)

    ''' <summary>
    ''' For the new-look form built on this one, which sets the fields itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal CheckForBlankPayGroups As Boolean, ByRef StaffNonAPI As SortedList(Of String, SortedList(Of String, frmBulkImport_API.FullStaffDetails)), ByVal AwardDetails As SortedList(Of String, clGroups), ByVal SiteBatches As SortedList(Of String, String), ByVal GroupsWithFixedHoursByEmployee As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.StaffNonAPI = StaffNonAPI
        Me.AwardDetails = AwardDetails
        Me.SiteBatches = SiteBatches
        Me.GroupsWithFixedHoursByEmployee = GroupsWithFixedHoursByEmployee
        Me.CheckForBlankPayGroups = CheckForBlankPayGroups

    End Sub

    ''' <summary>
    ''' This constructor fills StaffAPI, which Load and OK read (Load copies a non-API list into
    ''' it). The list itself is shared rather than copied, so the PayGroup and FixedHours written
    ''' in OK change the caller's staff items.
    ''' </summary>
    Public Sub New(ByVal CheckForBlankPayGroups As Boolean, ByRef StaffAPI As SortedList(Of String, SortedList(Of String, Core.StaffListItem)), ByVal AwardDetails As SortedList(Of String, clGroups), ByVal SiteBatches As SortedList(Of String, String), ByVal GroupsWithFixedHoursByEmployee As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.StaffAPI = StaffAPI
        Me.AwardDetails = AwardDetails
        Me.SiteBatches = SiteBatches
        Me.GroupsWithFixedHoursByEmployee = GroupsWithFixedHoursByEmployee
        Me.CheckForBlankPayGroups = CheckForBlankPayGroups

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Row 0 is the fixed header row, so data starts at row 1.
        For y As Integer = 1 To grdStaff.Rows.Count - 1
            ' Rows left with an empty PayGroup keep their original staff values.
            If grdStaff.Rows(y).Item("PayGroup") <> "" Then
                Dim CompanyID As String = CStr(grdStaff.Rows(y).Item("Company User ID"))
                ' The row holds the StaffAPI key it was loaded from, whatever its form.
                Dim StaffCode As String = CStr(grdStaff.Rows(y).UserData)
                Dim PayGroup As String = CStr(grdStaff.Rows(y).Item("PayGroup"))
                Dim FixedHours As Double = CDbl(grdStaff.Rows(y).Item("Fixed Hours"))
                If Me.StaffAPI.ContainsKey(CompanyID) = True Then
                    If Me.StaffAPI(CompanyID).ContainsKey(StaffCode) = True Then
                        Me.StaffAPI(CompanyID).Item(StaffCode).PayGroup = PayGroup
                        ' Fixed hours are stored only when the newly assigned group needs fixed
                        ' hours and the cell is non-zero. Otherwise the stored FixedHours is left
                        ' as it was.
                        If GroupsWithFixedHoursByEmployee.Contains(StaffAPI(CompanyID).Item(StaffCode).PayGroup) = True Then
                            If FixedHours <> 0 Then
                                ' The hours are stored as Single, so the Double from the grid is
                                ' narrowed.
                                Me.StaffAPI(CompanyID).Item(StaffCode).FixedHours = CSng(FixedHours)
                            End If
                        End If
                        'Copy The Changes Back To A Non-API Staff Member
                        If Me.StaffNonAPI.ContainsKey(CompanyID) AndAlso Me.StaffNonAPI(CompanyID).ContainsKey(StaffCode) Then
                            Me.StaffNonAPI(CompanyID)(StaffCode).Staff.PayGroup = PayGroup
                            Me.StaffNonAPI(CompanyID)(StaffCode).Staff.FixedHours = Me.StaffAPI(CompanyID)(StaffCode).FixedHours
                        End If
                    End If
                End If
            End If
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmChangeStaffPayGroup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Exits in the designer before skinning the form or reading AwardDetails.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        'Load The Main Paygroups
        For x As Integer = 0 To Me.AwardDetails.Count - 1

            'Set GroupName
            Dim GroupName As String = Me.AwardDetails.Keys(x)

            'Create The ComboBox
            Dim PayGroupComboBox As New ComboBox
            ' Builds one ComboBox per award key, filled with that award's current group names.
            ' These become the per-row editors in CreatePayGroupComboBox.
            For z As Integer = 0 To Me.AwardDetails(GroupName).Current.Groups.Count - 1
                PayGroupComboBox.Items.Add(AwardDetails(GroupName).Current.Groups(z).Name)
            Next

            'Add ComboBox
            If PayGroupComboBoxes.ContainsKey(GroupName) = False Then
                PayGroupComboBoxes.Add(GroupName, PayGroupComboBox)
            End If

        Next

        'Build The List Of Pay Groups
        Dim PayGroupNames As New List(Of String)
        ' Collects the names present in every award into one list, without duplicates, in the order
        ' each name first appears. This list is used for the top dropdown.
        For Each Award As clGroups In Me.AwardDetails.Values
            For Each Group As clGroups.clGroup In Award.Current.Groups
                Dim PayGroupName As String = Group.Name
                'Keep The Pay Group Only If It Exists In Every Award
                If PayGroupNames.Contains(PayGroupName) = False AndAlso Me.AwardDetails.Values.All(Function(a) a.Current.IndexOfGroup(PayGroupName) <> -1) Then
                    PayGroupNames.Add(PayGroupName)
                End If
            Next
        Next

        'Add A Blank PayGroup To The List
        Me.cbPayGroups.Items.Add("")

        ' The blank first entry lets the user set every row back to an empty pay group. OK then
        ' skips those rows.
        For z As Integer = 0 To PayGroupNames.Count - 1
            Me.cbPayGroups.Items.Add(PayGroupNames(z))
        Next

        If Me.CheckForBlankPayGroups = True Then
            'Show The Paygroup Dropdown
            Me.cbPayGroups.Visible = True
            Me.lblPayGroup.Visible = True
        Else
            'Hide The Paygroup Dropdown
            Me.cbPayGroups.Visible = False
            Me.lblPayGroup.Visible = False
        End If

        'Copy The Non-API Staff Into StaffAPI, Which The Grid And OK Read
        For x As Integer = 0 To Me.StaffNonAPI.Count - 1
            Dim CompanyID As String = Me.StaffNonAPI.Keys(x)
            If Me.StaffAPI.ContainsKey(CompanyID) = False Then Me.StaffAPI.Add(CompanyID, New SortedList(Of String, Core.StaffListItem))
            For Each StaffCode As String In Me.StaffNonAPI(CompanyID).Keys
                Dim Staff As clStaff.Entry = Me.StaffNonAPI(CompanyID)(StaffCode).Staff
                Me.StaffAPI(CompanyID)(StaffCode) = New Core.StaffListItem With {.ExternalPayrollCode = Staff.ExternalPayrollCode, .FirstName = Staff.FirstName, .Surname = Staff.Surname, .PayGroup = Staff.PayGroup, .FixedHours = Staff.FixedHours}
            Next
        Next

        'Create The Grid
        With grdStaff

            'Remove The Edit Event
            RemoveHandler .BeforeEdit, AddressOf CreatePayGroupComboBox

            ' Clearing all rows first removes any earlier content before the columns are
            ' redefined.
            .Rows.Count = 0

            'Add Columns To The Grid
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Rows.Count = 1
            .Rows.Fixed = 1
            ' The two existing columns plus 5 added give 7 columns, indices 0 to 6, named below.
            .Cols.Add(5)
            .Cols(0).Name = "Employee Code"
            .Cols(0).Caption = "Employee Code"
            .Cols(0).Visible = False
            .Cols(1).Name = "Name"
            .Cols(1).Caption = "Name"
            .Cols(2).Name = "Company"
            .Cols(2).Caption = "Company"
            .Cols(3).Name = "Company User ID"
            .Cols(3).Caption = "Company User ID"
            .Cols(3).Visible = False
            .Cols(4).Name = "Site Batch Code"
            .Cols(4).Caption = "Site Batch Code"
            .Cols(4).Visible = False
            .Cols(5).Name = "PayGroup"
            .Cols(5).Caption = "PayGroup"
            .Cols(5).DataType = GetType(String)
            .Cols(6).Name = "Fixed Hours"
            .Cols(6).Caption = "Fixed Hours"
            .Cols(6).DataType = GetType(Double)

            'Add Information To The Grid
            For x As Integer = 0 To Me.StaffAPI.Count - 1

                'Set CompanyID
                Dim CompanyID As String = Me.StaffAPI.Keys(x)

                For y As Integer = 0 To Me.StaffAPI(CompanyID).Count - 1

                    'Set StaffCode
                    Dim StaffCode As String = Me.StaffAPI(CompanyID).Keys(y)

                    'Determine Which Site To Use
                    Dim SiteNo As Integer = _comodFiles.GarviDex.Sites.IndexOf(CompanyID)
                    ' When the first site has this name, every staff member is shown under site 0,
                    ' whatever their CompanyID.
                    If _comodFiles.GarviDex.Sites(0).SiteName = "BLM Test Site" Then
                        SiteNo = 0
                    End If

                    ' Staff whose CompanyID is not among the sites are never shown, so OK never
                    ' updates them.
                    If SiteNo <> -1 Then

                        Dim AddStaff As Boolean = False

                        ' The dialog runs in one of two modes. Either it lists staff with a blank
                        ' pay group, or staff whose group needs fixed hours but whose FixedHours
                        ' is still 0.
                        If Me.CheckForBlankPayGroups = True Then

                            'Check If PayGroup Is Blank
                            If Me.StaffAPI(CompanyID)(StaffCode).PayGroup = "" Then
                                AddStaff = True
                            End If

                        Else

                            'Check On Whether There Are Fixed Hours
                            If Me.StaffAPI(CompanyID)(StaffCode).PayGroup <> "" Then
                                If GroupsWithFixedHoursByEmployee.Contains(Me.StaffAPI(CompanyID)(StaffCode).PayGroup) = True Then
                                    If Me.StaffAPI(CompanyID)(StaffCode).FixedHours = 0 Then
                                        AddStaff = True
                                    End If
                                End If
                            End If

                        End If

                        If AddStaff = True Then

                            'Add To Grid
                            .Rows.Add()
                            .Rows(.Rows.Count - 1).UserData = StaffCode
                            .Rows(.Rows.Count - 1).Item("Employee Code") = Me.StaffAPI(CompanyID)(StaffCode).ExternalPayrollCode
                            .Rows(.Rows.Count - 1).Item("Name") = Me.StaffAPI(CompanyID)(StaffCode).FirstName & " " & Me.StaffAPI(CompanyID)(StaffCode).Surname
                            .Rows(.Rows.Count - 1).Item("Company") = _comodFiles.GarviDex.Sites(SiteNo).FullSiteName
                            .Rows(.Rows.Count - 1).Item("Company User ID") = CompanyID
                            ' SiteBatches must hold every CompanyID that gets a row, or this
                            ' indexer throws KeyNotFoundException.
                            .Rows(.Rows.Count - 1).Item("Site Batch Code") = Me.SiteBatches(CompanyID)

                            If Me.StaffAPI(CompanyID)(StaffCode).PayGroup <> "" Then
                                .Rows(.Rows.Count - 1).Item("PayGroup") = Me.StaffAPI(CompanyID)(StaffCode).PayGroup
                            Else
                                .Rows(.Rows.Count - 1).Item("PayGroup") = ""
                            End If

                            If Me.StaffAPI(CompanyID)(StaffCode).FixedHours <> 0 Then
                                .Rows(.Rows.Count - 1).Item("Fixed Hours") = Me.StaffAPI(CompanyID)(StaffCode).FixedHours
                            Else
                                ' Zero hours are shown as an empty cell instead of 0.
                                .Rows(.Rows.Count - 1).Item("Fixed Hours") = ""
                            End If

                            If GroupsWithFixedHoursByEmployee.Contains(Me.StaffAPI(CompanyID)(StaffCode).PayGroup) = True Then
                            End If

                        End If

                    End If

                Next

            Next

            .AutoSizeRows()
            .AutoSizeCols()

            'Add The Edit Event
            AddHandler .BeforeEdit, AddressOf CreatePayGroupComboBox

        End With

    End Sub

    Private Sub CreatePayGroupComboBox(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdStaff.BeforeEdit

        'Check The PayGroup Column Exists
        If grdStaff.Cols.IndexOf("PayGroup") > 0 Then
            With grdStaff

                If e.Col = .Cols("PayGroup").Index Then

                    'Obtain The Pay Group ComboBox For The Site Batch Code
                    Dim ComboBox1 As New ComboBox
                    ' The PayGroup editor is chosen per row by the row's site batch code, so
                    ' AwardDetails keys must be site batch codes for this lookup to match. An
                    ' unknown code gives an empty ComboBox with no choices.
                    ComboBox1 = If(PayGroupComboBoxes.ContainsKey(CStr(.Item(e.Row, "Site Batch Code"))), PayGroupComboBoxes(CStr(.Item(e.Row, "Site Batch Code"))), New ComboBox)

                    'Add The Combo Box To The Pay Group Column
                    .Cols("PayGroup").Editor = ComboBox1

                End If

            End With
        End If

    End Sub

    Private Sub cbPayGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPayGroups.SelectedIndexChanged

        ' Row 0 is the fixed header row. Every data row is overwritten, including rows already
        ' chosen one by one.
        For y As Integer = 1 To grdStaff.Rows.Count - 1

            grdStaff.Rows(y).Item("PayGroup") = cbPayGroups.Text

        Next

    End Sub

    Private Sub grdStaff_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdStaff.AfterEdit

        If grdStaff.Cols.IndexOf("PayGroup") > 0 Then
            With grdStaff

                If e.Col = .Cols("PayGroup").Index Then
                    If grdStaff(e.Row, e.Col) <> "" Then
                        If Me.GroupsWithFixedHoursByEmployee.Contains(CStr(grdStaff(e.Row, e.Col))) Then
                        End If
                    End If
                End If

            End With
        End If

    End Sub

End Class
End Namespace
