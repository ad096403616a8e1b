' Sorts the form's sites into three payroll status groups, then shows each group in its own list
' view with a count in the status strip. UpdateStoreStatus fetches original and payroll timesheet
' statuses for the date and runs ClassifySite on each index in _siteIndices. It keeps the
' resulting indices in three fields, which OnSiteListsRefresh can redisplay without fetching
' again. PopulateSiteList lays each group out in one to three columns. It uses
' CalculateColumnCount and FitsColumn to lower the size passed to SetNewListViewFontPaddingPoints
' until the rows fit the view height. ApplyRoundedCorners gives the main panel a rounded outline.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    ''' <summary>
    ''' Reports through the two ByRef flags, which callers must reset to False first, because this
    ''' sub only ever sets them to True. On either lookup failure it shows a message and leaves both
    ''' flags untouched.
    ''' </summary>
    Private Sub ClassifySite(site As Integer, origSubs As Core.TimesheetStatusList, paySubs As Core.TimesheetStatusList,
        ByRef notSub As Boolean, ByRef subPayNotAppr As Boolean)

        Dim actualsite As Integer = site

        If actualsite = -1 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The selected site could not be found.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim SeparatePayrollTS As String = GarviDex.Sites(site).SeparatePayrollForMainSite

        ' A non-empty SeparatePayrollForMainSite redirects the original-timesheet check to the
        ' named site. The payroll check below still uses the selected site's own name.
        If SeparatePayrollTS <> "" Then
            actualsite = GarviDex.Sites.IndexOf(SeparatePayrollTS)

            If actualsite = -1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The separate payroll site '" & SeparatePayrollTS & "' set for '" & GarviDex.Sites(site).SiteName & "' could not be found.", MsgBoxStyle.Critical, Nothing)
                Exit Sub
            End If
        End If

        ' The flag is set when any original entry for the resolved site is submitted. A Nothing
        ' list leaves it False.
        If Not origSubs Is Nothing Then

            For r As Integer = 0 To origSubs.Count - 1
                If origSubs(r).Client = GarviDex.Sites(actualsite).SiteName Then
                    If origSubs(r).IsSubmitted Then
                        notSub = True
                        Exit For
                    End If
                End If
            Next

        End If

        If Not paySubs Is Nothing Then

            For r As Integer = 0 To paySubs.Count - 1
                If paySubs(r).Client = GarviDex.Sites(site).SiteName Then
                    If paySubs(r).IsSubmitted Then
                        subPayNotAppr = True
                        Exit For
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Updates the status of the stores to submitted/waiting payroll.
    ''' </summary>
    Protected Overrides Sub UpdateStoreStatus(TimesheetDate As Date, MainSiteList As List(Of String), MainAndSubSiteList As List(Of String))

        ' New lists are made on each call, so indices from an earlier date never carry over.
        _notSubmittedIds = New List(Of Integer)
        _notSubmittedSiteIds = New List(Of Integer)
        _pendingIds = New List(Of Integer)

        Dim _origList As Core.TimesheetStatusList = Nothing
        Dim _paymentList As Core.TimesheetStatusList = Nothing

        ' Payroll statuses, which cover sub sites too, are requested only when the original-status
        ' call succeeds. Otherwise _paymentList stays Nothing and no site can land in the pending
        ' group.
        If modAPITimesheetv2_0.ListStatus(Me, MainSiteList, ObsaTo.Core.TimesheetType.ORIGINAL, TimesheetDate, _origList, False) Then
            Dim paymentListedb As Boolean = modAPITimesheetv2_0.ListStatus(Me, MainAndSubSiteList, ObsaTo.Core.TimesheetType.PAYROLL, TimesheetDate, _paymentList, True)
        End If

        For i As Integer = 0 To Me._siteIndices.Count - 1
            Dim nSub As Boolean = False
            Dim subPayNotAppr As Boolean = False

            ClassifySite(Me._siteIndices(i), _origList, _paymentList, nSub, subPayNotAppr)

            ' A submitted payroll timesheet takes precedence, so a site with both flags set goes
            ' only to _pendingIds.
            If subPayNotAppr Then
                Me._pendingIds.Add(Me._siteIndices(i))

            ElseIf nSub Then
                Me._notSubmittedIds.Add(Me._siteIndices(i))

            Else
                Me._notSubmittedSiteIds.Add(Me._siteIndices(i))

            End If

        Next

        Me.PopulateSiteList(Me.nlvReady, Me._notSubmittedIds, True)
        Me.PopulateSiteList(Me.nlvNotSubmitted, Me._notSubmittedSiteIds, False)
        Me.PopulateSiteList(Me.nlvProcessed, Me._pendingIds, False)

        Dim readyforPayroll As Integer = Me._notSubmittedIds.Count
        Dim notSubmitted As Integer = Me._notSubmittedSiteIds.Count
        Dim submittedNotintPayroll As Integer = Me._pendingIds.Count

        ' A zero count shows the bare label, while a count of 3 gives "Ready for Payroll: 3
        ' Timesheets".
        nssMain.Items(0) = "Ready for Payroll" & If(readyforPayroll = 0, "", ": " & readyforPayroll & " Timesheets")
        nssMain.Items(1) = "Not Submitted" & If(notSubmitted = 0, "", ": " & notSubmitted & " Timesheets")
        nssMain.Items(2) = "Submitted, Awaiting Approval" & If(submittedNotintPayroll = 0, "", ": " & submittedNotintPayroll & " Timesheets")

        nssMain.Refresh()

    End Sub

    Private Sub PopulateSiteList(ByRef newlv As NewListView, lst As List(Of Integer), state As Boolean)

        newlv.Items.Clear()
        newlv.Columns.Clear()

        ' CalculateColumnCount returns how many rows fit in one column at the chosen size.
        Dim columnCount As Integer = CalculateColumnCount(newlv, lst.Count)

        Dim currentColumn As Integer = 1

        ' For example, with 10 rows per column, 25 sites give 3 columns, 15 give 2 and 8 give 1.
        ' If no rows fit (0), any non-empty list gets 3 columns.
        If lst.Count > columnCount * 2 Then
            currentColumn = 3
        ElseIf lst.Count > columnCount Then
            currentColumn = 2
        End If

        For i As Integer = 0 To currentColumn - 1
            newlv.Columns.Add("", 100)
        Next

        Dim items As New List(Of AppSettings.ControlHelpers.ListItemData)

        For i As Integer = 0 To lst.Count - 1

            items.Add(New AppSettings.ControlHelpers.ListItemData(GarviDex.Sites(lst(i)).FullSiteName, lst(i), state))

        Next

        AppSettings.ControlHelpers.PopulateListView(newlv, items)

        Call newlv.AutoSizeCols()

    End Sub

    Private Function CalculateColumnCount(newlv As NewListView, itemsCount As Integer) As Integer

        Dim maximumItems As Integer = 0
        ' Tries sizes 8 down to 0 and stops at the first that fits. If none fits, it keeps the
        ' result from size 0. BeginUpdate holds off repaints while each size is applied to the
        ' real view.
        Dim itemHeight As Integer = 8

        newlv.BeginUpdate()

        While Not FitsColumn(newlv, itemHeight, itemsCount, maximumItems)
            If itemHeight = 0 Then Exit While
            itemHeight -= 1
        End While

        newlv.EndUpdate()

        Return maximumItems

    End Function

    Private Function FitsColumn(newlv As NewListView, itemHeight As Single, itemsCount As Integer, ByRef maximumItems As Integer) As Boolean

        Dim canDraw As Boolean
        Dim drawnRowHeight As Integer = 0

        Using t As New NewListView

            ' Measures on a throwaway view with one item. Drawing it to a bitmap makes it lay out
            ' so its item bounds give a real row height.
            SetNewListViewFontPaddingPoints(t, itemHeight)

            t.Columns.Add("Read")
            t.Items.Add("Read")

            Using it As New Bitmap(100, 100)

                t.DrawToBitmap(it, New Rectangle(0, 0, 100, 100))

                it.Dispose()

            End Using

            Dim drawnBounds As Rectangle = t.Items(0).GetBounds(ItemBoundsPortion.Entire)

            drawnRowHeight = drawnBounds.Height

            t.Dispose()

        End Using

        maximumItems = 0

        ' The tried size is applied to the real view on every attempt, so the last size tried is
        ' the one left in place.
        SetNewListViewFontPaddingPoints(newlv, itemHeight)

        ' A zero row height counts as fitting, with maximumItems left at 0.
        If drawnRowHeight = 0 Then
            Return True
        End If

        ' For example, a 200-pixel view with 18-pixel rows gives 11 rows. Then 22 items fit across
        ' two columns, but 23 do not.
        maximumItems = CInt(Math.Truncate(CSng(newlv.Height) / CSng(drawnRowHeight)))

        canDraw = itemsCount <= (maximumItems * 2)

        Return canDraw

    End Function

    ''' <summary>
    ''' Rebuilds the three views from the stored index lists so the layout follows the views'
    ''' current heights. Each view goes through a local because PopulateSiteList takes it ByRef, and
    ''' is then assigned back.
    ''' </summary>
    Private Sub OnSiteListsRefresh(sender As Object, e As EventArgs)

        Dim m_newnewlv As NewListView

        m_newnewlv = nlvReady
        Call PopulateSiteList(m_newnewlv, Me._notSubmittedIds, True)
        nlvReady = m_newnewlv

        m_newnewlv = nlvNotSubmitted
        Call PopulateSiteList(m_newnewlv, Me._notSubmittedSiteIds, False)
        nlvNotSubmitted = m_newnewlv

        m_newnewlv = nlvProcessed
        Call PopulateSiteList(m_newnewlv, Me._pendingIds, False)
        nlvProcessed = m_newnewlv

    End Sub

    ''' <summary>
    ''' Creates a Graphics object from the panel handle, clips the panel to a radius-16 rounded
    ''' region and draws its border. The border is magenta when the rebrand is enabled and light
    ''' grey otherwise. Finally disposes the Graphics even if drawing throws.
    ''' </summary>
    Private Sub ApplyRoundedCorners(sender As Object, e As EventArgs)

        Dim g As Graphics = Graphics.FromHwnd(nlpMain.Handle)

        Try

            SetRoundedRegion(nlpMain, 16)

            If modRebrand.ENABLE_REBRAND Then
                DrawRoundedRectangle(nlpMain, g, REBRAND_MAGENTA, 16)
            Else
                DrawRoundedRectangle(nlpMain, g, Color.FromArgb(255, 229, 229, 229), 16)
            End If

        Finally

            If g IsNot Nothing Then
                g.Dispose()
            End If

        End Try

    End Sub

End Class
End Namespace
