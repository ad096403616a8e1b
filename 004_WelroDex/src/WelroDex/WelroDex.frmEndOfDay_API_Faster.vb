Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

    Private Sub HandleFormShown(sender As Object, e As EventArgs)
        If IsFormUnavailable(Me) Then
            Return
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Return
        End If

        ' Open from the first date whose timesheet is still unsubmitted.
        ProcessShown(True, True, ToShownDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, True)))
    End Sub

    Public Sub BlockCallsToRefreshMe()
        _isLoaded = True
    End Sub

    Public Sub UnblockCallsToRefreshMe(ByVal AndThenCallRefreshMe As Boolean, ByVal DoFillCostSubmitted As Boolean)
        ' Clear the flag before refreshing, so a refresh that checks it is not blocked.
        _isLoaded = False

        If AndThenCallRefreshMe Then
            RefreshMe(DoFillCostSubmitted)
        End If
    End Sub

    ''' <summary>A form already closing or closed is not processed on Shown.</summary>
    Private Shared Function IsFormUnavailable(ByVal form As Form) As Boolean
        Return form.IsDisposed OrElse form.Disposing
    End Function

    ''' <summary>The date the form opens on: the first unsubmitted timesheet date, today when there is none.</summary>
    Private Shared Function ToShownDate(ByVal firstUnsubmitted As Object) As Date
        If firstUnsubmitted Is Nothing OrElse IsDBNull(firstUnsubmitted) Then Return Date.Today
        Return CDate(firstUnsubmitted)
    End Function
End Class
End Namespace
