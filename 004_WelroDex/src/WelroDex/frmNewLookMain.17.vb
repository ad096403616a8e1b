' Rebuilds the payroll drop-down menu from the current payroll format, user permissions, custom
' settings and session user, using captions looked up from the string table by numeric ID.
' BuildPayrollMenu clears the target collection and appends items in a fixed order, then passes it
' to JoinMenuItems. CreateMenuItem adds a tagged child under a given parent, and
' HasMyobAccrualMapping scans the MYOB accrual mappings held in the shared settings.
Imports WelroDex.LoadLibraries
Imports WelroDex.RuntimeAPI.My.Resources
Imports WelroDex.frmLeaveCap
Imports LVS
Imports WelroDex.modFunctions

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears and refills the collection returned by GetRosterTag(Me), so repeated calls never
    ''' stack duplicate entries; bShowTools alone decides whether the Tools branch is built.
    ''' </summary>
    Private Sub BuildPayrollMenu(ByVal bShowTools As Boolean)
        Dim rItems As System.Windows.Forms.Menu.MenuItemCollection
        Dim rItem_Payroll As MenuItem
        Dim rItem_Group As MenuItem
        Dim rItem_Import As MenuItem
        Dim rItem_Staff As MenuItem
        Dim rItem_Accrual As MenuItem
        Dim rItem_Tools As MenuItem
        Dim bAccrualState As Boolean
        Dim bShowBureau As Boolean
        Dim bDevFile As Boolean

        'Menu Item -> Payroll
        rItems = GetRosterTag(Me).MenuItems
        rItems.Clear()
        ' This first item is added for every user, ahead of any permission check.
        rItems.Add(StringResources2.StringTable.GetMessageText(882176))

        ' Users without the payroll-processing permission get no processing submenu, but the
        ' remaining items below are still added.
        If IsPermitted(_comodFiles.Access, enumUserPerm.PROCESS_PAYROLLS) Then
            '|_Payroll Processing
            rItem_Payroll = rItems.Add(StringResources2.StringTable.GetMessageText(880714))

            ' MICROPAY_MERIDIAN is matched here, so it never reaches the Case Else branch even
            ' though similar formats do.
            Select Case _comodFiles.GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.TABS, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN
                    rItem_Group = rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(882194))
                    CreateMenuItem(rItem_Group, StringResources2.StringTable.GetMessageText(880714), False)
                    CreateMenuItem(rItem_Group, StringResources2.StringTable.GetMessageText(880584), False)

                    rItem_Group = rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(882220))
                    CreateMenuItem(rItem_Group, StringResources2.StringTable.GetMessageText(880714), True)
                    CreateMenuItem(rItem_Group, StringResources2.StringTable.GetMessageText(880584), True)

                Case modEnums.enmPayrollFormat.FLAREHR, modEnums.enmPayrollFormat.ASCENDER
                    rItem_Import = rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(335046))
                    CreateMenuItem(rItem_Import, StringResources2.StringTable.GetMessageText(882246), False)
                    ' The two username tests are exact opposites, so exactly one of the two items
                    ' is added: the 236252 user gets 882294 and everyone else gets 882270.
                    If Not Cloud.Session.modSession.Username = StringResources2.StringTable.GetMessageText(236252) Then
                        CreateMenuItem(rItem_Import, StringResources2.StringTable.GetMessageText(882270), True)
                    End If
                    If Cloud.Session.modSession.Username = StringResources2.StringTable.GetMessageText(236252) Then
                        CreateMenuItem(rItem_Import, StringResources2.StringTable.GetMessageText(882294), True)
                    End If
                    ' The state passed to SetMenuTag is True only for ASCENDER; FLAREHR gets
                    ' False.
                    CreateMenuItem(rItem_Import, StringResources2.StringTable.GetMessageText(880584), _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER)

                Case Else
                    ' When the bulk staff import option is on, the accrual-state logic below is
                    ' skipped entirely.
                    If _comodFiles.GarviDex.Custom.EnableFlareHRBulkStaffImport Then
                        rItem_Staff = rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(335046))
                        CreateMenuItem(rItem_Staff, StringResources2.StringTable.GetMessageText(882246), False)
                        CreateMenuItem(rItem_Staff, StringResources2.StringTable.GetMessageText(882270), True)
                    Else
                        bAccrualState = False
                        Select Case _comodFiles.GarviDex.PayrollFormat
                            ' bAccrualState becomes True only for these three formats and stays
                            ' False for all others reaching this branch.
                            Case modEnums.enmPayrollFormat.LANDMARK, modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                                bAccrualState = True
                        End Select

                        ' Or evaluates both counts; if either list has entries a two-item submenu
                        ' is built, otherwise one tagged item goes straight under the processing
                        ' entry. For example, LANDMARK with both lists empty yields a single
                        ' 882326 item tagged True.
                        If _comodFiles.GlobalSettings.MYOB.AccrualMappings.Count > 0 Or _comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout.Count > 0 Then
                            rItem_Accrual = rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(335046))
                            CreateMenuItem(rItem_Accrual, StringResources2.StringTable.GetMessageText(880714), bAccrualState)
                            CreateMenuItem(rItem_Accrual, StringResources2.StringTable.GetMessageText(880584), False)
                        Else
                            SetMenuTag(rItem_Payroll.MenuItems.Add(StringResources2.StringTable.GetMessageText(882326)), bAccrualState)
                        End If
                    End If
            End Select
        End If

        If bShowTools Then
            '|_Tools
            rItem_Tools = rItems.Add(StringResources2.StringTable.GetMessageText(882354))
            rItem_Tools.MenuItems.Add(StringResources2.StringTable.GetMessageText(882372))

            ' MICROSOFT_NAV gets 882396 in place of the items below; SAASU skips 882424, so
            ' without the bureau option its Tools menu holds only 882372.
            If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MICROSOFT_NAV Then
                rItem_Tools.MenuItems.Add(StringResources2.StringTable.GetMessageText(882396))
            Else
                If _comodFiles.GarviDex.PayrollFormat <> modEnums.enmPayrollFormat.SAASU Then
                    rItem_Tools.MenuItems.Add(StringResources2.StringTable.GetMessageText(882424))
                End If
                Select Case _comodFiles.GarviDex.PayrollFormat
                    Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE, modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                        rItem_Tools.MenuItems.Add(StringResources2.StringTable.GetMessageText(882444))
                End Select
            End If

            bShowBureau = False
            bDevFile = False
            ' Any exception in these checks leaves both flags at False, so the bureau item is not
            ' added.
            Try
                ' AndAlso means the path check runs only while a debugger is attached; the path is
                ' the text of DirectoryPath cut short of the last occurrence of the 17466 text.
                bDevFile = Debugger.IsAttached AndAlso My.Computer.FileSystem.FileExists(Strings.Left(My.Application.Info.DirectoryPath, InStrRev(My.Application.Info.DirectoryPath, StringResources2.StringTable.GetMessageText(17466), -1, CompareMethod.Binary) - 28) & StringResources2.StringTable.GetMessageText(256132))
                ' OrElse skips this second check when the first already found its file; unlike the
                ' first, it does not require a debugger.
                bDevFile = bDevFile OrElse My.Computer.FileSystem.FileExists(Strings.Left(My.Application.Info.DirectoryPath, InStrRev(My.Application.Info.DirectoryPath, StringResources2.StringTable.GetMessageText(17466), -1, CompareMethod.Binary) - 1) & StringResources2.StringTable.GetMessageText(256280))
                ' A found file forces the bureau item; otherwise both the centralised-bureau
                ' setting and this location's bureau flag must be True.
                bShowBureau = bDevFile OrElse (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
            Catch ex As Exception
            End Try

            If bShowBureau Then
                rItem_Tools.MenuItems.Add(StringResources2.StringTable.GetMessageText(882472))
            End If
        End If

        rItems.Add(StringResources2.StringTable.GetMessageText(882500))

        If _comodFiles.GarviDex.Custom.CentralMaintainQualifications Then
            rItems.Add(StringResources2.StringTable.GetMessageText(882524))
        End If

        ' The item is hidden only for holders of the deny permission who are neither admin users
        ' nor system engineers.
        If Not IsPermitted(_comodFiles.Access, enumUserPerm.DENY_ASSIGN_STAFF_DEPT) OrElse IsAdminUser(_comodFiles.Access) OrElse _comodFiles.Access.IsSystemEngineer Then
            rItems.Add(StringResources2.StringTable.GetMessageText(882556))
        End If

        rItems.Add(StringResources2.StringTable.GetMessageText(882582))

        Select Case _comodFiles.GarviDex.PayrollFormat
            ' Only the three MYOB formats get this extra item.
            Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.MYOB_ACCOUNTRIGHT, modEnums.enmPayrollFormat.MYOB_ACCOUNTRIGHT_LIVE
                rItems.Add(StringResources2.StringTable.GetMessageText(882596))
        End Select

        ' Admin users and system engineers see this item; here the engineer test goes through
        ' GetSystemEngineerFlag instead of the Access property read above.
        If GetSystemEngineerFlag(_comodFiles.Access) OrElse IsAdminUser(_comodFiles.Access) Then
            rItems.Add(StringResources2.StringTable.GetMessageText(882628))
        End If

        rItems.Add(StringResources2.StringTable.GetMessageText(882664))
        rItems.Add(StringResources2.StringTable.GetMessageText(882698))

        If RosterStates.SalonUsage.IsSalonInUse() Then
            rItems.Add(StringResources2.StringTable.GetMessageText(882718))
        End If

        JoinMenuItems(rItems)
        rItems = Nothing
    End Sub

    ''' <summary>
    ''' Wraps the text in a new item, tags it with bState through SetMenuTag and appends it to the
    ''' parent's children.
    ''' </summary>
    Private Sub CreateMenuItem(ByRef rParent As MenuItem, ByVal sText As String, ByVal bState As Boolean)
        Dim rItem As MenuItem
        rItem = New MenuItem(sText)
        SetMenuTag(rItem, bState)
        rParent.MenuItems.Add(rItem)
    End Sub

    ''' <summary>
    ''' Returns False at the first mapping whose MYOBAccrual is not blank; returns True when every
    ''' mapping is blank or the list is empty.
    ''' </summary>
    Private Function HasMyobAccrualMapping() As Boolean
        For xfor = 0 To (_comodFiles.GlobalSettings.MYOB.AccrualMappings.Count - 1)
            If Not _comodFiles.GlobalSettings.MYOB.AccrualMappings(xfor).MYOBAccrual = "" Then
                Return False
            End If
        Next
        Return True
    End Function

End Class
End Namespace
