' Colours the store list by timesheet submission state, saves payroll submission flags, starts the
' MYOB export and checks a site list for repeated names. UpdateStoreStatus asks for ORIGINAL
' statuses for main sites, then PAYROLL statuses for main and sub sites. It matches each store
' row, through the site id in its tag, to status entries by client name. SavePayrollItems writes
' back each successful item with its submitted flag, then can rerun the startup task.
Imports ObsaTo
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

#Region "Ongoing Maintenance"

#Region "Utils"

    Protected Overridable Sub UpdateStoreStatus(TimesheetDate As Date, MainSiteList As List(Of String), MainAndSubSiteList As List(Of String))
        Dim stsListOriginals As ObsaTo.Core.TimesheetStatusList = Nothing
        Dim stsListPayrolls As ObsaTo.Core.TimesheetStatusList = Nothing

        ' The payroll query runs only when the originals query returns True. Otherwise the payroll
        ' list stays Nothing and the next check exits, leaving every row's colour unchanged.
        If (ListStatus(Me, MainSiteList, ObsaTo.Core.TimesheetType.ORIGINAL, TimesheetDate, stsListOriginals, False)) Then
            ListStatus(Me, MainAndSubSiteList, ObsaTo.Core.TimesheetType.PAYROLL, TimesheetDate, stsListPayrolls, True)
        End If

        If stsListOriginals Is Nothing OrElse stsListPayrolls Is Nothing Then Exit Sub

        For p As Integer = 0 To Me.lvwStores.Items.Count - 1
            Dim SiteId As Integer = CType(Me.lvwStores.Items(p).Tag, Integer)
            ' Statuses are matched by client name: the separate payroll name when one is set,
            ' otherwise the site name.
            Dim checkName As String = GarviDex.Sites(SiteId).SeparatePayrollForMainSite
            If (checkName = "") Then
                checkName = GarviDex.Sites(SiteId).SiteName
            End If
            'We consider mainsite and subsite to be ORIGINAL and PAYROLL respectively
            Dim blnDrawn = False
            For i As Integer = 0 To stsListOriginals.Count - 1
                Dim sts As ObsaTo.Core.TimesheetStatusDetail = stsListOriginals(i)

                If sts.Client <> checkName Then Continue For

                If sts.IsSubmitted = True Then
                    Me.lvwStores.Items(p).BackColor = Color.Green
                    blnDrawn = True
                    Exit For
                End If
            Next
            ' This loop runs even after a green match, so a store submitted in both lists ends
            ' blue. A row turns red only when neither list has a submitted entry for its name.
            For i As Integer = 0 To stsListPayrolls.Count - 1
                Dim sts As ObsaTo.Core.TimesheetStatusDetail = stsListPayrolls(i)

                If sts.Client <> checkName Then Continue For

                If sts.IsSubmitted = True Then
                    Me.lvwStores.Items(p).BackColor = Color.Blue
                    blnDrawn = True
                    Exit For
                End If
            Next
            If blnDrawn = False Then
                Me.lvwStores.Items(p).BackColor = Color.Red
            End If
        Next p
    End Sub

#End Region

    Private Sub RunMyobExport(sender As Object, e As EventArgs)
        Go(False, False, GarviDex, GlobalSettings.MYOB)
    End Sub

    Private Sub SavePayrollItems(Items As List(Of PayrollItem), SetTo As Boolean, Optional Refresh As Boolean = True)
        For x As Integer = 0 To Items.Count - 1
            Dim payroll As PayrollItem = Items(x)
            If payroll.Success Then
                ' Failed items are skipped entirely. Successful ones get the flag set before the
                ' write, so the write carries the new state.
                payroll.TimesheetToUpdate.IsSubmitted = SetTo
                Write(Me, payroll.SiteName, ObsaTo.Core.TimesheetType.PAYROLL, payroll.StartDate, False, payroll.TimesheetOrig, payroll.TimesheetToUpdate, False)
            End If
            payroll = Nothing
        Next
        ' The refresh runs once, after all writes, not once per item.
        If (Refresh = True) Then
            StartupHelpers.StartupTasks.RunStartupTask()
        End If
    End Sub

#End Region

#Region "Utils"

    Private Function IsDuplicateSite(data As List(Of String), SiteName As String) As Boolean
        Dim counter = 0
        For x = 0 To data.Count - 1
            If data(x) <> SiteName Then Continue For
            counter += 1
        Next
        ' Only exact matches are counted, so a name that appears once or not at all returns False,
        ' and two or more matches return True.
        Return counter > 1
    End Function

#End Region

End Class
End Namespace
