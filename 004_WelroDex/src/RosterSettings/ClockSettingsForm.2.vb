' Sets up a clock and roster settings form and loads its stored settings once the form is shown.
' The constructor applies defaults that depend on which pay option is checked and on global file
' settings. When the form is first shown, it reads departments and then the current session user's
' settings into the shared settings field. Any failed read closes the form before site settings
' are loaded.
Imports WelroDex
Imports WelroDex.Xero.modXero
Imports ObsaTo
Imports ObsaTo.Core

Namespace RosterSettings
Partial Friend Class ClockSettingsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnMobileSettings As System.Windows.Forms.Button
    Friend WithEvents chkEnableOnboarding As System.Windows.Forms.CheckBox

    Public IsLoaded As Boolean = True

    Public PayCategories As New List(Of clsPayCat)

    Private settings As Core.UserSettings

    ''' <summary>
    ''' Searches linearly and returns the first matching category's name, so duplicate IDs resolve
    ''' to the earliest entry; an empty string means no match.
    ''' </summary>
    Private Function FindCategoryName(ByVal deptID As String) As String
        FindCategoryName = ""

        For i = 0 To PayCategories.Count - 1
            If PayCategories(i).ID = deptID Then
                FindCategoryName = PayCategories(i).Name
                Exit Function
            End If
        Next i
    End Function

    ''' <summary>
    ''' Returns names in the same order as PayCategories.
    ''' </summary>
    Private Function GetCategoryNames() As List(Of String)
        GetCategoryNames = New List(Of String)
        For i = 0 To PayCategories.Count - 1
            GetCategoryNames.Add(PayCategories(i).Name)
        Next i
    End Function

    Public Sub New(ByVal theDept As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _selectedRosterName = theDept

        ' The sales checkboxes are hidden only when cost centres are used and sales are also
        ' forced by cost centre.
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            GetShowSalesCheck(Me).Visible = False
            GetSalesPercentByDeptCheck(Me).Visible = False
        End If

        ' Defaults are set here, at construction, from whichever pay option the designer left
        ' checked.
        If grpPayByRoster.Checked Then
            SetSelectedIndex(GetAdjustComboBox(Me), 2)
            SetNumericValue(GetClockInToleranceUpDown(Me), 5)
            SetNumericValue(GetClockOutToleranceUpDown(Me), 5)
            SetOptionChecked(GetBreakToleranceGroup(Me), True)
            SetNumericValue(GetBreakToleranceUpDown(Me), 5)
        End If

        If GetPayByClockTimesGroup(Me).Checked Then
            updClockInEarly.Value = 15
            SetNumericValue(GetClockOutLateUpDown(Me), 15)
        End If

        If _comodFiles.GarviDex.FortnightlyRoster Then
            GetWeeksLabel(Me).Text = "Choose this option if you need to import or export two weeks at a time."
        End If

    End Sub

    ''' <summary>
    ''' Runs on Shown rather than Load; each failed read exits at once, so later steps run only
    ''' after every read succeeds.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        ' fetch the user settings from central storage
        If Not _comodSerialise.ReadDepartments(Me, False, False, True) Then
            CloseForm(Me)
            Exit Sub
        End If
        ' The second department read, with its first flag True, happens only without central
        ' control.
        If Not WelroDex._comodFiles.Depts.CentralControl Then
            If Not _comodSerialise.ReadDepartments(Me, True, False, True) Then
                Me.Close()
                Exit Sub
            End If
        End If
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, settings, _apiSettings, True, False) Then
            CloseForm(Me)
            Exit Sub
        End If

        ' Payroll bureau locations never see the onboarding option.
        SetControlVisible(GetOnboardingCheck(Me), Not WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau)
        LoadSiteSettings()
    End Sub

End Class
End Namespace
