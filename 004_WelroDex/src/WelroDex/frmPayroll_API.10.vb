' Prepares one site's pay for a period, prints a store hours report for the ticked stores, and
' reallocates hours across ticked stores. PrepareStorePayDirectory reads the site's timesheet and
' works out which site owns its payroll. It loads that site's pay groups and rates, then runs the
' award interpreter while its progress drives the progress bar. It finishes by either replacing
' the site's payroll timesheet or building the pay file from the main site's timesheet. The shared
' GarviDex.StartingWeekDayIndex and the loaded pay group batch are changed along the way and put
' back before it returns True.
Namespace WelroDex
    Partial Public Class frmPayroll_API
        Inherits System.Windows.Forms.Form

#Region " Multiple Sites "

        ' *************************************************
        ' ****** MULTIPLE SITES ******
        ' *************************************************

        Private Function PrepareStorePayDirectory(staffvw As ObsaTo.Core.StaffList, siteno As Integer, startingOn As Date, endingOn As Date, processNow As Boolean) As Boolean
            Dim siteName As String
            Dim p As Date
            Dim tsb As ObsaTo.Core.Timesheet.DayList
            Dim previousTimesheet As ObsaTo.Core.Timesheet
            Dim processTimesheet As ObsaTo.Core.Timesheet
            Dim weekdayIndex As Integer
            Dim mainSiteIndex As Integer
            Dim colSites As List(Of String)
            Dim separateMainSiteIndex As Integer
            Dim subclubno As Integer
            Dim siteSubclub As clGarviDexSettings.clSite
            Dim timeD As AwardUtilsv2_0.modAPIAwardv2_0.Interpreter
            Dim recentTimesheetLoad As Boolean
            Dim recentTimesheet As ObsaTo.Core.Timesheet
            Dim wkarray As AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS
            Dim customAward As ObsaTo.Core.CustomisedAward
            Dim useSeparateMainSite As Boolean
            Dim sitecount As Integer

            siteName = GarviDex.Sites(siteno).SiteName

            ' Fortnightly sites that do not process weekly are keyed on startingOn; every other
            ' case uses endingOn, so a weekly site given 1st–14th works from the 14th.
            p = If(GarviDex.FortnightlyTimesheet AndAlso GarviDex.Sites(siteno).ProcessWeekly = False, startingOn, endingOn)

            tsb = New ObsaTo.Core.Timesheet.DayList
            previousTimesheet = New ObsaTo.Core.Timesheet
            processTimesheet = New ObsaTo.Core.Timesheet

            ' This early exit happens before the form is disabled or the shared week-day index is
            ' touched, so there is nothing to undo.
            If Not CentralisedReadTimesheet(Me, True, False, siteName, p, Nothing, tsb, Nothing, previousTimesheet, processTimesheet, True, False, True, True) Then
                Return False
            End If

            ' rates information
            weekdayIndex = GarviDex.StartingWeekDayIndex

            ' Defaults to the site itself; it is replaced only when the named main site is
            ' actually found, so an unknown name silently falls back to siteno.
            mainSiteIndex = siteno

            If GarviDex.Sites(siteno).SeparatePayrollForMainSite <> "" Then
                separateMainSiteIndex = GarviDex.Sites.IndexOf(GarviDex.Sites(siteno).SeparatePayrollForMainSite)
                If separateMainSiteIndex <> -1 Then
                    mainSiteIndex = separateMainSiteIndex
                End If
            End If

            colSites = New List(Of String)

            ' Gathers every site that names the main site as its separate payroll owner; the main
            ' site itself is included only if it names itself.
            For subclubno = 0 To GarviDex.Sites.Count - 1
                If GarviDex.Sites(subclubno).SeparatePayrollForMainSite = GarviDex.Sites(mainSiteIndex).SiteName Then
                    colSites.Add(GarviDex.Sites(subclubno).SiteName)
                End If
            Next

            siteSubclub = GarviDex.Sites(mainSiteIndex)

            ' The main site's pay group batch stays loaded until it is reset with an empty batch
            ' name near the end.
            _comodSerialise.CentralisedReadPayGroups(siteSubclub.PayGroupBatch)

            ' store the base details for multi pay details access
            processTimesheet.PayGroups = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(Groups.GetPayGroupAt(p))

            ' check to see if this site is set a ss date.  If yes, then use this index to load day offset values
            If GarviDex.Sites(siteno).OverrideStartingWeekDayIndexPlusOne > 0 Then
                ' The override is stored as index plus one so that 0 means none; a value of 3 sets
                ' the shared index to 2, and weekdayIndex holds the value to restore.
                GarviDex.StartingWeekDayIndex = GarviDex.Sites(siteno).OverrideStartingWeekDayIndexPlusOne - 1
            End If

            If processNow Then
                ' Rates are refreshed only when processNow is set, using the multi pay details
                ' read for the main site rather than the current site.
                Dim payDetailsBase As ObsaTo.Core.PayDetails = Nothing
                Dim payDetailsMulti As ObsaTo.Core.PayDetails = Nothing

                ReadPayDetailsAPI2_0(Me, siteSubclub.SiteName, payDetailsBase, payDetailsMulti, False)

                TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffAndUpdateRates(processTimesheet, staffvw, payDetailsMulti, p, siteSubclub.SiteName)
            End If

            ' The form stays disabled until UnlockForm runs on one of the two exit paths below.
            Me.Enabled = False
            pnlProgress.Visible = True

            lblProcess.Text = "Processing " & GarviDex.Sites(siteno).FullSiteName & "..."
            lblProcess.Refresh()

            timeD = New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(processTimesheet)

            AddHandler timeD.ProgressChanged, AddressOf OnProgressChanged

            ' Without fortnightly timesheets this is always True; with them it follows the site's
            ' ProcessWeekly flag, and GetLastTimesheet receives its negation.
            recentTimesheetLoad = If(GarviDex.FortnightlyTimesheet, GarviDex.Sites(siteno).ProcessWeekly, True)

            recentTimesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(BridaToAPIv2_0, siteName, p, Not recentTimesheetLoad, "")

            wkarray = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(BridaToAPIv2_0,
                p,
                processTimesheet.EndDate,
                False,
                GarviDex.ThisLocationIsPayrollBureau,
                siteName,
                recentTimesheetLoad,
                processTimesheet.PayGroups,
                "",
                "")

            ' The award comes from the timesheet or the server, with the empty-named batch's award
            ' supplied as the argument.
            customAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(processTimesheet, CustomisedAwardBatches.Items("").CustomisedAward)

            timeD.AllocateAllPaidShiftsToPayMinutes(Me, siteName, staffvw, p, True,
                                                    recentTimesheet, Nothing, wkarray, False, recentTimesheetLoad, customAward, False, False, False)

            If GarviDex.EnablePayroll Then
                Dim staffDetails As ObsaTo.Core.StaffDetailList = Nothing

                ' Staff details are read as at one week before p; on failure every earlier change
                ' is undone: handler, panel, form lock and week-day index.
                If Not StaffUtilsv2_0.modAPIStaffv2_0.ReadDetail(Me, siteName, p.AddDays(-7), staffDetails, True) Then
                    RemoveHandler timeD.ProgressChanged, AddressOf OnProgressChanged
                    pnlProgress.Visible = False
                    UnlockForm(Me, True, False)
                    GarviDex.StartingWeekDayIndex = weekdayIndex
                    Return False
                End If

                TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaffDetail(processTimesheet, staffvw, staffDetails)
            End If

            RemoveHandler timeD.ProgressChanged, AddressOf OnProgressChanged

            pnlProgress.Visible = False

            useSeparateMainSite = False

            ' Marks whether any site points at this site as its payroll main site.
            For sitecount = 0 To GarviDex.Sites.Count - 1
                If GarviDex.Sites(sitecount).SeparatePayrollForMainSite = GarviDex.Sites(siteno).SiteName Then
                    useSeparateMainSite = True
                    Exit For
                End If
            Next

            ' Only a standalone site, which neither points elsewhere nor is pointed at, has its
            ' payroll timesheet replaced directly; otherwise the pay file is built from the main
            ' timesheet for colSites.
            If GarviDex.Sites(siteno).SeparatePayrollForMainSite = "" AndAlso Not useSeparateMainSite Then
                FillDayShifts(p, recentTimesheetLoad, processTimesheet, tsb)

                TimesheetUtilsv2_0.modAPITimesheetv2_0.Replace(Me, siteSubclub.SiteName, ObsaTo.Core.TimesheetType.PAYROLL, processTimesheet, False)
            Else
                CentralisedCreateAndUploadPayFileFromMainTsh_API(Me, colSites, staffvw, processTimesheet, mainSiteIndex, siteno, False)
            End If

            UnlockForm(Me, True, False)

            siteSubclub = Nothing

            ' rates information
            GarviDex.StartingWeekDayIndex = weekdayIndex

            _comodSerialise.CentralisedReadPayGroups("")

            Return True

        End Function


        ''' <summary>
        ''' Called by the interpreter; the value must lie within the bar's Minimum to Maximum range,
        ''' or setting it throws.
        ''' </summary>
        Private Sub OnProgressChanged(percentage As Integer)
            pbrProgress.Value = percentage
            pbrProgress.Refresh()
        End Sub

#End Region

        ''' <summary>
        ''' Builds store hours print data for the ticked stores, keyed by each item's Text and its
        ''' Tag index, and shows it in a modal print options dialog.
        ''' </summary>
        Private Sub PrintSelectedStores(sender As Object, e As EventArgs)
            Dim rptname As String
            Dim r As clPrintData
            Dim sitenamecollection As List(Of String)
            Dim listOfSelectedIndexes As List(Of Integer)
            Dim selectedCount As Integer
            Dim chkno As Integer
            Dim pickedDate As Date
            Dim endingOn As Date
            Dim frm As Form

            rptname = ""

            r = New clPrintData

            sitenamecollection = New List(Of String)
            listOfSelectedIndexes = New List(Of Integer)

            For selectedCount = 0 To lvwStores.CheckedItems.Count - 1
                sitenamecollection.Add(lvwStores.CheckedItems(selectedCount).Text)
                listOfSelectedIndexes.Add(CInt(lvwStores.CheckedItems(selectedCount).Tag))
            Next

            ' The lists are filled first but stay unused when nothing is ticked.
            If lvwStores.CheckedItems.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please choose at least one store to print.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            For chkno = 0 To lvwStores.CheckedItems.Count - 1
                ' A single red-marked store blocks the whole print.
                If lvwStores.CheckedItems(chkno).BackColor = Color.Red Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot print because the store " & lvwStores.CheckedItems(chkno).Text & " has an error (marked in red).", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            Next

            ' Formatting with the short date pattern and converting back drops the time of day
            ' from the picker value.
            pickedDate = CDate(Format(dtpEndingOn.Value, "d"))
            ' Subtracting 13 days makes this date and the picked date span 14 days inclusive; a
            ' pick of the 28th gives the 15th.
            endingOn = pickedDate.AddDays(-13)

            ' If the builder reports failure, no dialog is shown.
            If Not AccrualReports.AccrualComparers.BuildSitePrintData(Me, r, Now, rptname, sitenamecollection, listOfSelectedIndexes, endingOn) Then
                Exit Sub
            End If

            frm = New DepartmentPrinting.PrintOptionsForm("Store Hours Report", "Store Hours By Site", rptname, r, New ObsaTo.Core.CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)

            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

            ' The dialog is modal, so it is only disposed after the user closes it.
            CType(frm, DepartmentPrinting.PrintOptionsForm).ShowDialog()

            frm.Dispose()

        End Sub

        ''' <summary>
        ''' Collects the Tag indexes of at least two ticked stores and hands them to
        ''' DoReallocateCrossStoreHours, aborting if any of them is marked red.
        ''' </summary>
        Private Sub btnReallocate_Click(sender As Object, e As EventArgs) Handles btnReallocate.Click
            Dim staffindex As List(Of Integer)
            Dim chkno As Integer
            Dim success As Boolean

            If lvwStores.CheckedItems.Count < 2 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You must choose at least two store to do reallocation.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            Else
                staffindex = New List(Of Integer)

                For chkno = 0 To lvwStores.CheckedItems.Count - 1
                    ' The check runs inside the collecting loop, so a red store stops everything
                    ' before any reallocation starts.
                    If lvwStores.CheckedItems(chkno).BackColor = Color.Red Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Cannot reallocate because the store " & lvwStores.CheckedItems(chkno).Text & " has an error (marked in red).", MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If

                    staffindex.Add(CInt(lvwStores.CheckedItems(chkno).Tag))
                Next

                ' The wait cursor only covers the reallocation call and is cleared whether or not
                ' it succeeds.
                Me.UseWaitCursor = True

                ' reallocate total hours
                success = Me.DoReallocateCrossStoreHours(staffindex)

                Me.UseWaitCursor = False
                Me.UseWaitCursor = False

                ' On failure no completion message is shown.
                If Not success Then
                    Exit Sub
                End If

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Reallocation has completed.  You will need to redo the award breakup (if any), recreate payment file (if required) and print payadvice (if required), due to the changes in the total hours.", MsgBoxStyle.OkOnly, Nothing)
            End If
        End Sub

    End Class
End Namespace
