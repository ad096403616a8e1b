' Builds the excessive-leave report's title from its date range, and checks each tab's inputs
' before the user can move on. TitleValuesChanged has an event-handler signature and rewrites
' ReportTitle from BaseReportName and both date pickers. ValidTabInfo checks one tab index,
' collects every problem it finds into a single exclamation dialog, and returns False when any
' problem exists.
Imports C1.C1Report


Imports ObsaTo
Imports System.Collections

Namespace WelroDex
Partial Public Class frmRGExcessiveLeave
    Inherits frmRGBaseReport

#Region "Report Generation Routine"


    Public Sub TitleValuesChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim stringLine3 As String
        Dim StringLine2 As String
        Dim stringLine1 As String
        Dim DateTime1 As DateTime

        stringLine1 = BaseReportName
        DateTime1 = dtpStartDate.Value

        ' The format gives the day with no leading zero, the full month name, a comma and a
        ' four-digit year.
        StringLine2 = DateTime1.ToString("d MMMM, yyyy")

        DateTime1 = dtpEndDate.Value

        stringLine3 = DateTime1.ToString("d MMMM, yyyy")

        ' The title ends up as "<BaseReportName> - <start> to <end>".
        stringLine1 = stringLine1 & " - " & StringLine2 & " to " & stringLine3

        ReportTitle = stringLine1


    End Sub

    Private Sub ForwardSiteGridChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passes Nothing for both arguments, so SiteGridChanged gets no sender or event data from
        ' this relay.
        SiteGridChanged(Nothing, Nothing)
    End Sub

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        ValidTabInfo = True

        Dim strErr As String
        Dim strerr2 As String

        Dim strAllerrs As New Collections.Generic.List(Of String)

        Select Case TabIndex
            Case 0

                If _siteSelection(False) = 0 Then
                    strAllerrs.Add("At least one site needs to be selected.")
                    ValidTabInfo = False
                End If

            Case 1

                If chkLeaveCodes.CheckedItems.Count = 0 Then
                    strAllerrs.Add("At least one leave code needs to be selected.")
                    ValidTabInfo = False
                End If

                ' This overwrites the False set for missing leave codes, but the missing-code
                ' message still fails the tab through the count check below.
                ValidTabInfo = rdBookedLeave.Checked Or Me.rdRoster.Checked Or Me.rdPaidSplits.Checked

                If Not ValidTabInfo Then
                    strAllerrs.Add("Rosters currently only supports shift splitting in Paid time.")
                    ValidTabInfo = False
                End If

            Case 2

                ValidTabInfo = dtpStartDate.Value <= dtpEndDate.Value

                If Not ValidTabInfo Then
                    strAllerrs.Add("Date Error.  Start Date must be earlier or equal to end date.")
                    ValidTabInfo = False
                End If

        End Select

        ' The result depends only on the collected messages, and indexes other than 0 to 2 always
        ' pass.
        ValidTabInfo = strAllerrs.Count = 0

        strErr = ""

        For Each strerr2 In strAllerrs

            ' Each message gets its own line in the dialog.
            strErr = strErr & strerr2 & vbCrLf

        Next

        If strErr <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strErr, MsgBoxStyle.Exclamation, Nothing)
        End If

End Function


#End Region

End Class
End Namespace
