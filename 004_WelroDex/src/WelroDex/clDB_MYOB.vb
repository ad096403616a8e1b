' Connects to a payroll company file over ODBC and implements the exporter's IAppInfo contract
' against it. It reads staff, the base hourly category name, jobs and a week or fortnight of time
' records, and it inserts timesheet and staff rows. Start_Next_Store opens the connection and
' command held in cn and cm, which the Read_, Write_ and transaction methods then reuse, so it
' must run first. Begin_Transaction attaches a transaction to that command so later writes join it
' until Commit_Transaction or Rollback_Transaction_And_Finish_Current_Store, and
' Finish_Current_Store closes the connection. The two Refresh methods open and dispose their own
' short-lived connections, and failures on the shared connection are turned into user text by
' ProcessError.
Option Explicit On

Imports System.Data.Odbc
Imports ObsaTo.Core
Imports WelroDex.Xero.modXero
Imports WelroDex.clGlobalSettings.MyobSettings
Imports WelroDex.MessageBox

Namespace WelroDex
''' <summary>
''' Most methods report failure by returning False with a message in outError rather than throwing,
''' so callers must check the Boolean result; the Refresh methods show the message on a form
''' instead.
''' </summary>
Public Class clDB_MYOB
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Shared connection opened by Start_Next_Store; Nothing before that and after
    ''' Finish_Current_Store.
    ''' </summary>
    Dim cn As OdbcConnection
    ''' <summary>
    ''' One command reused by every query and insert; its CommandText is overwritten on each call,
    ''' and each method closes its reader before returning so the command can be reused.
    ''' </summary>
    Dim cm As OdbcCommand
    ''' <summary>
    ''' Transaction set by Begin_Transaction; Commit_Transaction and the rollback method use it
    ''' directly, so Begin_Transaction must have run first.
    ''' </summary>
    Dim tr As OdbcTransaction

    ''' <summary>
    ''' Starts with no connection; nothing is opened until Start_Next_Store.
    ''' </summary>
    Public Sub New()
        cn = Nothing
    End Sub

    Public ReadOnly Property App_Title As String _
            Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "BridaTo for MYOB"
        End Get
    End Property

    Public Function DirectConnect() As Boolean _
            Implements PayrollExporter.IAppInfo.DirectConnect
        Return True
    End Function

    ''' <summary>
    ''' No setup is needed before Start_Next_Store, so this reports success without looking at its
    ''' arguments.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean _
            Implements PayrollExporter.IAppInfo.Initialise
        Return True
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' Only a connection that is not already closed gets closed, and any error while closing is
        ' ignored so the store can still be finished.
        If cn IsNot Nothing AndAlso cn.State <> ConnectionState.Closed Then
            Try
                cn.Close()
            Catch
            End Try
        End If

        'Release database objects
        Try
            ' Dropping the reference means the next Start_Next_Store builds a fresh connection; cm
            ' still points at the old, closed one until then.
            cn = Nothing
        Catch
        End Try

        ' Returns True in every case, since close errors are swallowed above.
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Start_Next_Store

        Dim bc As String
        Dim M As clGlobalSettings.MyobSettings
        Dim tp As String
        Dim ConnURL As String
        Dim PremierConnectType As String

        M = Mappings
        ' The registry key depends on the edition flags: the server key when UsePremier or
        ' UseEnterprise is set, otherwise the standard key.
        tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster.exe"
        If M.UsePremier OrElse M.UseEnterprise Then
            tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster Server.exe"
        End If

        ' Default value of the key, read with an empty-string fallback; it becomes the ServerName
        ' in the connection string below.
        bc = CStr(My.Computer.Registry.GetValue(tp, "", ""))

        ' An empty value, from a missing or unset key, stops the store before any connection
        ' attempt and returns the text in outError.
        If bc = "" Then
            outError = "The " & tp & " application needs to be stopped before it is possible to continue. " &
                       "Please do so from the System Tray, and then return."
            Return False
        End If

        ' The string is built up piece by piece. For example, with no Driver setting, user ID u, a
        ' blank password and file F it becomes Driver={default
        ' driver};UID=u;Dbq=F;ServerName=<registry value>;ConnectionType=Standard; and the PWD
        ' part is left out entirely when the password is blank.
        ConnURL = CStr("Driver={" & IIf(M.Driver = "", "Pervasive ODBC Client Interface", M.Driver) & "}")
        ConnURL = ConnURL & ";UID=" & UserID
        If Password <> "" Then
            ConnURL = ConnURL & ";PWD=" & Password
        End If
        ConnURL = ConnURL & ";"
        ConnURL = ConnURL & "Dbq=" & FileName
        ConnURL = ConnURL & ";ServerName=" & bc

        ' Only the edition flags let the configured PremierConnectType replace Standard.
        PremierConnectType = "Standard"
        If M.UsePremier OrElse M.UseEnterprise Then
            PremierConnectType = M.PremierConnectType
        End If

        ConnURL = ConnURL & ";ConnectionType=" & PremierConnectType & ";"

        Try
            ' The opened connection and a command bound to it are kept in fields for the later
            ' calls; a failed open returns False with the translated message, leaving cn set but
            ' not open.
            cn = New OdbcConnection(ConnURL)
            cn.Open()

            cm = New OdbcCommand
            cm.Connection = cn
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        ' Clears only the local copy of the settings reference; Mappings itself is untouched.
        M = Nothing

        Return True
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Try
            ' Looks up the description of the category whose code is BAS; only the first returned
            ' row is used.
            cm.CommandText = "Select [Description] From [PayrollCategory] Where [Payroll_Cat] = 'BAS'"

            Dim rdr As OdbcDataReader = cm.ExecuteReader
            ' One slot, so GetValues copies just the Description column.
            Dim Items(0) As Object

            rdr.Read()
            rdr.GetValues(Items)
            rdr.Close()

            outResult = CStr(Items(0))
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        ' A new empty result is created first, so on failure the caller still gets an empty,
        ' non-null object alongside False.
        outResult = New clDBTSInfo

        Try

            ' The window runs from StartDate to StartDate plus 6 days, seven days inclusive, or to
            ' plus 13 days, fourteen days, when the fortnightly timesheet setting is on; >= and <=
            ' keep both boundary days.
            cm.CommandText =
                "Select [Employee_Record_No], [Pay_Cat], [Date], [Hours] From [TimeData] Where [Date] >= '" &
                Format(StartDate, "yyyy-M-d") &
                "' and [Date] <= '" &
                Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "yyyy-M-d") &
                "'"

            Dim rdr As OdbcDataReader
            Dim Items() As Object

            rdr = cm.ExecuteReader
            With rdr
                ' Array sized to the reader's column count, four here, so GetValues fills every
                ' selected field in order.
                ReDim Items(.FieldCount - 1)

                While .Read
                    .GetValues(Items)

                    ' Columns map by position: record number, pay category, date as text, and
                    ' hours converted to Single.
                    outResult.Add(CStr(Items(0)), CStr(Items(1)), CStr(Items(2)), CSng(Items(3)))
                End While

                .Close()
            End With

        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Turns an exception into user text by testing ex.Message in a fixed order: exact matches
    ''' first, then case-insensitive substring tests. A message containing both TIMEOUT and CAPACITY
    ''' therefore gets the timeout text, and anything unmatched is wrapped in a generic line.
    ''' </summary>
    Private Function ProcessError(ex As Exception,
                                  Optional ForNewPay As Boolean = False) As String
        Dim tp, tq As String

        tp = ""
        tq = ex.Message

        ' An empty message gets generic text rather than an empty string.
        If tq = "" Then
            tp = "An unknown error occurred."
        ElseIf tq = "Error initializing SSL Tunnel" Then
            tp = "Error initializing data link to your payroll, encryption failure."
        ElseIf tq = "Login failed." Then
            tp = "Login to your payroll failed. Please check the user name and password."
        ElseIf tq = "CLIENT_INITIATED_RENEGOTIATION" Then
            tp = "The server unexpectedly closed the session. Please contact Support."
        ElseIf ex.Message.ToUpper.Contains("10061") OrElse ex.Message.ToUpper.Contains("TIMEOUT") Then
            If ForNewPay Then
                tp = "Your managed back-end timed out trying to read your staff setup details, " &
                     "probably due to a connection problem."
            Else
                tp = "Your managed back-end timed out trying to read staff setup." &
                     vbCr & vbCr & "Please check that you can ping your back-end. "
            End If
        ElseIf ex.Message.ToUpper.Contains("CAPACITY") Then
            tp = "Currently at maximum number of concurrent instances, please try again later..."
        ElseIf ex.Message.ToUpper.Contains("MULTIPLE OPEN DATASETS") Then
            tp = "Try restarting Premier to clear the problem: " & ex.Message
        ElseIf Not TypeOf ex Is InvalidCastException AndAlso ex.Message.ToUpper.Contains("CONV") Then
            tp = "The database version needs converting prior to the license update. Please execute an update via the NLInstaller tool, " &
                    "or contact your support agent for assistance."
        Else
            ' Fallback embeds the original message between a fixed prefix and a request to contact
            ' Support.
            tp = "PREMIER ERROR: " & ex.Message & ". Please contact Support."
        End If

        Return tp
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Read_Jobs
        ' The result list is replaced before the query, so a failure still leaves an empty list.
        outResult = New List(Of String)

        Try
            ' GROUP BY yields one entry per distinct non-empty job, and ORDER BY returns them
            ' sorted.
            cm.CommandText = "Select [Job1] from [TimeData] where [Job1] <> '' group by [Job1] order by [Job1]"

            Dim rdr As OdbcDataReader
            Dim Items() As Object

            rdr = cm.ExecuteReader
            ReDim Items(rdr.FieldCount - 1)

            While rdr.Read
                rdr.GetValues(Items)

                ' Length check guards the Items(0) read.
                If Items.Length > 0 Then
                    outResult.Add(CStr(Items(0)))
                End If
            End While

            rdr.Close()
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Read_Staff_Details
        ' Only staff whose Status is Y are selected.
        outResult = New clDBEmpInfo
        Try
            cm.CommandText =
                "Select [Employee_Record_No], [Card_File], [First_Name], [Last_Name], " &
                "[Hourly_Rate_1], [Hourly_Rate_2], [Hourly_Rate_3], [Hourly_Rate_4], " &
                "[Status], [Reference]" &
                " From  [EmployeeData] where [Status] = 'Y'"

            Dim rdr As OdbcDataReader
            Dim Items() As Object

            rdr = cm.ExecuteReader
            With rdr
                ReDim Items(.FieldCount - 1)

                While rdr.Read
                    rdr.GetValues(Items)

                    ' Arguments by position: Items(0) record number, Items(3) last name, Items(2)
                    ' first name, flags from the Status column Items(8), Hourly_Rate_1 as the
                    ' rate, BaseHourlyName as the category, and whether that rate is above zero,
                    ' so a rate of 0 gives False.
                    outResult.Add(CStr(Items(0)), CStr(Items(3)), CStr(Items(2)), Items(8).Trim <> "Y",
                                  CSng(Items(4)), BaseHourlyName,
                                  CSng(Items(4)) > 0, 0,
                                  Items(8).Trim = "S",
                                  BaseHourlyName, "", False)
                End While

                .Close()
            End With
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Builds one INSERT for a single staff member, day and pay category; every text value
        ' passes through esc, and numbers and dates are formatted without depending on the
        ' machine's culture.
        Dim tp As String

        tp = "Insert Into [TimeData]"
        tp = tp & " ([Last_Name], [First_Name], [Pay_Cat], [Date], [Hours]"
        ' Job1 is added to the column list and to the values list under the same condition, which
        ' keeps the two in step; a blank job leaves the column out altogether.
        If Job1 <> "" Then
            tp &= ", [Job1]"
        End If
        tp = tp & ", [Entered], [Source], [Licensee], [Store]) Values ('" & esc(StaffEnt.Surname) & "'"
        tp = tp & ", '" & esc(StaffEnt.FirstName) & "', '" & esc(PayrollCategory) & "', '"
        ' Date written as yyyy-MM-dd with zero padding, so the fifth day of the third month ends
        ' in -03-05.
        tp = tp & Format(TimesheetDate, "yyyy-MM-dd") & "', "
        ' InvariantCulture keeps the decimal point as a dot, so 7.5 hours is written as 7.5 even
        ' where the local format would give 7,5.
        tp &= Hours.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Job1 <> "" Then
            tp = tp & ", '" & esc(Job1) & "'"
        End If
        ' Entered uses the ODBC {ts '...'} timestamp escape with the local clock. Source records
        ' this program's assembly name, and Licensee and Store come from the caller.
        tp = tp & ", {ts '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'}, '" & esc(My.Application.Info.AssemblyName) &
            "', '" & esc(RegisteredLicensee) & "', '" & esc(RegisteredStore) & "')"

        Try
            ' Runs on the shared command, so it joins the transaction if Begin_Transaction has
            ' attached one.
            cm.CommandText = tp
            cm.ExecuteNonQuery()
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Private Function esc(a As String) As String
        ' Doubles each single quote so a value can sit inside a quoted SQL literal, so it's
        ' becomes it''s.
        Return Replace(a, "'", "''")
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean _
        Implements PayrollExporter.IAppInfo.Begin_Transaction

        Try
            ' Needs the open connection from Start_Next_Store; the transaction is set on cm so
            ' every later Write_ call runs inside it.
            tr = cn.BeginTransaction
            cm.Transaction = tr
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) _
        Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        Try
            ' Any rollback error, including tr still being Nothing, is ignored so the store is
            ' still closed below.
            tr.Rollback()
        Catch
        End Try

        ' Reuses Finish_Current_Store with placeholder arguments, since that method only acts on
        ' the connection.
        Finish_Current_Store(SiteName, FullSiteName, False, Nothing, Nothing, Nothing, False, False, New clDepartments, New APIDictionaryList(Of String, Allowance), "")
    End Sub

    Public Function Commit_Transaction(ByRef outError As String) As Boolean _
        Implements PayrollExporter.IAppInfo.Commit_Transaction

        Try
            ' Commit errors are translated with ForNewPay set, which changes only the wording of
            ' the timeout message.
            tr.Commit()
        Catch ex As Exception
            outError = ProcessError(ex, True)
            Return False
        End Try

        Return True
    End Function

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Dim tp As String
        Dim Rt As String

        ' Rate is rounded to two decimals with a dot separator, so 23.456 becomes 23.46.
        Rt = Rate.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)

        tp = "Insert Into [EmployeeData]"
        tp &= " ([Employee_Record_No], [Pay_Per_Cycle]) "
        ' RecordID goes in without quotes or esc, so it is written as a number.
        tp = tp & " Values (" & EmpInf.RecordID & ", " & Rt & ")"

        Try
            cm.CommandText = tp
            cm.ExecuteNonQuery()
        Catch ex As Exception
            outError = ProcessError(ex)
            Return False
        End Try

        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean _
            Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        ' Reports success with an empty list, so callers get no salary items from this back end.
        outSalaryItems = New List(Of String)
        Return True
    End Function

    ''' <summary>
    ''' Nothing to do at the end of a run; connection cleanup happens in Finish_Current_Store.
    ''' </summary>
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) _
            Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' The output flag tells the caller that departments may be mapped to codes, labelled
    ''' Department.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String _
            Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Department"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean _
            Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Opens its own connection, separate from cn, to list the pay categories already used in time
    ''' records. The company file path comes from TryResolveMyobCompany rather than a parameter, and
    ''' problems are shown in a message box on Form instead of being returned.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean _
            Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Dim tp, bc, ConnURL As String
        Dim PremierConnectType As String
        Dim M As clGlobalSettings.MyobSettings

        tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster.exe"
        M = Mappings

        If Mappings.UsePremier OrElse Mappings.UseEnterprise Then
            tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster Server.exe"
        End If

        bc = CStr(My.Computer.Registry.GetValue(tp, "", ""))

        ' Same registry check as Start_Next_Store, but the message goes straight to the user.
        If bc = "" Then
            MessageBox.modMessageBox.Show(Form, "The " & tp & " application needs to be stopped before it is possible to continue. " &
                         "Please do so from the System Tray, and then return.")
            Return False
        End If

        Dim dbPath As String = ""
        Dim tMapping As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing
        ' Resolves the company file for SiteName into dbPath; if that fails, the method stops
        ' before any connection string is built.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, dbPath, "", False, False, tMapping) Then
            Return False
        End If

        'set base of connection string depending on enterprise or premier edition
        ConnURL = CStr("Driver={" & IIf(M.Driver = "", "Pervasive ODBC Client Interface", M.Driver) & "}")
        ConnURL = ConnURL & ";UID=" & UserID

        If Password <> "" Then
            ConnURL = ConnURL & ";PWD=" & Password
        End If

        ConnURL = ConnURL & ";"
        ConnURL = ConnURL & "Dbq=" & dbPath
        ConnURL = ConnURL & ";ServerName=" & bc

        PremierConnectType = "Standard"
        If M.UsePremier OrElse M.UseEnterprise Then
            PremierConnectType = M.PremierConnectType
        End If

        ConnURL = ConnURL & ";ConnectionType=" & PremierConnectType & ";"

        '---Database connection available from here on---

        Dim Conn As OdbcConnection
        Dim CmdA As OdbcCommand
        Dim Rdr As OdbcDataReader

        ' Creating the connection before the Try lets the Finally dispose it on every exit path,
        ' including the early Return False in the inner Catch.
        Conn = New OdbcConnection(ConnURL)

        Try
            CmdA = New OdbcCommand

            Try
                Conn.Open()

                CmdA.Connection = Conn

                With CmdA
                    .CommandText =
                        "Select [Pay_Cat] from [TimeData] where [Pay_Cat] <> '' group by [Pay_Cat] order by [Pay_Cat]"
                End With

                Dim Items() As Object
                Rdr = CmdA.ExecuteReader
                ReDim Items(Rdr.FieldCount - 1)

                outPayCats = New List(Of clsPayCat)

                While Rdr.Read
                    Rdr.GetValues(Items)

                    ' A category is added only when FindPayCat has not already seen the name, so
                    ' the list holds no duplicates even if a name repeats.
                    If FindPayCat(outPayCats, CStr(Items(0))) = -1 Then
                        outPayCats.Add(New clsPayCat(CStr(Items(0)), "", ""))
                    End If
                End While

                Rdr.Close()

            Catch ex As Exception
                ' Errors here are translated by ProcessMYOBError from another module, not by this
                ' class's ProcessError.
                MessageBox.modMessageBox.Show(Form, _comodMain.ProcessMYOBError(ex))
                Return False
            End Try
        Finally
            If Conn IsNot Nothing Then
                Conn.Dispose()
            End If
        End Try

        M = Nothing

        ' Sorts by Name with String.CompareTo, which compares using the current culture.
        outPayCats.Sort(Function(ByVal p1 As clsPayCat, ByVal p2 As clsPayCat) p1.Name.CompareTo(p2.Name))

        Return True
    End Function

    ''' <summary>
    ''' Linear search by Name with the = operator; returns the index of the first match or -1, so an
    ''' empty list gives -1.
    ''' </summary>
    Private Function FindPayCat(list As List(Of clsPayCat), name As String) As Integer
        Dim i As Integer

        For i = 0 To list.Count - 1
            If list(i).Name = name Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Same connection setup as RefreshTimesheetColumnCodeList, but the credentials come from the
    ''' stored settings unless PromptCred asks the user for them.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean _
            Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Dim tp, bc, ConnURL As String
        Dim PremierConnectType As String
        Dim M As clGlobalSettings.MyobSettings

        M = Mappings

        Dim UserID As String = _comodMain.GetUserIdForPayrollSystem(Mappings)
        Dim dpass As String

        dpass = _comodMain.GetPasswordForPayrollSystem(Mappings)

        ' When PromptCred is set, the dialog replaces both stored values; cancelling returns False
        ' before the registry or database is touched.
        If M.PromptCred Then
            'provide form to allow user to enter password
            Using frmPswd As New frmPromptCred(PayrollFormat)

                frmPswd.ShowDialog(Form)

                If frmPswd.retCancelled Then
                    Return False
                End If

                UserID = frmPswd.retUserID
                dpass = frmPswd.retPassword
            End Using
        End If

        tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster.exe"
        If M.UsePremier OrElse M.UseEnterprise Then
            tp = "HKEY_LOCAL_MACHINE\SOFTWARE\Classes\AppID\BridaTo Cloud Roster Server.exe"
        End If

        bc = CStr(My.Computer.Registry.GetValue(tp, "", ""))

        If bc = "" Then
            MessageBox.modMessageBox.Show(Form, "The " & tp & " application needs to be stopped before it is possible to continue. " &
                         "Please do so from the System Tray, and then return.")
            Return False
        End If

        Dim dbPath As String = ""
        Dim tMapping As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, dbPath, "", False, False, tMapping) Then
            Return False
        End If

        'set base of connection string depending on enterprise or premier edition
        ConnURL = CStr("Driver={" & IIf(M.Driver = "", "Pervasive ODBC Client Interface", M.Driver) & "}")
        ConnURL = ConnURL & ";UID=" & UserID

        If dpass <> "" Then
            ConnURL = ConnURL & ";PWD=" & dpass
        End If

        ConnURL = ConnURL & ";"
        ConnURL = ConnURL & "Dbq=" & dbPath
        ConnURL = ConnURL & ";ServerName=" & bc

        PremierConnectType = "Standard"
        If M.UsePremier OrElse M.UseEnterprise Then
            PremierConnectType = M.PremierConnectType
        End If

        ConnURL = ConnURL & ";ConnectionType=" & PremierConnectType & ";"

        '---Database connection available from here on---

        Dim Conn As OdbcConnection

        ' Created before the Try so the Finally can dispose it on every exit.
        Conn = New OdbcConnection(ConnURL)

        Try
            Dim Cmd As New OdbcCommand
            Dim Rdr As OdbcDataReader
            Dim Items() As Object

            Try
                Conn.Open()

                Cmd.Connection = Conn

                With Cmd
                    .CommandText = "Select [Pay_Cat] from [TimeData] where 'x' = 'y' group by [Pay_Cat] order by [Pay_Cat]"
                End With

                Rdr = Cmd.ExecuteReader
                ReDim Items(Rdr.FieldCount - 1)

                outAccruals = New List(Of clsPayCat)

                While Rdr.Read
                    Rdr.GetValues(Items)

                    outAccruals.Add(New clsPayCat(CStr(Items(0)), "", ""))
                End While

                Rdr.Close()
            Catch ex As Exception
                MessageBox.modMessageBox.Show(Form, _comodMain.ProcessMYOBError(ex))
                Return False
            End Try
        Finally
            If Conn IsNot Nothing Then
                Conn.Dispose()
            End If
        End Try

        M = Nothing

        outAccruals.Sort(Function(ByVal p1 As clsPayCat, ByVal p2 As clsPayCat) p1.Name.CompareTo(p2.Name))

        Return True
    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs: mapping by staff member allowed, no free text, and the plural
    ''' label; the singular label is the return value.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String _
            Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Codes"
        Return "Pay code"
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String _
            Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' ForPartPeriod only chooses the wording of the button.
        If ForPartPeriod Then
            Return "Centralised Payroll Task..."
        Else
            Return "Centralise Front Ends"
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "rtf"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty title and leaves FreeText unchanged.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String _
            Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean _
            Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Returns False and leaves ChangeProgress untouched, so no progress is reported from here.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean _
            Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace
