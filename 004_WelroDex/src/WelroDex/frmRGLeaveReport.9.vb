' Builds the leave report's title from the base report name, the chosen report option and the
' selected date range, and checks each selection tab before the report can proceed. Validation
' gathers its problems into messages, shows them together in one dialog and fails the tab when any
' exist. When the form loads, two separate handlers load the staff and the periods.
Imports C1.C1Zip
Imports ObsaTo.BridaToAPI
Imports ObsaTo.StaffService

Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

#Region " Event Handlers "

    ''' <summary>
    ''' Rebuilds the title as the base name, " for ", a text chosen by whichever option is checked,
    ''' then " from " start " to " end.
    ''' </summary>
    Public Sub TitleValuesChanged(Sender As Object, e As EventArgs)

        Dim ReportTitle As String
        Dim Start As String
        Dim Ended As String

        ReportTitle = Me.BaseReportName

        ' The "d MMM yyyy" pattern gives the day without a leading zero, a short month name and a
        ' four-digit year, in the current culture.
        Start = _dateRangeSelection.dtpStart.Value.ToString("d MMM yyyy")
        Ended = _dateRangeSelection.dtpEnd.Value.ToString("d MMM yyyy")

        ReportTitle &= " for "
        If CType(rdBookedLeave, RadioButton).Checked Then
            ReportTitle = ReportTitle & "name"
        ElseIf CType(rdRoster, RadioButton).Checked Then
            ReportTitle = ReportTitle & "name"
        ElseIf CType(rdPaidSplits, RadioButton).Checked Then
            ReportTitle = ReportTitle & "name"
        ElseIf CType(rdDeletedLeaveBooking, RadioButton).Checked Then
            ReportTitle = ReportTitle & "name"
        Else
            ReportTitle &= "name"
        End If

        ReportTitle = ReportTitle & " from " & Start & " to " & Ended

        Me.ReportTitle = ReportTitle

    End Sub

#End Region
#Region " Public Functions "

    ''' <summary>
    ''' Checks only the tab given by TabIndex: 0 for sites, 1 for dates, 2 for the report option;
    ''' any other index passes.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean


        Dim Info As New List(Of String)

        Dim ValidTab As Boolean = True

        'Some tabs are always OK, some only valid under certain conditions
        Select Case TabIndex

            Case 0
                If _siteListSelection(False) = 0 Then
                    Info.Add("No sites have been selected.")
                    ValidTab = False
                End If

            Case 1
                ' Equal start and end values pass, so a single-day range is allowed.
                ValidTab = (_dateRangeSelection.dtpStart.Value <= _dateRangeSelection.dtpEnd.Value)
                If Not ValidTab Then
                    Info.Add("The start date must not be after the end date.")
                    ValidTab = False
                End If

            Case 2
                ValidTab = rdBookedLeave.Checked Or rdRoster.Checked Or rdPaidSplits.Checked Or rdDeletedLeaveBooking.Checked
                If Not ValidTab Then
                    Info.Add("No options selection made.")
                    ValidTab = False
                End If

        End Select

        ' The result depends only on whether a message was collected, replacing whatever the case
        ' set.
        ValidTab = (Info.Count = 0)

        Dim sMsg As String = ""

        'Combine info into a nice string.
        For Each strMsg As String In Info
            ' Messages are joined with carriage returns, so several reasons would appear in one
            ' dialog.
            sMsg &= strMsg & vbCr
        Next
        If sMsg <> "" Then

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMsg, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return ValidTab

    End Function

#End Region

#Region " Private Functions "
    Private Sub UpdateShowShiftsEnabled(sender As Object, e As EventArgs)
        ' Checking grouping clears Show shifts, while unchecking grouping leaves it as it is.
        If chkGroupConsecutiveDays.Checked Then
            chkShowShifts.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This handler and HandlePeriodsLoad both respond to the form's Load event.
    ''' </summary>
    Private Sub HandleStaffLoad(sender As Object, e As EventArgs) Handles Me.Load
        LoadStaff()
    End Sub

    Private Sub HandlePeriodsLoad(sender As Object, e As EventArgs) Handles Me.Load
        LoadPeriods()
    End Sub


#End Region
End Class
End Namespace
