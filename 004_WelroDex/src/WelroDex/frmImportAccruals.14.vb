' Reads accrual balances from the payroll system over ODBC and fills the converted-data grid with
' one row for each employee and mapped entitlement, showing the current local balance beside the
' imported hours. It first gathers credentials, the registry data path and the company file, then
' builds a connection string from them; any of these steps can end the import early. It then runs
' four queries in order. These fill lists of employees and entitlements and sum balance and
' history hours into an EmpAccrual collection. The grid is built from those in-memory lists only
' after the connection is closed.
Imports System.Data.Odbc
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    Private Sub ImportMYOBGetAccrualBalances()

        Dim sAuth As String
        Dim oFrmPC As frmPromptCred

        Dim sPwd As String
        Dim sRegKey As String
        Dim sDataPath As String
        Dim sCompanyFile As String
        Dim sConnType As String
        Dim sConnString As String

        Dim Accruals As EmpAccrual
        Dim oRetStaff As clStaff.Entry
        Dim ImpEmployees As List(Of EmpAccrual.EmployeeList)
        Dim ImpAccruals As List(Of EmpAccrual.AccrualList)
        Dim iSiteIndex As Integer
        Dim iStaffIndex As Integer
        Dim iEntitlementID As Integer
        Dim iAccrualIndex As Integer
        Dim iHistoryIndex As Integer
        Dim iEmp As Integer
        Dim iAcc As Integer
        Dim PYaccrualYear As Integer
        Dim CheckDate As DateTime
        Dim sTempAccrualName As String
        Dim rs As OdbcDataReader
        Dim oTemp() As Object
        Dim oTempdata() As Object
        Dim oBalance() As Object
        Dim oHistory() As Object

        With _globalSettings.MYOB
            sAuth = GetUserIdForPayrollSystem(_globalSettings.MYOB)
            sPwd = GetPayrollPassword(_globalSettings.MYOB)
            ' When prompting is on, the dialog's answers replace the stored user ID and password,
            ' and cancelling abandons the import before anything is read.
            If .PromptCred Then
                oFrmPC = New frmPromptCred(_garviDexSettings.PayrollFormat)
                oFrmPC.ShowDialog(Me)
                If oFrmPC.retCancelled Then
                    Exit Sub
                End If
                sAuth = oFrmPC.retUserID
                sPwd = oFrmPC.retPassword
            End If

            sRegKey = GetResourceString(149184)
            ' The premier and enterprise editions read the data path from a different registry
            ' key.
            If .UsePremier OrElse .UseEnterprise Then
                sRegKey = GetResourceString(149346)
            End If
            sDataPath = CStr(My.Computer.Registry.GetValue(sRegKey, "", ""))
            ' Without a data path there is nothing to connect to, so the user is shown the key
            ' that was read and the import stops.
            If sDataPath = "" Then
                modMessageBox.Show(Me, GetResourceString(149510) & sRegKey & StringTable.StringTable.GetMessageText(34868))
                Exit Sub
            End If

            sCompanyFile = ""
            ' ResolveCompanyFile fills sCompanyFile by reference for the current site, and a false
            ' return ends the import.
            If Not ResolveCompanyFile(Me, msSiteName, sCompanyFile) Then
                Exit Sub
            End If

            ' A blank driver setting falls back to a default driver name.
            sConnString = CStr(GetResourceString(149576) & IIf(.Driver = "", StringTable.StringTable.GetMessageText(149596), .Driver) & StringTable.StringTable.GetMessageText(149618))
            sConnString = sConnString & GetResourceString(149644) & sAuth
            ' The password segment is added only when a password is present, so an empty password
            ' leaves that part out of the string entirely.
            If sPwd <> "" Then
                sConnString = sConnString & GetResourceString(149658) & sPwd
            End If
            sConnString &= GetResourceString(149672)
            sConnString = sConnString & StringTable.StringTable.GetMessageText(149942) & sCompanyFile
            sConnString = sConnString & GetResourceString(149966) & sDataPath
            ' The connection type has a default value, which is replaced by GetPremierConnectType
            ' for the premier and enterprise editions.
            sConnType = GetResourceString(150000)
            If .UsePremier OrElse .UseEnterprise Then
                sConnType = GetPremierConnectType(_globalSettings.MYOB)
            End If
            sConnString = sConnString & GetResourceString(150014) & sConnType & StringTable.StringTable.GetMessageText(155120)

            ImpEmployees = New List(Of EmpAccrual.EmployeeList)
            ImpAccruals = New List(Of EmpAccrual.AccrualList)
            Accruals = New EmpAccrual
            GetGroupAtDate(_comodFiles.Groups, Now)

            ' The Using block disposes the connection after the four queries; everything after it
            ' works only on the lists and the EmpAccrual collection.
            Using OdbcConn As New OdbcConnection(sConnString)
                Dim oCmd As New OdbcCommand
                Try
                    OdbcConn.Open()
                    oCmd.Connection = OdbcConn

                    ' collect all system employees
                    oCmd.CommandText = GetResourceString(336004)
                    rs = oCmd.ExecuteReader
                    ' GetValues copies one row into an array sized to the reader's column count,
                    ' so each array is sized once per query and reused for every row.
                    ReDim oTemp(rs.FieldCount - 1)
                    While rs.Read
                        rs.GetValues(oTemp)
                        ' Rows whose fourth column equals the inactive marker text are not added
                        ' to the employee list.
                        If Not oTemp(3) = StringTable.StringTable.GetMessageText(12138) Then
                            ImpEmployees.Add(New EmpAccrual.EmployeeList(CInt(oTemp(0)), CStr(oTemp(1)), CStr(oTemp(2)), CStr(oTemp(3))))
                        End If
                    End While
                    rs.Close()

                    ' collect all accruals configured in system
                    oCmd.CommandText = GetResourceString(336142)
                    rs = oCmd.ExecuteReader
                    ReDim oTempdata(rs.FieldCount - 1)
                    While rs.Read
                        rs.GetValues(oTempdata)
                        ImpAccruals.Add(New EmpAccrual.AccrualList(CInt(oTempdata(0)), CStr(oTempdata(1))))
                    End While
                    rs.Close()

                    ' collect the current accrual balances
                    oCmd.CommandText = StringTable.StringTable.GetMessageText(336256)
                    rs = oCmd.ExecuteReader
                    ' PYaccrualYear starts at next year so that it still has a value when the
                    ' balance query returns no rows.
                    CheckDate = Now
                    CheckDate = CheckDate.AddYears(1)
                    PYaccrualYear = CheckDate.Year
                    ReDim oBalance(rs.FieldCount - 1)
                    While rs.Read
                        rs.GetValues(oBalance)
                        ' Each row overwrites the year, so after the loop it is one more than the
                        ' year column of the last balance row read. If that column holds N, only
                        ' history rows for year N+1 are added below.
                        PYaccrualYear = CInt(oBalance(3) + 1)
                        ' Zero balances create no entry, so a pair with no hours from either query
                        ' later gets no grid row.
                        If Not oBalance(2) = 0.0 Then
                            iAccrualIndex = Accruals.FindOrCreate(CInt(oBalance(0)), CInt(oBalance(1)))
                            ' The index returned for this employee and entitlement pair is used to
                            ' add the hours. Rows for the same pair therefore accumulate: for
                            ' example, 10.5 here and 2.25 from history give 12.75.
                            Accruals.EmpAccruals(iAccrualIndex).AccrualHours += oBalance(2)
                        End If
                    End While
                    rs.Close()

                    ' add the accrual history of the matching year
                    oCmd.CommandText = GetResourceString(336566)
                    rs = oCmd.ExecuteReader
                    ReDim oHistory(rs.FieldCount - 1)
                    While rs.Read
                        rs.GetValues(oHistory)
                        If Not oHistory(5) = 0.0 Then
                            ' History hours count only when they are non-zero and their year
                            ' matches the one derived above. They are added onto the same entries
                            ' as the balances.
                            If oHistory(4) = PYaccrualYear Then
                                iHistoryIndex = Accruals.FindOrCreate(CInt(oHistory(1)), CInt(oHistory(2)))
                                Accruals.EmpAccruals(iHistoryIndex).AccrualHours += oHistory(5)
                            End If
                        End If
                    End While
                    rs.Close()
                Catch ex As Exception
                    ' Any failure while opening or querying shows the processed error and stops
                    ' before the grid is touched, so its rows stay as they were.
                    ShowMessageBox(Me, ProcessMyobError(ex))
                    Exit Sub
                End Try
            End Using

            ClearRowAddInfo(Me.UctGridConvertedData.usrRows)
            ' Progress counts employees, not grid rows, and advances once per employee, including
            ' employees that produce no rows.
            SetProgressRange(ImpEmployees.Count)
            For iEmp = 0 To ImpEmployees.Count - 1
                If ImpEmployees(iEmp).IsInactive <> StringTable.StringTable.GetMessageText(12138) Then
                    ' Each employee is paired with every configured entitlement. A pair produces a
                    ' row only when the staff member, site, imported entry and mapping all
                    ' resolve.
                    For iAcc = 0 To ImpAccruals.Count - 1
                        oRetStaff = New clStaff.Entry
                        oRetStaff.Surname = ImpEmployees(iEmp).LastName
                        oRetStaff.FirstName = ImpEmployees(iEmp).FirstName
                        ' The employee is matched to local staff by full name within the current
                        ' site, and a failed match skips this entitlement.
                        iStaffIndex = _staffList.IndexOfName(oRetStaff.FullName(False, False, False, False), False, False, msSiteName)
                        If iStaffIndex = -1 Then Continue For

                        iSiteIndex = GetSiteIndex(_garviDexSettings.Sites, msSiteName)
                        ' An empty site name always uses the first site, overriding whatever
                        ' GetSiteIndex returned.
                        If msSiteName = "" Then
                            iSiteIndex = 0
                        End If
                        If iSiteIndex = -1 Then Continue For

                        ' The payroll entitlement name is mapped to a local accrual name using the
                        ' site's pay group settings and the staff member's pay group. An empty
                        ' result means no mapping, and that pair is skipped below.
                        sTempAccrualName = _comodDBMappings.GetDBAccrualMappingForEmployeePayGroup(
                                _globalSettings.MYOB.AccrualMappings,
                                ImpAccruals(iAcc).EntitlementName,
                                _garviDexSettings.Sites(iSiteIndex).PayGroupBatch,
                                msSiteName,
                                _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite,
                                _comodFiles.Groups,
                                _staffList(iStaffIndex).PayGroup)

                        ' Pairs that received no non-zero balance or history hours have no entry
                        ' and are skipped.
                        iEntitlementID = Accruals.IndexOf(ImpAccruals(iAcc).EntitlementID, ImpEmployees(iEmp).EmployeeID)
                        If iEntitlementID = -1 Then Continue For

                        If sTempAccrualName = "" Then Continue For

                        ' Each row shows the local balance from GetAccrualHours beside the
                        ' imported hours rounded to three decimals, so 12.34567 becomes 12.346.
                        Me.UctGridConvertedData.usrRows.Add( _
                            Nothing, _
                            True, _
                            ImpEmployees(iEmp).LastName, _
                            ImpEmployees(iEmp).FirstName, _
                            sTempAccrualName, _
                            GetAccrualHours(_staffList, _siteAccrualBalances, sTempAccrualName, iStaffIndex), _
                            Math.Round(Accruals.EmpAccruals(iEntitlementID).AccrualHours, 3))
                    Next
                End If
                SetProgressValue(iEmp + 1)
            Next
            ' Progress is reset only after every employee has been processed.
            ResetProgress()
        End With

    End Sub

End Class
End Namespace
