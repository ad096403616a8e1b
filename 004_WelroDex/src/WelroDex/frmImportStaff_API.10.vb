' Loads employee rows from a payroll database over ODBC and stages them in the converted-data grid
' as new or changed staff. Credentials come from the mappings, or from a prompt when PromptCred is
' set. A registry value and a resolved company file are folded with them into one connection
' string. Each row with both names is matched against _staffList by payroll code or by full name.
' Unmatched rows are added with a final flag of False; matched rows are added with True only when
' a compared field differs.
Imports WelroDex._comodMain
Imports ObsaTo
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0

Namespace WelroDex
    Partial Public Class frmImportStaff_API
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Each of its three early exits (cancelled prompt, empty registry value, unresolved
        ''' company file) happens before the grid is cleared, so earlier grid contents survive an
        ''' aborted import.
        ''' </summary>
        Private Sub ImportStaff2()

            Dim registryValue As String
            Dim registryKey As String
            Dim companyFile As String
            Dim connectionString As String
            Dim connectType As String
            Dim frmC As frmPromptCred
            Dim userId As String
            Dim password As String

            ' Every dotted member inside this block (.PromptCred, .UsePremier, .Driver and so on)
            ' is read from Mappings.
            With Mappings

                ' These stored credentials are the defaults; a completed prompt below replaces
                ' both of them.
                userId = GetPayrollUserId(Mappings)
                password = GetPasswordForPayrollSystem(Mappings)

                If .PromptCred Then

                    frmC = New frmPromptCred(GarvidexSettings.PayrollFormat)
                    frmC.ShowDialog(Me)
                    frmC.Dispose()

                    ' Cancelling the credential dialog abandons the whole import rather than
                    ' falling back to the stored credentials.
                    If Not frmC.retCancelled Then
                        userId = frmC.retUserID
                        password = frmC.retPassword
                    Else
                        Exit Sub
                    End If

                End If

                registryKey = GetResourceItem(149184)
                ' Premier or Enterprise mappings read a different registry key; the same test
                ' later picks .PremierConnectType over the default connect type.
                If .UsePremier OrElse .UseEnterprise Then
                    registryKey = GetResourceItem(149346)
                End If

                ' Registry.GetValue gives Nothing for a missing key and the "" default for a
                ' missing value, and CStr turns Nothing into "", so both cases reach the empty
                ' check below.
                registryValue = CStr(My.Computer.Registry.GetValue(registryKey, "", ""))

                If registryValue = "" Then
                    ' The message embeds the key that was tried, so the user can see which
                    ' registry path was looked up.
                    MessageBox.modMessageBox.Show(Me, GetResourceItem(149510) & registryKey & GetResourceItem(34868))
                    Exit Sub
                End If

                companyFile = ""
                ' companyFile starts empty and is the value appended to the connection string
                ' further down; a False result stops the import.
                If Not ResolveCompanyFile(Me, LookupKey, companyFile) Then
                    Exit Sub
                End If

                ' When .Driver is blank a resource default is used instead. IIf evaluates both
                ' branches, so the resource lookup runs either way.
                connectionString = CStr(StringResources2.StringTable.GetMessageText(149576) & IIf(.Driver = "", GetResourceItem(149596), .Driver) & GetResourceItem(149618))
                connectionString = connectionString & GetResourceItem(149644) & userId

                ' With an empty password the password segment is left out entirely instead of
                ' being sent with no value.
                If password <> "" Then
                    connectionString = connectionString & StringResources2.StringTable.GetMessageText(149658) & password
                End If

                connectionString &= GetResourceItem(149672)
                connectionString = connectionString & StringResources2.StringTable.GetMessageText(149942) & companyFile
                connectionString = connectionString & StringResources2.StringTable.GetMessageText(149966) & registryValue

                connectType = StringResources2.StringTable.GetMessageText(150000)
                If .UsePremier OrElse .UseEnterprise Then
                    connectType = .PremierConnectType
                End If

                connectionString = connectionString & GetResourceItem(150014) & connectType & GetResourceItem(155120)

                ' The grid is cleared only after the connection string is complete, and before any
                ' query runs.
                UctGridConvertedData.usrRows.Clear()

                ' Using closes the connection once every row has been examined, including when a
                ' row conversion throws.
                Using connection As New Odbc.OdbcConnection(connectionString)

                    ' CallByName reads a property by name from the object GetODBCDataSet returns,
                    ' passing 0 as its argument, and casts the result to a DataTable.
                    Dim table As DataTable = CType(CallByName(Utils.GetODBCDataSet(Me, CStr(GetResourceItem(349284)), connection), GetResourceItem(349334), CallType.Get, 0), DataTable)
                    Dim command As New Odbc.OdbcCommand

                    For Each row As DataRow In table.Rows

                        ' Rows whose column equals the compared text are skipped entirely and
                        ' never reach the grid.
                        If Not (row.Item(StringResources2.StringTable.GetMessageText(349350)) = StringResources2.StringTable.GetMessageText(12138)) Then

                            Dim firstname As String = CStr(row.Item(StringResources2.StringTable.GetMessageText(337080)))
                            Dim lastname As String = CStr(row.Item(StringResources2.StringTable.GetMessageText(337102)))

                            ' A row missing either name is silently ignored.
                            If firstname <> "" Then
                                If lastname <> "" Then

                                    Dim baserate As String = CStr(row.Item(CStr(GetResourceItem(349374))))
                                    Dim dob As String = row.Item(StringResources2.StringTable.GetMessageText(340200)).ToString()
                                    Dim email As String = ""
                                    Dim startdate As String = ""
                                    Dim employeeCode As String = ""

                                    ' The employee code stays empty when the column holds the
                                    ' compared resource value.
                                    If Not (row.Item(StringResources2.StringTable.GetMessageText(349392)) = GetResourceItem(349244)) Then
                                        employeeCode = CStr(row.Item(CStr(GetResourceItem(349392))))
                                    End If

                                    Dim gender As String = ""
                                    Dim group As String = ""
                                    Dim staffIndex As Integer = -1
                                    Dim id As Core.StaffListItem

                                    ' The radio button picks the matching rule; both lookups give
                                    ' -1 when no staff entry matches.
                                    If rdoPayrollCode.Checked Then
                                        staffIndex = IndexOfExternalPayrollCode(_staffList, LookupKey, employeeCode, False, False, False)
                                    Else
                                        ' The temporary entry exists only so FullName builds the
                                        ' name in the same format the staff list uses.
                                        Dim newStaff As New clStaff.Entry
                                        newStaff.Surname = lastname
                                        newStaff.FirstName = firstname
                                        staffIndex = IndexOfName(GetCurrentUsername(), _staffList, newStaff.FullName(False, False, False, False), False, False, False, IsPayroll(), LookupKey, False)
                                    End If

                                    If staffIndex = -1 Then

                                        ' New staff carry empty group, gender, email and start
                                        ' date, and a final flag of False.
                                        UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, lastname, firstname, baserate, dob, group, "", employeeCode, email, "", gender, startdate, False})

                                    Else

                                        id = _staffList.Items(staffIndex)

                                        ' Gender is replaced only when the row's column equals the
                                        ' compared value; otherwise it keeps id.Gender, which
                                        ' makes genderMatches True.
                                        gender = If(row.Item(CStr(GetResourceItem(320722))) = GetResourceItem(23732), GetResourceItem(275622), id.Gender)

                                        Dim changed As Boolean = True
                                        Dim genderMatches As Boolean = False
                                        Dim startMatches As Boolean = False

                                        genderMatches = (id.Gender = gender)
                                        group = id.PayGroup
                                        email = id.Email

                                        ' An existing email wins, and the file's email only fills
                                        ' a blank one.
                                        If email = "" Then
                                            email = CStr(row.Item(CStr(GetResourceItem(349432))))
                                        End If

                                        Try
                                            startdate = id.StartDate.Value.ToString
                                        Catch ex As Exception
                                            startdate = CStr(id.StartDate.Value)
                                        End Try

                                        ' An empty stored start date falls back to the row's
                                        ' column, and one particular resource value is then
                                        ' treated as no date.
                                        If startdate = "" Then
                                            startdate = row.Item(StringResources2.StringTable.GetMessageText(26986)).ToString()
                                        End If

                                        If startdate = GetResourceItem(139660) Then
                                            startdate = ""
                                        End If

                                        startMatches = If(startdate IsNot Nothing OrElse startdate = "", Not (id.StartDate.[Set] And id.StartDate.ToString() = startdate Or Not id.StartDate.[Set] And id.StartDate.ToString() <> ""), True)

                                        ' Every listed field must be equal for the row to count as
                                        ' unchanged. CDbl throws on non-numeric baserate text,
                                        ' which ends the import.
                                        If id.FirstName = firstname AndAlso id.Surname = lastname AndAlso id.DOB.ToString() = dob AndAlso genderMatches AndAlso startMatches AndAlso id.BaseHourlyRate = CDbl(baserate) AndAlso id.PayGroup = group Then
                                            changed = False
                                        End If

                                        ' A staff member with no email is still flagged when the
                                        ' file supplies one; for example, a stored "" and a row
                                        ' address "x" gives True.
                                        changed = changed Or (id.Email = "" AndAlso id.Email <> email)

                                        If changed Then
                                            ' A final flag of True marks the row as an update to
                                            ' an existing staff entry.
                                            UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, lastname, firstname, baserate, dob, group, "", employeeCode, email, "", gender, startdate, True})
                                        End If

                                        id = Nothing

                                    End If

                                End If
                            End If

                        End If

                    Next

                End Using

            End With

        End Sub

    End Class

End Namespace
