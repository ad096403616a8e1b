' Holds cached pending leave and unavailability request totals for this form. Each total refreshes
' whenever its property is read. Reading either property calls RefreshRequestCounts, which asks
' ShouldReload whether to query modSportal.NumberOf_RequestsPending. If not, the cached totals are
' returned unchanged. The setters write the cache directly.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Protected WithEvents pnlcompreqcheckboxes As System.Windows.Forms.Panel
    Protected WithEvents chkSelectAllRequestsOld As System.Windows.Forms.CheckBox
    Protected WithEvents btnPrintStaffOnLeave As System.Windows.Forms.Button
    Protected WithEvents chkShowByDay As System.Windows.Forms.CheckBox
    Protected WithEvents chkExpAllStaff As System.Windows.Forms.CheckBox
    Protected WithEvents chkShowRequestsGrid As System.Windows.Forms.CheckBox

    Private _ShowROS As Boolean

    ''' <summary>
    ''' Returns True in this class. Derived forms can override it.
    ''' </summary>
    Public Overridable Function IgnoreDeptRestrictions() As Boolean
        IgnoreDeptRestrictions = True
    End Function

    ''' <summary>
    ''' A value assigned through the setter is kept across a read only when no reload happens or
    ''' _leaveBookingEnabled is False. Otherwise the next read replaces it with a fresh query
    ''' result.
    ''' </summary>
    Public Property LeaveRequestCount() As Integer
        Get
            RefreshRequestCounts()
            Return _leaveRequestTotal
        End Get
        Set(ByVal value As Integer)
            _leaveRequestTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors LeaveRequestCount, except that AvailabilityOff decides whether an assigned value is
    ''' overwritten on read.
    ''' </summary>
    Public Property UnavailabilityRequestCount() As Integer
        Get
            RefreshRequestCounts()
            Return _unavailabilityRequestTotal
        End Get
        Set(ByVal value As Integer)
            _unavailabilityRequestTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Reload only when IsSiteDisabled is set and _leaveBookingEnabled or AvailabilityOff is set; otherwise
    ''' both totals keep their last values.
    ''' </summary>
    Private Function ShouldReload() As Boolean
        If IsSiteDisabled Then
            If _leaveBookingEnabled Then
                Return True
            Else
                Return AvailabilityOff
            End If
        Else
            Return False
        End If
    End Function

    Private Sub RefreshRequestCounts()
        If ShouldReload() Then
            DateDiff(DateInterval.Minute, _lastRefreshTime, Now)
            ' Each total is reloaded only under its own flag, so with only _leaveBookingEnabled set the
            ' unavailability total stays as last assigned.
            If _leaveBookingEnabled Then
                ' Both flags are passed to the query along with the request type, so the count can
                ' depend on them as well as on the type.
                _leaveRequestTotal = modSportal.NumberOf_RequestsPending(modSportal.eRequestsTypes.LeaveRequests, _leaveBookingEnabled, AvailabilityOff)
            End If
            If AvailabilityOff Then
                _unavailabilityRequestTotal = modSportal.NumberOf_RequestsPending(modSportal.eRequestsTypes.AvailabilityRequests, _leaveBookingEnabled, AvailabilityOff)
            End If
            ' ShouldReload returning True means at least one flag is set, so reaching here always
            ' means at least one total was just requeried.
            _lastRefreshTime = Now
        End If
    End Sub

End Class
End Namespace
