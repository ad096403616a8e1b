' Implements the payroll exporter interface for Reckon Hosted, which exchanges QBXML.
' Write_Timesheet turns each timesheet entry into a day index within the pay period. It then looks
' up ListIDs by exact name in query responses cached on the class (_payrollWageResponse,
' _classQueryXml, _customerQueryXml, _itemServiceResponse) and appends a row to the employee's
' entry in _employeeLines. Those caches and _periodEndDate/_isWeekly must be filled before
' Write_Timesheet is called. The two reading methods fetch payroll data through ReckonApiBridge
' and share ParseActiveWageItems to turn the QBXML reply into names of active wage items, while
' the remaining members report fixed captions and capabilities to the exporter.
Imports Renci.SshNet
Imports Renci.SshNet.Sftp

Imports System.Web
Imports System.Web.Script.Serialization
Imports System.ServiceModel
Imports System.Runtime.Serialization.Formatters
Imports WelroDex
Imports Payroll.Integration


Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Returns False only when the employee's job code is missing from the service item list, with
    ''' outError set. An unmatched pay category, class or customer does not fail; it leaves an empty
    ''' ListID in the added row.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As enmPayrollFormat,
                                    ByVal Mappings As clGlobalSettings.MyobSettings,
                                    ByVal StaffEnt As ObsaTo.Core.StaffListItem,
                                    ByVal payDetUse As ObsaTo.Core.PayDetails,
                                    ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single,
                                    ByVal EmpRecID As String, ByVal PayrollCategory As String,
                                    ByVal timesheetDate As Date, ByVal Hours As Single,
                                    ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String,
                                    ByVal Department As String, ByVal Allowance As String,
                                    ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Dim ret As Boolean = False
        ' Resolves the employee's slot in _employeeLines, keyed by EmpRecID. The supplier flag is
        ' passed only when suppliers are enabled in the mappings and the staff member is a
        ' supplier.
        Dim indexEmp As Integer = FindOrCreate(EmpRecID, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False), Mappings.EnableSuppliers AndAlso StaffEnt.IsSupplier)
        Dim dblQty As Integer

        Dim dtFrom As Date
        ' The period starts six days before its end for weekly pay and thirteen days before
        ' otherwise, so it spans seven or fourteen days inclusive.
        If Me._isWeekly Then
            dtFrom = Me._periodEndDate.AddDays(-6)
        Else
            dtFrom = Me._periodEndDate.AddDays(-13)
        End If

        ' Round-tripping through ToShortDateString drops the time of day, so the subtraction
        ' counts whole calendar days. Example: a weekly period ending on the 14th starts on the
        ' 8th, and an entry on the 10th gives index 2; indices run 0 to 6, or 0 to 13 for
        ' fortnightly pay.
        Dim dtFromDay As Date = CDate(dtFrom.ToShortDateString)
        dblQty = (CDate(timesheetDate.ToShortDateString) - dtFromDay).Days

        'Determine pay item ID (pay category)
        Dim sPayrollItem As String = ""
        ' Takes the ListID of the first wage item whose Name equals PayrollCategory exactly; with
        ' no match it stays empty.
        If Not Me._payrollWageResponse.QBXMLMsgsRs Is Nothing AndAlso Not Me._payrollWageResponse.QBXMLMsgsRs.PayrollItemWageQueryRs Is Nothing Then
            For I = 0 To Me._payrollWageResponse.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet.Count - 1
                If Me._payrollWageResponse.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet(I).Name = PayrollCategory Then
                    sPayrollItem = Me._payrollWageResponse.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet(I).ListID
                    Exit For
                End If
            Next
        End If

        Dim sJob1 As String = Job1
        Dim sJob2 As String = Job2
        ' An empty primary job falls back to the mapping's default job code, which then drives
        ' both the class and customer lookups below.
        If sJob1 = "" Then sJob1 = Mappings.DefaultJobCode

        'Make sure the department/area/class actually exists in the Payroll Data
        Dim sDepartmentID_Class As String = ""
        Dim sDepartmentID As String = ""
        ' When mapping by both department and role, the class list is matched against Job1 and the
        ' customer list against Job2. With only one of the two, PromptCred picks a single list:
        ' the class list when off, the customer list when on, each matched against Job1.
        If Mappings.ByDepartment OrElse Mappings.ByRole Then
            If Not Me._classQueryXml.QBXMLMsgsRs Is Nothing AndAlso (Not Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole)) AndAlso Not Me._classQueryXml.QBXMLMsgsRs.ClassQueryRs Is Nothing Then
                For I = 0 To Me._classQueryXml.QBXMLMsgsRs.ClassQueryRs.ClassRet.Count - 1
                    If Me._classQueryXml.QBXMLMsgsRs.ClassQueryRs.ClassRet(I).FullName = sJob1 Then
                        sDepartmentID_Class = Me._classQueryXml.QBXMLMsgsRs.ClassQueryRs.ClassRet(I).ListID
                        Exit For
                    End If
                Next
            End If

            If Not Me._customerQueryXml.QBXMLMsgsRs Is Nothing AndAlso (Mappings.PromptCred OrElse (Mappings.ByDepartment AndAlso Mappings.ByRole)) AndAlso Not Me._customerQueryXml.QBXMLMsgsRs.CustomerQueryRs Is Nothing Then
                For I = 0 To Me._customerQueryXml.QBXMLMsgsRs.CustomerQueryRs.CustomerRet.Count - 1
                    ' The same name chosen here is passed to AddMap alongside sDepartmentID, so
                    ' the name and ID stay paired.
                    If Me._customerQueryXml.QBXMLMsgsRs.CustomerQueryRs.CustomerRet(I).FullName = If(Mappings.ByDepartment AndAlso Mappings.ByRole, sJob2, sJob1) Then
                        sDepartmentID = Me._customerQueryXml.QBXMLMsgsRs.CustomerQueryRs.CustomerRet(I).ListID
                        Exit For
                    End If
                Next
            End If
        End If

        Dim sJobCodeID As String = ""
        Dim sJobCode As String
        If StaffEnt.EmpJob.Set Then
            sJobCode = StaffEnt.EmpJob.Value
        Else
            sJobCode = ""
        End If

        'Ensure job code and/or timesheet column actually exists in the Payroll Data
        If Mappings.EmpJobCost AndAlso StaffEnt.EmpJob.Set Then
            If Not Me._itemServiceResponse.QBXMLMsgsRs Is Nothing AndAlso Not Me._itemServiceResponse.QBXMLMsgsRs.ItemServiceQueryRs Is Nothing Then
                For I = 0 To Me._itemServiceResponse.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet.Count - 1
                    If Me._itemServiceResponse.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet(I).FullName = sJobCode Then
                        sJobCodeID = Me._itemServiceResponse.QBXMLMsgsRs.ItemServiceQueryRs.ItemServiceRet(I).ListID
                        Exit For
                    End If
                Next
            End If

            ' Returning here means this employee's hours are not added to _employeeLines, so the
            ' message tells the user to add the code in payroll and export again from the start.
            If sJobCode <> "" AndAlso sJobCodeID = "" Then
                outError = "Timesheet column code '" & sJobCode & "' is not defined in the target Payroll system, at this time.  Please manually add this code to Payroll.  Employee '" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & _
                        "' has not had their time uploaded, yet, which means you need to start this process again, from the beginning, manually adding the code and then re-exporting the timesheet data once all staff and pay categories are confirmed."
                Return False
            End If
        End If

        ' Appends one row: day index, wage item ID and name, class ID and name, customer ID and
        ' name, hours, and job code ID and name. Rate, Multiplier, FixedRate, Department,
        ' Allowance and ReallocatedFrom do not reach the row.
        _employeeLines(indexEmp).AddMap(dblQty, sPayrollItem,
                                        PayrollCategory,
                                        sDepartmentID_Class, sJob1,
                                        sDepartmentID, If(Mappings.ByDepartment AndAlso Mappings.ByRole, sJob2, sJob1), Hours, sJobCodeID, sJobCode)

        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Prefixes the exception message with a fixed marker for display through outError.
    ''' </summary>
    Private Function DescribeException(ByVal ex As Exception) As String
        Return "ERROR OPERATION.  " & ex.Message
    End Function

    ''' <summary>
    ''' Keeps only wage items whose type mentions quantity (WageCatOnly True). Because the list is
    ''' created before the Try, any bridge or parse failure returns False with outError set and an
    ''' empty outSalaryItems.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Dim ret As Boolean = False
        outSalaryItems = New List(Of String)

        Try
            Dim sPayrollData As String = ""

            'Get employee pay category/salary data
            If Not ReckonApiBridge.SendPayrollRequest(_parentForm, PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.XeroGetData, "DB=Reckon_Hosted"), sPayrollData, outError, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                Return False
            End If

            outSalaryItems = ParseActiveWageItems(sPayrollData, True)
        Catch ex As Exception
            outError = DescribeException(ex)
            Return False
        End Try
        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' This target needs no closing step after the timesheet rows are written.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Mapping departments to codes is not offered, so the caption is empty.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function

    'Get the list of timesheet column codes
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings,
                                   ByVal UserID As String, ByVal Password As String, ByVal SiteName As String,
                                   ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Dim sCompanyPath As String = ""
        ' A SiteName equal to that resource text is replaced by the logged-in session user name
        ' before the company is resolved.
        If SiteName = StringTable.StringTable.GetMessageText(25274) Then
            SiteName = Cloud.Session.modSession.Username
        End If

        Dim advSettings As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing
        ' Company resolution may interact through Form. On failure outPayCats is left as the
        ' caller passed it, because it is only created afterwards.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, sCompanyPath, "", False, False, advSettings) Then Return False

        outPayCats = New List(Of Xero.modXero.clsPayCat)
        ' The mappings are saved against the resolved company path before any payroll data is
        ' requested.
        SaveMappings(sCompanyPath, Mappings)

        Dim sPayrollData As String = ""
        Try
            Dim ErrMsg As String = ""
            If Not ReckonApiBridge.SendPayrollRequest(Form, PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.XeroGetData, "DB=Reckon_Hosted"), sPayrollData, ErrMsg, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                ShowMessage(_parentForm, ErrMsg, GetResourceString(164134))
                Return False
            End If
        Catch ex As Exception
            ' Reports the caught error through the VB Err object's description.
            ShowMessage(Form, Err.Description, GetResourceString(164134))
            Return False
        End Try

        ' Unlike Read_Salary_Wage_Items, this lists every active wage item, not just
        ' quantity-based ones. Each name becomes a pay category with empty secondary fields and is
        ' then sorted with the class's own comparer.
        Dim ItemItems As List(Of String) = ParseActiveWageItems(sPayrollData, False)

        For x = 0 To ItemItems.Count - 1
            outPayCats.Add(New Xero.modXero.clsPayCat(ItemItems(x), "", ""))
        Next

        'sort the paycat list
        outPayCats.Sort(AddressOf Xero.modXero.clsPayCat.ComparePayCats)

        Return True
    End Function

    ''' <summary>
    ''' Returns the names of active wage items from a QBXML reply. Empty input, a missing response
    ''' section or a negative status code each yield an empty list.
    ''' </summary>
    Private Function ParseActiveWageItems(ByVal b As String, ByVal WageCatOnly As Boolean) As List(Of String)
        'Define the pay categories only
        Dim ret As New List(Of String)

        If Not b = "" Then
            Dim QB As QBXML = GenericXmlSerializer.DeserializeObject(Of QBXML)(b)
            If Not QB.QBXMLMsgsRs Is Nothing AndAlso Not QB.QBXMLMsgsRs.PayrollItemWageQueryRs Is Nothing AndAlso QB.QBXMLMsgsRs.PayrollItemWageQueryRs.StatusCode >= 0 Then
                If Not QB.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet Is Nothing Then
                    For x = 0 To QB.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet.Count - 1
                        With QB.QBXMLMsgsRs.PayrollItemWageQueryRs.PayrollItemWageRet(x)
                            If .IsActive Then
                                ' With WageCatOnly, only items whose WageType contains "Qty" are
                                ' kept; the match is case-sensitive. Without it, every active item
                                ' is kept.
                                If Not WageCatOnly OrElse .WageType.Contains("Qty") Then
                                    ret.Add(.Name)
                                End If
                            End If
                        End With
                    Next
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reports the column caption "Allowance" with plural "Job Codes". Column codes can be mapped
    ''' per staff member and are chosen from a list rather than typed as free text.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Job Codes"
        Return "Allowance"
    End Function

End Class
End Namespace
