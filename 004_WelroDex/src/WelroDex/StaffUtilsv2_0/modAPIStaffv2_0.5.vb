' Loads a site's staff list, either from the local staff file or through a locked-form query run
' by _comodLockForm.DoProcess, and hands back the original list plus a separate working copy for
' edits. At a payroll bureau location, non-payroll staff are stripped from both lists. Elsewhere,
' the original list may be filtered to this clock location, the working copy is rebuilt from it,
' and invalid departments are fixed. If more than ten needed fixing, a one-off diagnostic email
' may be sent and the fixes are undone. The module fields Depts and _emailSent carry state between
' calls, and ReadWithStates runs a simpler query for staff with states.
Imports System.IO
Imports System.Text
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.UserSettingsUtilsv2_0
Imports WelroDex.EmailUtilsv2_0
Imports WelroDex.MessageBox

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

#Region "API Read"
    Public Function Read(Form As System.Windows.Forms.Form, SiteCode As String, UsingSiteLevelDepartments As Boolean, OnlyReadStaffSetToThisClockPoint As Boolean, UseClockLocations As Boolean, ByRef outOrigStaff As Core.StaffList, ByRef outStaffToChange As Core.StaffList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False, Optional OnlyReadLocalCopy As Boolean = False, Optional ByVal KeepNonPayrollStaff As Boolean = False) As Boolean
        Dim Res As Boolean
        Dim RESASInternal As AuditRequest
        Dim ReenableControlsOnSuccess_Internal As Boolean = ReEnableControlsOnSuccess

        ' Outside a payroll bureau, a clock-point read keeps controls disabled after the first
        ' query, because a second remote call, the settings read, may follow and is given the
        ' caller's original flag.
        If Not (GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau = True) Then
            If OnlyReadStaffSetToThisClockPoint = True Then
                ReenableControlsOnSuccess_Internal = False
            End If
        End If

        ' The local file is used only when reading this login's own site and the caller asks for
        ' the local copy; any other combination goes to the remote query.
        If SiteCode = AppCredentials.Username AndAlso OnlyReadLocalCopy = True Then
            RESASInternal = New AuditRequest
            StaffListStorage.StaffListFile.Read(Form, RESASInternal.OriginalStaffList)

            ' The working list starts as a copy of the original, made either by APIClone or by a
            ' JSON round trip.
            If Core.FASTER = True Then
                RESASInternal.UpdatedStaffList = Core.APIClone(RESASInternal.OriginalStaffList)
            Else
                RESASInternal.UpdatedStaffList = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(RESASInternal.OriginalStaffList))
            End If

            ' On this path the site departments come from the local settings file, so the
            ' department fixing later on sees the same data a remote query would supply.
            If GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                Dim LocalSettings As Core.UserSettings = Nothing
                UserSettingsStorage.UserSettingsFile.Read(Form, LocalSettings)
                RESASInternal.SiteDepartments = LocalSettings.Departments
                Depts = modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(LocalSettings)
            End If

            ' Marking the request saved lets the local read pass the success check below just as a
            ' successful query does.
            RESASInternal.IsSaved = True
        Else
            Dim RequestInternal As New AuditRequest
            RequestInternal.SiteCode = SiteCode
            RequestInternal.CoreApi = BridaToAPIv2_0

            'Unhappy re:Setting Staff to change - Must check..
            RESASInternal = CType(_comodLockForm.DoProcess(Form, AddressOf QueryStaffWithDepartments, RequestInternal, "", "", False, ReenableControlsOnSuccess_Internal, SuppressAllErrorMessages), AuditRequest)
        End If

        ' A Nothing result returns False without any message; only a request that is not saved
        ' shows its ErrorMessage, and only when messages are not suppressed.
        If RESASInternal Is Nothing Then
            Res = False
            Return Res
        End If

        If RESASInternal.IsSaved = False Then
            If SuppressAllErrorMessages = False Then
                modMessageBox.Show(Form, RESASInternal.ErrorMessage, My.Application.Info.ProductName)
            End If
            Res = False
            Return Res
        End If

        outOrigStaff = RESASInternal.OriginalStaffList

        outStaffToChange = RESASInternal.UpdatedStaffList

        ' Bureau reads skip all department and clock-location handling and only drop non-payroll
        ' staff, unless KeepNonPayrollStaff is set.
        If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau = True Then
            If KeepNonPayrollStaff = False Then
                RemoveNonPayrollStaff(outOrigStaff, Nothing)
                RemoveNonPayrollStaff(outStaffToChange, Nothing)
            End If
        Else
            'If we are a clockpoint at a site, then we need the departments setup at this site
            If OnlyReadStaffSetToThisClockPoint = True Then
                Dim Settings As New Core.UserSettings
                Dim SettingsRead As Boolean = True

                If OnlyReadLocalCopy = True Then
                    UserSettingsStorage.UserSettingsFile.Read(Form, Settings)
                Else
                    SettingsRead = modAPIUserSettingsv2_0.Read(Form, SiteCode, Nothing, Settings, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
                End If

                If SettingsRead = True AndAlso UseClockLocations = True Then
                    ' The loop runs backwards so that RemoveAt does not shift items still to be
                    ' checked. With three staff, removing index 1 leaves index 0 untouched for the
                    ' next step. Only the original list is filtered here.
                    For Ctr As Integer = outOrigStaff.Items.Count - 1 To 0 Step -1
                        If Not outOrigStaff.Items(Ctr).SiteInfo(SiteCode).LocNames.Contains(AppCredentials.LocationName) Then
                            outOrigStaff.Items.RemoveAt(Ctr)
                        End If
                    Next
                End If

                ' Settings read successfully are written back to the local settings file, whether
                ' they came from disk or from the remote read.
                If SettingsRead = True Then
                    UserSettingsStorage.UserSettingsFile.Write(Form, Settings)
                End If
            End If

            ' The working copy is rebuilt from the now filtered original, replacing the copy the
            ' query returned.
            If Core.FASTER = True Then
                outStaffToChange = Core.APIClone(outOrigStaff)
            Else
                outStaffToChange = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(outOrigStaff))
            End If

            Dim InvalidDeptCount As Integer = 0
            Dim StaffBeforeFix As Core.StaffList = Nothing

            ' This snapshot is taken before departments are fixed. It serves as the email
            ' attachment and as the state restored when too many fixes were needed.
            If Core.FASTER = True Then
                StaffBeforeFix = Core.APIClone(outStaffToChange)
            Else
                StaffBeforeFix = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(outStaffToChange))
            End If

            ' Depts is rebuilt from the departments returned with the staff, so it matches the
            ' departments this site actually uses.
            If GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                Depts = modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(New Core.UserSettings With {.Departments = RESASInternal.SiteDepartments})
            End If

            'Default Dept is allocated to staff with invalid dept.
            FixInvalidDepartments(outStaffToChange, UsingSiteLevelDepartments, SiteCode, InvalidDeptCount)

            ' The threshold is strict: 11 invalid departments trigger this block, 10 do not.
            ' _emailSent stays True once set, so the email goes out at most once per process.
            If InvalidDeptCount > 10 Then
                If _emailSent = False Then
                    Try
                        Dim S As String
                        S = ""
                        Try
                            ' The stack trace goes into the email body to show which caller
                            ' triggered the read.
                            S = System.Environment.StackTrace
                        Catch ex As Exception
                        End Try

                        If Depts.Items.Count > 0 Then
                            Dim Mail As Core.EmailMessage
                            ' The subject and body are built from resource ids and string-table
                            ' text, with the invalid count, site code, stack trace and application
                            ' version inserted between them.
                            Mail = New Core.EmailMessage(CStr(CreateObjectFromId(6004)), CStr(CreateObjectFromId(12578)), CStr(InvalidDeptCount) & StringTable.StringTable.GetMessageText(16324) & Cloud.Session.modSession.Username, StringTable.StringTable.GetMessageText(16388) & SiteCode & CStr(CreateObjectFromId(16422)) & S & StringTable.StringTable.GetMessageText(16456) & My.Application.Info.Version.ToString() & CStr(CreateObjectFromId(16484)), "", "", "", False)

                            Dim StaffJson As String = Core.JSONSerialise(StaffBeforeFix)
                            Dim DNames As String = ""
                            If Not Depts Is Nothing Then
                                DNames = Core.JSONSerialise(Depts)
                            End If

                            ' Both the staff snapshot and the department names are attached as
                            ' ASCII-encoded JSON.
                            Using StaffStream As New MemoryStream(Encoding.ASCII.GetBytes(StaffJson), False)
                                Mail.Attachments.Add(New Core.EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16502), StaffStream))
                                StaffStream.Close()
                            End Using

                            Using DeptStream As New MemoryStream(Encoding.ASCII.GetBytes(DNames), False)
                                Mail.Attachments.Add(New Core.EmailMessage.Attachment(CStr(CreateObjectFromId(16524)), DeptStream))
                                DeptStream.Close()
                            End Using

                            ' The email is sent, and marked sent, only for remote reads;
                            ' local-copy reads build it but never send it.
                            If OnlyReadLocalCopy = False Then
                                modAPIEmailsv2_0.Send(BridaToAPIv2_0, Cloud.Session.modSession.Username, Mail, "", 0)
                                _emailSent = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' Once the count exceeds ten, the working list is reset to the pre-fix snapshot,
                ' so callers receive the invalid departments unchanged.
                If Core.FASTER = True Then
                    outStaffToChange = Core.APIClone(StaffBeforeFix)
                Else
                    outStaffToChange = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(StaffBeforeFix))
                End If
            End If
        End If

        ' Reading this login's own site always refreshes the local staff file with the original
        ' list as filtered above, including reads that came from that same file.
        If SiteCode = AppCredentials.Username Then
            StaffListStorage.StaffListFile.Write(Form, outOrigStaff)
        End If

        Res = True
        Return Res

    End Function
    ''' <summary>
    ''' Runs QueryStaffWithStates under the lock form. On failure it shows the error message, which
    ''' cannot be suppressed, and returns False. A Nothing result returns False silently. outStaff
    ''' is assigned only on success.
    ''' </summary>
    Public Function ReadWithStates(Form As System.Windows.Forms.Form, SiteCode As String, ByRef outStaff As Core.StaffListWithStates, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim Res As Boolean
        Dim RESASInternal As AuditRequest
        Dim RequestInternal As New AuditRequest

        RequestInternal.SiteCode = SiteCode
        RequestInternal.CoreApi = BridaToAPIv2_0

        'Unhappy re:Setting Staff to change - Must check..
        RESASInternal = CType(_comodLockForm.DoProcess(Form, AddressOf QueryStaffWithStates, RequestInternal, "", "", False, ReEnableControlsOnSuccess, False), AuditRequest)

        If Not RESASInternal Is Nothing Then
            If RESASInternal.IsSaved = True Then
                outStaff = RESASInternal.StaffStates
                Res = True
            Else
                modMessageBox.Show(Form, RESASInternal.ErrorMessage, My.Application.Info.ProductName)
                Res = False
            End If
        Else
            Res = False
        End If

        Return Res

    End Function
#End Region

End Module
End Namespace
