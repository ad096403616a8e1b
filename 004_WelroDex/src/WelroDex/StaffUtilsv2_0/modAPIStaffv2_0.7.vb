Imports Renci.SshNet
Imports System.Web.Script.Serialization
Imports WelroDex.TISv2_0
Imports WelroDex.ModMain
Imports System.ServiceModel
Imports WelroDex.DataSanityCheck
Imports WelroDex.MessageBox

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

#Region "Staff Save Locking Functions"
    ''' <summary>
    ''' Shows the request's ErrorText and returns False on failure. outSiteUsage is assigned only on
    ''' success.
    ''' </summary>
    Public Function ValidateSiteRemoval(Form As Form, SiteName As String, StaffId As Long, SiteCodesToRemove As List(Of String), ByRef outSiteUsage As SiteUsage, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New SiteRemovalRequest
        proc.SiteName3 = SiteName
        proc.SiteCodesToRemove = SiteCodesToRemove
        proc.StaffId = StaffId
        proc.CoreSession = _comodMain.BridaToAPIv2_0

        ' DoProcess hands back the request object, so results are read from the returned proc and
        ' not from the one built above.
        proc = _comodLockForm.DoProcess(Form, AddressOf CheckStaffSiteRemoval, proc, "", "", False, ReEnableControlsOnSuccess, False)

        If proc Is Nothing Then
            Return False
        ElseIf proc.Succeeded Then
            outSiteUsage = New SiteUsage(proc.SiteUsage2)
            Return True
        Else
            modMessageBox.Show(Form, proc.ErrorText, My.Application.Info.AssemblyName)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs the mobile clock user list upload behind the locking form. It returns False only when
    ''' no request comes back or the request is not active. Messages in Codes are shown but still
    ''' return True.
    ''' </summary>
    Public Function UpdateMobileClockUserList(Form As Form, SiteName As String, MobileStaffListFileLines As List(Of String), Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New MobileUserListRequest
        proc.Title = SiteName
        proc.MobileStaffListFileLines = MobileStaffListFileLines
        proc.CoreApi = _comodMain.BridaToAPIv2_0

        proc = _comodLockForm.DoProcess(Form, AddressOf SaveMobileStaffList, proc, "", "", False, ReEnableControlsOnSuccess, False)

        If proc Is Nothing Then
            Return False
        ElseIf proc.IsActive Then
            If proc.Codes.Count > 0 Then
                Dim sError = ""
                For i = 0 To proc.Codes.Count - 1
                    ' Joins the codes with a newline only between entries, so {"A","B"} becomes
                    ' "A", newline, "B" with no leading blank line.
                    sError &= If(sError = "", "", ControlChars.NewLine) & proc.Codes(i)
                Next
                modMessageBox.Show(Form, sError, My.Application.Info.AssemblyName)
            End If
        Else
            ' When the request is not active, the single Code value is shown as the error.
            modMessageBox.Show(Form, proc.Code, My.Application.Info.AssemblyName)
            Return False
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Removes departments not allowed for SiteCode from every staff member who is not terminated.
    ''' outNumRemoved is added to and never reset, so the caller must initialise it.
    ''' </summary>
    Public Sub FixInvalidDepartments(ByRef ToFix As ObsaTo.Core.StaffList, UsingSiteLevelDepartments As Boolean, SiteCode As String, ByRef outNumRemoved As Integer)
        For x = ToFix.Items.Count - 1 To 0 Step -1
            ' Terminated staff keep their departments even when those departments are no longer
            ' allowed.
            If ToFix.Items(x).TerminationDate.Set Then
                'terminated staff are left as they are
                Continue For
            End If

            If UsingSiteLevelDepartments Then 'TT-77 
                ' An empty site department list means no department is allowed, so every
                ' department is dropped rather than all being kept.
                If _comodFiles.Depts.Items.Count = 0 Then
                    'no site level departments, so remove all of the staff member's departments
                    outNumRemoved += ToFix.Items(x).SiteInfo(SiteCode).Departments.Count
                    ' The count is taken before the list is replaced, because the new empty list
                    ' would report zero.
                    ToFix.Items(x).SiteInfo(SiteCode).Departments = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
                    Continue For
                End If

                ' Walks backwards so that RemoveAt does not shift the entries still to be checked.
                For y = ToFix.Items(x).SiteInfo(SiteCode).Departments.Count - 1 To 0 Step -1
                    'validate that departments are allowed at this site
                    If _comodFiles.Depts.IndexOf(ToFix.Items(x).SiteInfo(SiteCode).Departments(y).ToString) = -1 Then
                        'invalid dept, remove it
                        outNumRemoved += 1
                        ToFix.Items(x).SiteInfo(SiteCode).Departments.RemoveAt(y)
                    End If
                Next
            Else
                ' With no global departments set, every department is dropped, the same as the
                ' site level case.
                If _comodFiles.GarviDex.Departments.Count = 0 Then
                    'no GarviDex global departments, so remove all of the staff member's departments
                    outNumRemoved += ToFix.Items(x).SiteInfo(SiteCode).Departments.Count
                    ToFix.Items(x).SiteInfo(SiteCode).Departments = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
                    Continue For
                End If

                ' Walks backwards for the same reason as the site level loop.
                For y = ToFix.Items(x).SiteInfo(SiteCode).Departments.Count - 1 To 0 Step -1
                    'validate that departments are allowed by the GarviDex global departments
                    If _comodFiles.GarviDex.Departments.IndexOf(ToFix.Items(x).SiteInfo(SiteCode).Departments(y)) = -1 Then
                        'invalid dept, remove it
                        outNumRemoved += 1
                        ToFix.Items(x).SiteInfo(SiteCode).Departments.RemoveAt(y)
                    End If
                Next
            End If
        Next
    End Sub

    Public Function GetAudit(WL As ObsaTo.Core, SiteName As String, StaffId As Long, ByRef outAuditList As ObsaTo.Core.AuditList, ByRef outError As String) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New AuditRequest
        proc.SiteCode = SiteName
        proc.StaffId = StaffId
        proc.CoreApi = WL

        proc = _comodLockForm.DoProcess(Nothing, AddressOf QueryStaffAudit, proc, "", "", False, True, False)

        'stuff returned in proc here
        If proc Is Nothing Then
            ' When no request comes back, outError is left as the caller passed it.
            GetAudit = False
        ElseIf proc.IsSaved Then
            outAuditList = proc.AuditLog
            GetAudit = True
        Else
            outError = proc.ErrorMessage
            GetAudit = False
        End If
    End Function

    Public Function Read(WL As ObsaTo.Core, _
                         SiteName As String, _
                         ByRef outOrigStaff As ObsaTo.Core.StaffList, _
                         ByRef outStaffToChange As ObsaTo.Core.StaffList, _
                         ByRef outDepartments As ObsaTo.Core.Departments, _
                         ByRef outError As String, _
                         SiteGarviDex As ObsaTo.Core.GarviDexSettings, _
                         Optional OnlyReadStaffSetToThisClockPoint As Boolean = False, _
                         Optional UseClockLocations As Boolean = False, _
                         Optional ClockPointLocation As String = "", _
                         Optional KeepNonPayrollStaff As Boolean = False, _
                         Optional FixDepts As Boolean = True) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New AuditRequest
        proc.SiteCode = SiteName
        proc.CoreApi = WL

        proc = _comodLockForm.DoProcess(Nothing, AddressOf QueryStaffWithDepartments, proc, "", "", False, True, False)

        If proc Is Nothing Then
            Read = False
        ElseIf proc.IsSaved Then
            outOrigStaff = proc.OriginalStaffList
            outStaffToChange = proc.UpdatedStaffList
            outDepartments = proc.SiteDepartments

            Dim c = outOrigStaff.Items.Count - 1
            If UseClockLocations Then
                ' Counts down from the last index so that RemoveAt leaves lower indices untouched.
                ' Only the original list is filtered by clock location.
                While c >= 0
                    'Check if has location
                    If outOrigStaff.Items(c).SiteInfo(SiteName).LocNames.Contains(ClockPointLocation) Then
                        c -= 1
                    Else
                        'Remove the staffmember from the list
                        outOrigStaff.Items.RemoveAt(c)
                        c -= 1
                    End If

                End While

            End If

            If FixDepts Then
                ' Only outStaffToChange has its departments fixed, and outOrigStaff keeps what the
                ' service returned.
                FixInvalidDepartments(outStaffToChange, SiteName, outDepartments) 'TT-77 
            End If

            'TT-961 added byref departments to fixinvalid departments function, always assign allowed departments(outDepartments) to Departments object returned by read despite FixDepts setting
            outDepartments = proc.SiteDepartments

            ' Non-payroll staff are removed only when neither bureau flag is set and
            ' KeepNonPayrollStaff is False.
            If SiteGarviDex.CentralisedPayrollBureau Then
                'do not filter when this is the payroll bureau
            Else
                'filter unless viewing all non payroll staff is enabled
                'filter common non payroll staff IDs when using a centralised payroll bureau - these must be ignored
                If SiteGarviDex.ThisLocationIsPayrollBureau Then
                    'Include non payroll staff
                Else
                    If KeepNonPayrollStaff Then
                        'Include non payroll staff
                    Else
                        'Filter non payroll staff out
                        RemoveNonPayrollStaff(outOrigStaff, Nothing)
                        If OnlyReadStaffSetToThisClockPoint Then
                            ' The list to change is filtered only when reading staff set to this
                            ' clock point. Otherwise it can hold staff that the original list no
                            ' longer has.
                            RemoveNonPayrollStaff(outStaffToChange, Nothing)
                        End If

                    End If

                End If

            End If

            Return True
        Else
            outError = proc.ErrorMessage
            ' When no request comes back, outError is left unchanged, and it is set only when the
            ' service reports a failure.
            Read = False
        End If
    End Function

    Public Function ReadWithStates(WL As ObsaTo.Core, SiteName As String, ByRef outStaff As ObsaTo.Core.StaffListWithStates, ByRef outError As String) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New AuditRequest
        proc.SiteCode = SiteName
        proc.CoreApi = WL

        proc = _comodLockForm.DoProcess(Nothing, AddressOf QueryStaffWithStates, proc, "", "", False, True, False)

        If proc Is Nothing Then
            Return False
        ElseIf proc.IsSaved Then
            outStaff = proc.StaffStates
            Return True
        Else
            outError = proc.ErrorMessage
            Return False
        End If
    End Function

    Public Function ReadDetail(WL As ObsaTo.Core, SiteName As String, ExcludeStaffTerminatedBefore As Date, ByRef outStaffDetail As ObsaTo.Core.StaffDetailList, ByRef outError As String) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New AuditRequest
        proc.SiteCode = SiteName
        ' The cutoff is sent as EffectiveDate, and staff terminated before it are excluded.
        proc.EffectiveDate = ExcludeStaffTerminatedBefore
        proc.CoreApi = WL

        proc = _comodLockForm.DoProcess(Nothing, AddressOf QueryStaffDetail, proc, "", "", False, True, False)

        If proc Is Nothing Then
            Return False
        ElseIf proc.IsSaved Then
            outStaffDetail = proc.StaffDetails
            Return True
        Else
            outError = proc.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns staffs possible credentials in an HR StaffList object
    ''' </summary>
    Public Function ReadHRList(ByVal wl As ObsaTo.Core, ByVal siteName As String, ByVal excludeStaffTerminatedBefore As Date, ByRef outStaffHRList As ObsaTo.Core.HRStaffList, ByRef outError As String) As Boolean
        'use locking form to show a message to the user while the process is being performed
        Dim proc As New AuditRequest
        proc.SiteCode = siteName
        ' The cutoff is sent as EffectiveDate in the same way as ReadDetail.
        proc.EffectiveDate = excludeStaffTerminatedBefore
        proc.CoreApi = wl

        proc = _comodLockForm.DoProcess(Nothing, AddressOf QueryHrStaffList, proc, "", "", False, True, False)
        If proc Is Nothing Then
            Return False
        ElseIf proc.IsSaved Then
            outStaffHRList = proc.HrStaffList
            Return True
        Else
            outError = proc.ErrorMessage
            Return False
        End If
    End Function

End Module
End Namespace
