Imports System.Math
Imports System.Data.SqlClient
Imports System.Reflection
Imports SolriNia.SolriNia
Imports WelroDex.WelroDex
Imports ObsaTo.ObsaTo
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports System.Timers
Imports System.ServiceModel
Imports MemCompressor
Imports WelroDex.Reporting
Imports Renci.SshNet

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

#Region "BridaTo API v2.0 procedures"


    Public Function IsInDepartment( _
                                               stfUse As ObsaTo.Core.StaffList, _
                                               SiteCode As String, _
                                               StaffCode As String, _
                                               Department As String, _
                                               Depts As ObsaTo.Core.Departments _
                                                ) As Boolean
        Dim x As Integer
        ' Every item whose Code matches is passed on; the loop does not stop at the first match.
        For x = 0 To stfUse.Items.Count - 1
            If stfUse.Items(x).Code = StaffCode Then
                _StaffListItem.modAPIStaffListItem.IsInDepartment(stfUse.Items(x), SiteCode, Department, Depts)
            End If
        Next


        If Depts.Items.Count > 0 Then
            ' The result comes only from the first key in Depts after the loop, not from the
            ' per-item call above. An empty Depts gives False.
            Return Department = Depts.Items.Keys(0)
        Else
            Return False
        End If

    End Function

    Public Function IsInDepartment( _
                                               stfUse As ObsaTo.Core.StaffList, _
                                               SiteCode As String, _
                                               StaffCode As String, _
                                               Department As List(Of String), _
                                               SiteGarviDex As clGarviDexSettings _
                                                ) As Boolean

        'Is this staff member in any of the departments?
        'Or, if the department list is empty, is anyone selected?
        If Department Is Nothing OrElse Department.Count = 0 Then Return True

        'Made a selected list - are they in this department?
        Dim bInSelection As Boolean = False
        For x As Integer = 0 To Department.Count - 1
            ' This first pass only checks that some selected department exists in the site's
            ' Departments list. If none does, the answer is False without looking at the staff
            ' list.
            If SiteGarviDex.Departments.IndexOf(Department(x)) <> -1 Then
                bInSelection = True
                Exit For
            End If
        Next

        'No?  They are not in any of the selected departments - they can't
        'possibly be here if the staff isn't in this department!
        If Not bInSelection Then Return False


        'Hmm... we have at least one selected department and
        'we've checked and the employee is in at least one department; 
        'maybe it's this department?

        bInSelection = False
        For x As Integer = 0 To stfUse.Items.Count - 1
            ' If no item has this code, bInSelection stays False, so False is
            ' returned at the end.
            If stfUse.Items(x).Code = StaffCode Then
                'Aha! Is that one also in this list, too?
                For x2 As Integer = 0 To Department.Count - 1
                    bInSelection = _StaffListItem.modAPIStaffListItem.IsInDepartment(stfUse.Items(x), SiteCode, Department(x2), SiteGarviDex)
                    If bInSelection Then
                        Return bInSelection
                    End If
                Next
            End If
        Next
        Return bInSelection
    End Function

    Public Function GetAudit(Form As Form, SiteName As String, StaffId As Long, ByRef outAuditList As ObsaTo.Core.AuditList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        'Name of the site



        Dim oProcessParameters As New AuditRequest

        oProcessParameters.SiteCode = SiteName
        oProcessParameters.StaffId = StaffId
        oProcessParameters.CoreApi = BridaToAPIv2_0


        Dim oAccessResults As AuditRequest


        oAccessResults = CType(DoProcess(Form, AddressOf QueryStaffAudit, oProcessParameters, "", "", False, ReEnableControlsOnSuccess, False), AuditRequest)

        ' A Nothing result gives False with no message here, and outAuditList is left as the
        ' caller passed it.
        If oAccessResults Is Nothing Then
            Return False
        Else
            If Not oAccessResults.IsSaved Then
                ' The message box is owned by Form and titled with the application's title.
                MessageBox.Show(Form, oAccessResults.ErrorMessage, My.Application.Info.Title)
                Return False
            End If
        End If


        ' outAuditList is set only on success, so callers must check the return value before using
        ' it.
        outAuditList = oAccessResults.AuditLog

        Return True

    End Function


#End Region

End Module
End Namespace
