Imports System.ComponentModel.TypeConverter

Imports WelroDex.clGeneral
Imports WelroDex.clLeave

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Public WithEvents tipMain As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Setting a non-empty code loads that employee's leave between StartDate and EndDate, so
    ''' LeaveDates, LeaveRequests and both dates must be set first.
    ''' </summary>
    Public Property StaffCode() As String
        Get
            Return mStaffCode

        End Get
        Set(ByVal value As String)
            mStaffCode = value

            'put all dates into leave dates
            Dim staffLeave As List(Of clsLeaveDates.clsLeaveDate) = Nothing
            If mStaffCode <> "" Then
                staffLeave = LeaveDates.getLeaveFromStaffAndDate(mStaffCode, StartDate, EndDate)
            End If


            ' A null or empty result leaves LeaveRequests and LastPayDate2 holding whatever the
            ' previous employee left there.
            If staffLeave IsNot Nothing AndAlso staffLeave.Count > 0 Then
                'ensure the leave req array is empty again
                LeaveRequests.Clear()
                For Each leave As clsLeaveDates.clsLeaveDate In staffLeave
                    ' Dates marked for deletion are skipped, so they never reach LeaveRequests.
                    If leave.DeleteThisDate = False Then
                        Dim leaveReq As clLeaveReq = New clLeaveReq
                        leaveReq.Date = leave.getDateOfLeave
                        LeaveRequests.Add(leaveReq)
                    End If
                Next

                ' If every returned date was marked for deletion, the list stays empty and
                ' LastPayDate2 keeps its earlier value.
                If LeaveRequests.Count > 0 Then
                    ' This takes the first kept date in the order getLeaveFromStaffAndDate
                    ' returned them.
                    LastPayDate2 = LeaveRequests(0).Date
                End If
            End If
        End Set
    End Property

    Public Property PortalLeaveRequestId As String
        Get
            Return DeptCode
        End Get
        Set(ByVal value As String)
            DeptCode = value
        End Set
    End Property

End Class
End Namespace
