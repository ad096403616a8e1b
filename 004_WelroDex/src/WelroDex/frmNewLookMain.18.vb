' Rebuilds the top-level settings menu from scratch on each call. Entries and submenus depend on
' the user's role and permissions, the payroll format, the current pay group, the centralised
' payroll bureau settings and whether certain files exist on disk. The loadFav flag picks one of
' two variants. When it is true, a Favourites submenu is built and a file check decides one of its
' children. When it is false, that same resource item goes at the top level instead, decided by a
' separate executable-path check. JoinMenuItems runs on the finished collection only after every
' item has been added.
Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Can be called again to rebuild, because the collection is cleared first and every item is
    ''' added anew.
    ''' </summary>
    Private Sub BuildMainMenu(ByVal loadFav As Boolean)

        Dim mnuSecurity As MenuItem
        Dim mnuFav As MenuItem
        Dim mnuPayroll As MenuItem
        Dim mnuProcess As MenuItem
        Dim blnShow As Boolean
        Dim blnExists As Boolean
        Dim blnFileFound As Boolean
        Dim appPath As String
        Dim startupPath As String
        Dim exePath As String
        Dim allowedUsers As String()

        With mnuSettings.MenuItems
            ' Without the clear, items from an earlier build would stay and appear twice.
            .Clear()

            .Add("File_")
            .Add(CStr(GetResourceByIndex(882746)))

            ' Only DEMO_BRIDATO and TESTING users get this menu.
            If Access.UserType = SecurityUtilsv2_0.UserType.DEMO_BRIDATO OrElse Access.UserType = SecurityUtilsv2_0.UserType.TESTING Then
                Dim mnuDemo As MenuItem = .Add(CStr(GetResourceByIndex(882764)))
                mnuDemo.MenuItems.Add(CStr(GetResourceByIndex(882776)))
                mnuDemo.MenuItems.Add(CStr(GetResourceByIndex(882792)))
            End If

            ' The DENY permissions work in reverse: the entry shows unless the user is denied, and
            ' admins see it even when denied. The timesheet check below follows the same pattern.
            If Access.Allowed(enumUserPerm.DENY_ROSTER_SETUP) = False OrElse Access.IsAdmin Then
                .Add("&Setup")
            End If

            If Access.Allowed(enumUserPerm.DENY_TIMESHEET_SETTINGS) = False OrElse Access.IsAdmin Then
                .Add("Timesheet Setup")
            End If

            ' The last Security child is added unconditionally, so the submenu is never empty even
            ' when every check inside fails.
            If Access.IsAdmin OrElse Access.IsSystemEngineer Then
                mnuSecurity = .Add("Security")

                ' The current pay group is found by the current time. The site's live flag must
                ' also equal a resource string.
                If PayGroupUsesLeave(GetGroupAt(Groups, Now)) AndAlso modSportal.SportalSiteRec.SiteIsLive = CStr(GetResourceByIndex(12138)) Then
                    mnuSecurity.MenuItems.Add(CStr(GetResourceByIndex(335778)))
                End If

                ' This is already inside the admin-or-engineer block, so a system engineer
                ' qualifies alone, while an admin also needs MODIFY_STAFF_LIST.
                If GarviDex.EnableMobileApp AndAlso (Access.IsSystemEngineer OrElse (Access.Allowed(enumUserPerm.MODIFY_STAFF_LIST) AndAlso Access.IsAdmin)) Then
                    mnuSecurity.MenuItems.Add("Modify Roster Staff List")
                End If

                If GarviDex.EnableMobileApp AndAlso SiteSettings.EnableMobileClockProximityCheck Then
                    mnuSecurity.MenuItems.Add("Parameters")
                End If

                mnuSecurity.MenuItems.Add(CStr(GetResourceByIndex(882994)))
            End If

            If GarviDex.UsingRalderex Then .Add("Ralderex_")

            ' Payroll format chooses the extra children. MICROSOFT_NAV gets one item; every other
            ' format except SAASU gets a different one; the three Micropay/Attache formats also
            ' get a third. SAASU therefore gets only the first child, plus the file-driven item
            ' below.
            If loadFav Then
                mnuFav = .Add("Favourites")
                mnuFav.MenuItems.Add(CStr(GetResourceByIndex(882372)))

                If GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROSOFT_NAV Then
                    mnuFav.MenuItems.Add(CStr(GetResourceByIndex(882396)))
                Else
                    If GarviDex.PayrollFormat <> modEnums.enmPayrollFormat.SAASU Then
                        mnuFav.MenuItems.Add(CStr(GetResourceByIndex(882424)))
                    End If

                    Select Case GarviDex.PayrollFormat
                        Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                            mnuFav.MenuItems.Add(CStr(GetResourceByIndex(882444)))
                    End Select
                End If

                blnFileFound = False
                ' AndAlso means this file check runs only when a debugger is attached; otherwise
                ' the value stays False.
                blnFileFound = Debugger.IsAttached AndAlso My.Computer.FileSystem.FileExists(Strings.Left(My.Application.Info.DirectoryPath, InStrRev(My.Application.Info.DirectoryPath, "Microsoft") - 28) & CStr(GetResourceByIndex(256132)))
                ' The prefix ends just before the last "Microsoft" in the path. For example,
                ' "C:\Apps\Microsoft\Bin" gives 9 from InStrRev and "C:\Apps\" from Left, and then
                ' a resource string is appended.
                blnFileFound = blnFileFound OrElse My.Computer.FileSystem.FileExists(Strings.Left(My.Application.Info.DirectoryPath, InStrRev(My.Application.Info.DirectoryPath, "Microsoft") - 1) & CStr(GetResourceByIndex(256280)))

                ' At the bureau's own location in a centralised setup, the item appears even when
                ' neither file was found.
                If blnFileFound OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                    mnuFav.MenuItems.Add(CStr(GetResourceByIndex(882472)))
                End If
            End If

            ' Shown to system engineers only while Flare setup is incomplete, meaning there is no
            ' API key or the webhook is not done.
            If (GarviDex.Flare.APIKey = "" OrElse Not GarviDex.Flare.WebHookComplete) AndAlso Access.IsSystemEngineer Then
                Dim mnuFlare As MenuItem = .Add("Flare")
                mnuFlare.MenuItems.Add(CStr(GetResourceByIndex(883046)))
                mnuFlare.MenuItems.Add(CStr(GetResourceByIndex(883090)))
            End If

            ' The Payroll entry and its last child are always added. The Process submenu needs
            ' local processing, meaning not centralised or this is the bureau, plus
            ' PROCESS_PAYROLLS.
            mnuPayroll = .Add(CStr(GetResourceByIndex(880714)))
            If Not GarviDex.CentralisedPayrollBureau OrElse GarviDex.ThisLocationIsPayrollBureau Then
                If Access.Allowed(enumUserPerm.PROCESS_PAYROLLS) Then
                    mnuProcess = mnuPayroll.MenuItems.Add(CStr(GetResourceByIndex(335046)))
                    mnuProcess.MenuItems.Add(CStr(GetResourceByIndex(880714)))
                    ' Either mapping list having entries is enough.
                    If GlobalSettings.MYOB.AccrualMappings.Count > 0 Or GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0 Then
                        mnuProcess.MenuItems.Add("Accrual Mappings")
                    End If
                    If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
                        mnuProcess.MenuItems.Add("Flare HR")
                    End If
                End If
            End If
            mnuPayroll.MenuItems.Add(CStr(GetResourceByIndex(883126)))

            .Add(CStr(GetResourceByIndex(883160)))

            ' The department entry needs departments in use, either by option or by the Depts
            ' setting, and then the usual deny/admin/engineer rule.
            If GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT OrElse Depts.Use Then
                If Access.Allowed(enumUserPerm.DENY_ASSIGN_STAFF_DEPT) = False OrElse Access.IsAdmin OrElse Access.IsSystemEngineer Then
                    .Add("Dept")
                End If
            End If

            .Add(CStr(GetResourceByIndex(882582)))

            ' Shown when qualifications are enabled or any already exist.
            If GlobalSettings.Roster.UseQualifications OrElse Qualification.Count > 0 Then .Add("Qualification")

            If Not GarviDex.CentralisedPayrollBureau OrElse GarviDex.ThisLocationIsPayrollBureau Then
                .Add(CStr(GetResourceByIndex(882500)))
            End If

            Dim mnuTools As MenuItem = .Add(CStr(GetResourceByIndex(883178)))
            mnuTools.MenuItems.Add(CStr(GetResourceByIndex(883192)))
            mnuTools.MenuItems.Add(CStr(GetResourceByIndex(880472)))
            mnuTools.MenuItems.Add(CStr(GetResourceByIndex(883208)))

            ' The pay group is looked up at the current time again, so it is checked independently
            ' of the Security block.
            If Not PayGroupHasNoPublicHolidays(GetGroupAt(Groups, Now)) Then
                .Add(CStr(GetResourceByIndex(882664)))
            End If

            .Add(CStr(GetResourceByIndex(882698)))

            If GarviDex.Custom.UseSurveyAtClockPoint OrElse Debugger.IsAttached Then
                .Add(CStr(GetResourceByIndex(883230)))
            End If

            ' The allowed list holds one name. Contains compares it with the session username
            ' using the default string comparer, which is case-sensitive.
            allowedUsers = New String() {CStr(GetResourceByIndex(743608))}

            ' All three gates must pass: a command-line argument, engineer or listed user; Ralderex
            ' or POS in use; and UseSales.
            If My.Application.CommandLineArgs.Count > 0 OrElse Access.IsSystemEngineer OrElse allowedUsers.Contains(Cloud.Session.modSession.Username) Then
                If LocOpts.UsingRalderex OrElse GlobalSettings.UsingRalderex OrElse GlobalSettings.UsingPOSInterface Then
                    If SiteSettings.UseSales Then .Add("Sales")
                End If
            End If

            ' The non-Favourites variant decides the same resource item with a different path
            ' check.
            If Not loadFav Then
                blnShow = False

                Try
                    ' Any exception from the path arithmetic or the file check is swallowed.
                    ' blnShow then stays False and the item is hidden.
                    exePath = Strings.Left(My.Application.Info.DirectoryPath, InStrRev(My.Application.Info.DirectoryPath, "Microsoft") - 28)

                    ' Under a debugger, the path is built from the folder above "\bin" instead of
                    ' from the default prefix.
                    If Debugger.IsAttached Then
                        appPath = My.Application.Info.DirectoryPath
                        GetExecutablePath()
                        startupPath = Mid(appPath, 1, InStr(appPath, "\bin") - 1)
                        startupPath = Mid(startupPath, 1, InStrRev(startupPath, "Microsoft")) & "Microsoft"
                        exePath = startupPath & "WelroDex.exe"
                    End If

                    blnExists = My.Computer.FileSystem.FileExists(exePath)
                    ' The same bureau override as in the Favourites branch applies.
                    blnShow = blnExists OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)
                Catch
                End Try

                If blnShow Then .Add(CStr(GetResourceByIndex(882472)))
            End If

            Dim lstNames As List(Of String) = New String() {CStr(GetResourceByIndex(27868)), CStr(GetResourceByIndex(883460)), CStr(GetResourceByIndex(883478)), CStr(GetResourceByIndex(883498)), CStr(GetResourceByIndex(883518)), CStr(GetResourceByIndex(883538)), CStr(GetResourceByIndex(883558)), CStr(GetResourceByIndex(278506)), CStr(GetResourceByIndex(178288))}.ToList()

            ' The licence entry appears only when CheckLicence returns True.
            If CheckLicence() Then .Add(CStr(GetResourceByIndex(882718)))

            ' Hidden at the payroll bureau location even when the custom option is on.
            If Not GarviDex.ThisLocationIsPayrollBureau AndAlso GarviDex.Custom.UsesOptAllow Then
                .Add(CStr(GetResourceByIndex(883578)))
            End If

        End With
        ' This must run after the With block so that JoinMenuItems sees the complete, final set of
        ' items.
        JoinMenuItems(mnuSettings.MenuItems)

    End Sub
End Class
End Namespace
