' Loads pay categories from the payroll system into the tracking-category list, and on OK checks
' the entered values and copies them into the ret* fields before closing. LoadTrackingCategories
' resolves a site name, asks the payroll database object from DialogLauncher to refresh
' _payCategories, and lists each category name in cbTrackingCats. FindCategoryName searches that
' same _payCategories list, so it only finds names after a load has filled it. OnOkClicked checks
' the inputs and then picks which controls feed retFileName, retJobNumber and the other results,
' based on _payrollFormat. Only the OK path sets retCancelled to False; the Close button just
' closes the form.
Imports WelroDex.Xero.modXero

Namespace WelroDex
Partial Public Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

#Region "Class Level Declarations"
    ''' <summary>
    ''' Passed to the refresh call, and used to look up the payroll user ID and password for that
    ''' call.
    ''' </summary>
    Private MYOB As clGlobalSettings.MyobSettings
    ''' <summary>
    ''' Compared with the Xero auth button's current text to decide whether XERO_WEB_AUTH_ONCE
    ''' returns DefaultFileName or an empty string.
    ''' </summary>
    Private xeroAuthCaption As String

#End Region

#Region "Procedures & Functions"
    Private Sub LoadTrackingCategories(ByVal curName As String)

        Dim selectedSiteID As Integer = -1

        Dim siteName As String = ""

        Me.Cursor = Cursors.WaitCursor

        siteName = GarviDex.Sites.Item(0).SiteName

        ' IndexOf gives -1 when curName is not found, and then the first site's name set above is
        ' kept.
        selectedSiteID = GarviDex.Sites.IndexOf(curName)

        If selectedSiteID <> -1 Then

            siteName = GarviDex.Sites.Item(selectedSiteID).SiteName

        End If

        Try

            Dim db As PayrollExporter.IAppInfo = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, _payrollFormat)

            If db IsNot Nothing Then

                If db.AllowRefreshTimesheetColumnCodeList() Then

                    ' A False result leaves the method before any names are listed; Finally still
                    ' restores the cursor.
                    If Not db.RefreshTimesheetColumnCodeList(Me, _payrollFormat, MYOB, _comodMain.GetUserIdForPayrollSystem(MYOB), _comodMain.GetPasswordForPayrollSystem(MYOB), siteName, New List(Of clsPayCat), _payCategories) Then
                        Exit Sub
                    End If

                End If

            End If

            ' For an empty list this is -1, so the loop below adds nothing.
            Dim dgTotal As Integer = _payCategories.Count - 1

            For i As Integer = 0 To dgTotal

                cbTrackingCats.Items.Add(_payCategories.Item(i).Name)

            Next

        Catch ex As Exception

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' Linear search that returns the Name of the first category whose ID matches, so with
    ''' duplicate IDs the earliest wins; returns "" when nothing matches.
    ''' </summary>
    Private Function FindCategoryName(ByVal curID As String) As String

        Dim dgTotal As Integer = _payCategories.Count - 1

        Dim retID As String = ""

        For i As Integer = 0 To dgTotal

            If _payCategories.Item(i).ID = curID Then

                retID = _payCategories.Item(i).Name

                Exit For

            End If

        Next

        Return retID

    End Function
#End Region

#Region "Event Procedures"

    Private Sub OnCloseClicked(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub OnOkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' MYOB cloud, KeyPay and Reckon One all read the file from the cloud combo, so a selection
        ' is required before going on.
        If _comodMain.UsingMYOBCloud(IsCloudSession) OrElse _payrollFormat = enmPayrollFormat.KEYPAY OrElse _payrollFormat = enmPayrollFormat.KEYPAY_TIMES OrElse _payrollFormat = enmPayrollFormat.RECKON_ONE Then

            If GetCloudFileCombo(Me).SelectedIndex = -1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResourceString(399396), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

        End If

        If GetJobNumberCheckBox(Me)(False) Then

            ' Xero needs a tracking category instead of typed job-number text. Other formats need
            ' non-blank text, and the warning shown depends on the payroll family.
            If _comodMain.UsingXero(IsCloudSession) Then

                If GetTrackingCategoriesBox(Me).SelectedIndex = -1 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResourceString(399502), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

            ElseIf GetJobNumberBox(Me).Text.Trim = "" Then

                If _payrollFormat = enmPayrollFormat.ATTACHE OrElse _payrollFormat = enmPayrollFormat.ATTACHE_BI Then

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResourceString(399620), MsgBoxStyle.OkOnly, Nothing)

                ElseIf _payrollFormat = enmPayrollFormat.QUICKBOOKS OrElse _payrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse _payrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse _payrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupResourceString(399758), MsgBoxStyle.OkOnly, Nothing)

                Else

                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(399878), MsgBoxStyle.OkOnly, Nothing)

                End If

                ' Leaves after whichever warning was shown, so no results are set.
                Exit Sub

            End If

            ' The Xero branch also reaches this line; for XERO_API and XERO_WEB_AUTH_ONCE the
            ' Select Case below then replaces this value with the chosen tracking category.
            retJobNumber = txtJobNumber.Text.Trim

        End If

        Select Case _payrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.RECKON, enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES, enmPayrollFormat.ADP_PAYFORCE, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.PAYS_ONLINE, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.DATAPAY, enmPayrollFormat.E_PAYDAY_CSV, enmPayrollFormat.EMPLOYMENT_INNOVATIONS, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.SYMPAC, enmPayrollFormat.PAYTEK, enmPayrollFormat.FLAREHR, enmPayrollFormat.SAPPHIRE_ONE, enmPayrollFormat.SMOOTHPAY, enmPayrollFormat.ASCENDER, enmPayrollFormat.INFINET_CLOUD, enmPayrollFormat.PAY_PACK, enmPayrollFormat.MICROPAY_DRALATOR, enmPayrollFormat.MYOB_ADVANCED_CSV, enmPayrollFormat.E_PAYROLL_CSV, enmPayrollFormat.CLOCK_ON, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.NORVOTOR, enmPayrollFormat.PAY_SAUCE_CSV, enmPayrollFormat.IPAYROLL, enmPayrollFormat.SAASU
                retFileName = Me.txtLocation.Text
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                If _payrollFormat <> enmPayrollFormat.XERO_WEB_AUTH_ONCE Then
                    retFileName = GetLocationBox(Me).Text
                Else
                    ' For example, if the button still shows xeroAuthCaption, retFileName becomes
                    ' DefaultFileName; any other caption gives "".
                    retFileName = If(GetXeroAuthButton(Me).Text = xeroAuthCaption, DefaultFileName, "")
                End If

                If chkJobNumber(False) Then
                    If cbTrackingCats.SelectedIndex <> -1 Then
                        retJobNumber = cbTrackingCats.Text
                    End If
                End If
            Case enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                If UseCloudFile Then
                    ' Late-bound read of a property on the selected cloud item, with the property
                    ' name taken from a resource string; the other branch reads a different named
                    ' property.
                    retFileName = CallByName(cboCloudFile.SelectedItem, LookupResourceString(243396), CallType.Get).ToString
                Else
                    retFileName = CStr(CallByName(GetCloudFileCombo(Me).SelectedItem, LookupResourceString(29224), CallType.Get))
                End If
            Case enmPayrollFormat.PRECEDA
                retFileName = GetLocationBox(Me).Text
                retJobNumber = GetTaldetecCompanyNoBox(Me).Text
            Case enmPayrollFormat.KEYPAY, enmPayrollFormat.RECKON_ONE, enmPayrollFormat.KEYPAY_TIMES
                retFileName = CStr(GetCloudFileCombo(Me).SelectedItem)
            Case enmPayrollFormat.HR3
                retFileName = Me.txtLocation.Text
                retJobNumber = GetTaldetecCompanyNoBox(Me).Text
            Case enmPayrollFormat.COMPANION_SOFTWARE
                retJobNumber = GetJobNumberBox(Me).Text
            Case enmPayrollFormat.MYOB_ADVANCED_API
                retFileName = GetLocationBox(Me).Text
                retCompanyURL = GetCompanyUrlBox(Me).Text
                retAuthID = GetAuthStoreIdBox(Me).Text
                retAuthSecret = GetAuthSecretBox(Me).Text
            Case enmPayrollFormat.VIEWPOINT
                retCompanyURL = GetCompanyUrlBox(Me).Text
                retAuthID = GetAuthStoreIdBox(Me).Text
                retAuthSecret = GetAuthSecretBox(Me).Text
            ' Any format not listed above takes the company file label's text as its file name.
            Case Else
                retFileName = GetCoFileLabel(Me).Text
        End Select

        ' This block and the ROCKFAST one below must stay after the Select Case, because they
        ' overwrite what it set. For Taldetec cross-charging the company number becomes
        ' retFileName and the location becomes retJobNumber.
        If _payrollFormat = enmPayrollFormat.TALDETEC_CROSS_CHARGING Then

            retFileName = GetTaldetecCompanyNoBox(Me).Text.Trim

            retJobNumber = GetLocationBox(Me).Text.Trim

        End If

        If _payrollFormat = enmPayrollFormat.ROCKFAST Then

            retFileName = GetCoFileLabel(Me).Text

            retJobNumber = Me.txtTaldetecCoNo.Text

        End If

        ' Formats that never set retJobNumber could leave it Nothing; this makes callers always
        ' get a string.
        If retJobNumber Is Nothing Then

            retJobNumber = ""

        End If

        ' The Close button path never reaches this line, so retCancelled is only set to False when
        ' OK succeeds.
        retCancelled = False

        Me.Close()

    End Sub

#End Region

End Class
End Namespace
