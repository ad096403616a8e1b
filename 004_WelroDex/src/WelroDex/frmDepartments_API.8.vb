' Manages the department list of a payroll settings form. PopulateColumnsForFormat adds the one
' payroll column that matches the chosen payroll format. RefreshDeptDetails keeps the buttons and
' the picture box in step with the selected department. The tracking category helpers read names
' from mTrackCats and mParallelTrackCats. OnFormLoad settles the roster-by-department check, the
' main grid and the site-level sales flag when the form opens.
Imports WelroDex.Xero

Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds at most one column to lvwDepartments and returns True when it did. Formats with no
    ''' case, such as an unlisted format, get no column and return False, so callers can tell
    ''' whether a payroll column exists.
    ''' </summary>
    Private Function PopulateColumnsForFormat(ByVal IntX As enmPayrollFormat) As Boolean
        Select Case IntX
            Case enmPayrollFormat.WAGEEASY
                lvwDepartments.Columns.Add(gsColFriendlyName)
                Return True
            Case enmPayrollFormat.WAGELINK, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                lvwDepartments.Columns.Add(gsColDeptCode)
                Return True
            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.MICROPAY_DRALATOR
                lvwDepartments.Columns.Add(gsColFriendlyName)
                Return True
            Case enmPayrollFormat.ADP, enmPayrollFormat.ADP_PAYFORCE
                lvwDepartments.Columns.Add(gsColDeptCode)
                Return True
            ' Both Xero formats show a payroll tax column rather than a name or code column.
            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                lvwDepartments.Columns.Add(gsColPayrollTax)
                Return True
            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_TEXT_FILE, enmPayrollFormat.MYOB_EXO, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                lvwDepartments.Columns.Add(gsExportToMYOB)
                Return True
            Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                ' Some captions come from resources or the string table instead of the constants
                ' at the end of the class.
                lvwDepartments.Columns.Add(CStr(ResolveResourceObject(326700)))
                Return True
            Case enmPayrollFormat.PAY_FOCUS
                lvwDepartments.Columns.Add(gsColFriendlyName)
                Return True
            Case enmPayrollFormat.E_PAYDAY_CSV
                lvwDepartments.Columns.Add(gsColDeptCode)
                Return True
            Case enmPayrollFormat.E_PAYROLL_CSV
                lvwDepartments.Columns.Add(CStr(ResolveResourceObject(330094)))
                Return True
            Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                lvwDepartments.Columns.Add(StringTable.StringTable.GetMessageText(330138))
                Return True
            Case enmPayrollFormat.VIEWPOINT
                lvwDepartments.Columns.Add(CStr(ResolveResourceObject(173520)))
                Return True
            Case enmPayrollFormat.PRECEDA
                lvwDepartments.Columns.Add(gsColDeptCode)
                Return True
            Case enmPayrollFormat.SYBIZ
                lvwDepartments.Columns.Add(gsColFriendlyName)
                Return True
            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_IIF_FILE, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                ' QuickBooks and Reckon formats get the column only when payroll is not
                ' centralised or this location is the bureau. Otherwise the case ends without
                ' returning and the function returns False.
                If Not GarviDex.CentralisedPayrollBureau OrElse GarviDex.ThisLocationIsPayrollBureau Then
                    lvwDepartments.Columns.Add(gsColFriendlyName)
                    Return True
                End If
            Case enmPayrollFormat.MICROSOFT_NAV
                lvwDepartments.Columns.Add(gsColAccountCode)
                Return True
        End Select
        Return False
    End Function

    Protected Overridable Sub SizeDepartmentColumns()
    End Sub
    ''' <summary>
    ''' Returns the category names in the same order as mTrackCats, so an index in this list matches
    ''' an index there.
    ''' </summary>
    Private Function GetTrackCatNames() As List(Of String)
        Dim lstTc As New List(Of String)
        For i As Integer = 0 To mTrackCats.Count - 1
            lstTc.Add(mTrackCats(i).Name)
        Next
        Return lstTc
    End Function
    ''' <summary>
    ''' Linear search by ID that returns the first match's name. An unknown ID gives an empty
    ''' string, not Nothing.
    ''' </summary>
    Private Function FindTrackCatName(ByVal iID As String) As String
        Dim sCurrentTrackingCatName As String
        For i As Integer = 0 To mTrackCats.Count - 1
            If mTrackCats(i).ID = iID Then
                sCurrentTrackingCatName = mTrackCats(i).Name
                Return sCurrentTrackingCatName
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Parallel to GetTrackCatNames but reads mParallelTrackCats.
    ''' </summary>
    Private Function GetParallelTrackCatNames() As List(Of String)
        Dim lstPt As New List(Of String)
        For i As Integer = 0 To mParallelTrackCats.Count - 1
            lstPt.Add(mParallelTrackCats(i).Name)
        Next
        Return lstPt
    End Function
    ''' <summary>
    ''' Same lookup as FindTrackCatName over mParallelTrackCats, with an empty string when no ID
    ''' matches.
    ''' </summary>
    Private Function FindParallelTrackCatName(ByVal iID As String) As String
        Dim sCurrentParallelTrackingCatName As String
        For i As Integer = 0 To mParallelTrackCats.Count - 1
            If mParallelTrackCats(i).ID = iID Then
                sCurrentParallelTrackingCatName = mParallelTrackCats(i).Name
                Return sCurrentParallelTrackingCatName
            End If
        Next
        Return ""
    End Function
#Region " lvwDepartments Column Manipulations and Utilities "

    Private Sub RefreshDeptDetails(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sBase64 As String
        Dim bm As Bitmap
        Dim iIndex As Integer
        Dim utilx As New Utils

        ' Every per-department action depends on having a selection, so all six buttons share the
        ' same condition.
        CType(GetDepartmentDeleteButton(Me), Control).Enabled = lvwDepartments.SelectedItems.Count > 0
        CType(GetDepartmentEditButton(Me), Control).Enabled = lvwDepartments.SelectedItems.Count > 0
        CType(GetMoveDeptUpButton(Me), Control).Enabled = lvwDepartments.SelectedItems.Count > 0
        btnMoveDeptDown.Enabled = lvwDepartments.SelectedItems.Count > 0
        CType(GetAddImageButton(Me), Control).Enabled = lvwDepartments.SelectedItems.Count > 0
        btnRemoveImage.Enabled = lvwDepartments.SelectedItems.Count > 0

        If lvwDepartments.SelectedItems.Count > 0 Then
            ' Departments are matched to list rows by the row text. A row whose text is not in
            ' Depts gives -1, which leaves sBase64 empty and clears the picture below.
            iIndex = Depts.IndexOf(lvwDepartments.SelectedItems(0).Text)
            sBase64 = ""
            If iIndex <> -1 Then
                sBase64 = Depts.Items(iIndex).Image64bit
            End If
        Else
            ' With nothing selected the method leaves early, so the picture box keeps whatever
            ' image it last showed.
            Exit Sub
        End If


        If sBase64 = "" Then
            pbDept.Image = Nothing
            Exit Sub
        Else
            ' Turns the stored Base64 text back into a Bitmap through Utils. The second argument
            ' is a resource string.
            bm = utilx.ObjectToFromB64(sBase64, CStr(ResolveResourceObject(23586)))
            pbDept.Image = DirectCast(bm, Image)

        End If
    End Sub
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' While a capture is in progress, loading changes no settings.
        If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' Under central control the check mirrors Depts.Use and the user is told that this setting
        ' belongs to central payroll. Otherwise the check decides whether the main grid is
        ' enabled.
        If Depts.CentralControl Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sorry, but indicating if companies set rates by department or not is a central payroll function.", MsgBoxStyle.OkOnly, Nothing)
            CType(GetRosterByDeptCheck(Me), uctGroupCheck)(False) = Depts.Use
        Else
            CType(GetMainGrid(Me), Control).Enabled = CType(GetRosterByDeptCheck(Me), uctGroupCheck)(False)
        End If

        ' Site-level sales by department is turned off whenever the roster-by-department check
        ' ends up cleared, including when central control copied a False Depts.Use into it.
        If Not CType(GetRosterByDeptCheck(Me), uctGroupCheck)(False) Then
            SiteSettings.SiteLevelSalesByDepartment = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The captions of the payroll columns of the department list; which one is shown depends
    ''' on the payroll format.
    ''' </summary>
    Private Const gsColFriendlyName As String = "Friendly Name"
    Private Const gsColDeptCode As String = "Department Code"
    Private Const gsColPayrollTax As String = "Payroll Tax"
    Private Const gsExportToMYOB As String = "Export to MYOB"
    ''' <summary>
    ''' Only the Microsoft NAV format uses this caption.
    ''' </summary>
    Private Const gsColAccountCode As String = "Account Code"
End Class
End Namespace
