' Publishes roster changes and checks whether public holidays need refreshing, and also holds many
' small Object-typed wrappers that cast their arguments and forward to framework or application
' calls. PublishRosterChanges looks up the session user's site record. On first publication it may
' swap the new roster for one read from a leave template, then hands both rosters to
' clRosterPublishHelper and sends a diff only when shifts changed. ShouldRefreshPubHols reloads
' holidays into the shared _comodFiles.PubHols collection, per area or once, and looks for an
' entry at least a year ahead. The wrappers cast their arguments, so an argument of another type
' fails at the cast.
Imports WelroDex
Imports ObsaTo.Core

Namespace App
Partial Module RosterHelpers

    Public Sub PublishRosterChanges(ByVal NewRoster As Roster, ByVal OldRoster As Roster, ByVal ChangeTypes As List(Of String))
        ' A Nothing site record skips all publishing, because the If below tests for it before
        ' touching any of its fields.
        Dim SiteInfo As WelroDex.cls_WlCustomerSitesList = modSportal.GetSportalSiteRec(WelroDex.Cloud.Session.modSession.Username)
        'check that this site actually has publishing turned on because it bloody well doesn't some times
        If SiteInfo IsNot Nothing AndAlso YNToBool(SiteInfo.EnablePubchange) Then

            'for first publication of this period
            'check if there is any leave templates for the target period. If yes, prep the new roster with the shifts from the leave template.
            'this is to prevent a site entering leave for a period, then publishing a change back to normal and removing their sportal visible leave links
            If _comodFiles.SiteSettings.Portal.CompareLveTplOnFirstPub AndAlso _comodFiles.SiteSettings.LeaveTemplate.Use AndAlso NewRoster IsNot Nothing AndAlso Not RosterUtilsv2_0.modAPIRosterv2_0.Published(NewRoster) AndAlso OldRoster IsNot Nothing Then
                ' The template read covers the same date range as the new roster.
                Dim tplStartDate As DateTime = NewRoster.StartDate
                Dim tplEndDate As DateTime = NewRoster.EndDate
                ' The flag is the negation of the FortnightlyRoster setting. When the setting is
                ' False, the week step below is 7 days and the template name uses "Fort"; when it
                ' is True, the step is 14 and the name uses "Week".
                Dim fortnightlyRoster As Boolean = Not _comodFiles.GarviDex.FortnightlyRoster
                'get the relative index of the 2 weeks this roster represents to the leave template
                Dim tplStartIndex As Integer = CInt((((tplStartDate - _comodFiles.SiteSettings.LeaveTemplate.StartDate).Days) / If(fortnightlyRoster, 7, 14)) Mod _comodFiles.SiteSettings.LeaveTemplate.WeekCount + 1)
                Dim moddedTplRoster As Roster = Nothing
                ' Only when Read reports success does the template-based roster replace NewRoster.
                ' From then on the helper diffs the old roster against that roster, not the one
                ' the caller passed in.
                If RosterUtilsv2_0._Template.modAPITemplate.Read(Nothing, WelroDex.Cloud.Session.modSession.Username, tplStartDate, tplEndDate, "Template" & If(fortnightlyRoster, "Fort", "Week") & tplStartIndex, _comodFiles.StaffAPI, Nothing, moddedTplRoster, True) Then
                    NewRoster = moddedTplRoster
                End If
            End If

            ' The departments flag is True only when departments are in use and at least one
            ' exists.
            Dim helper As New clRosterPublishHelper(WelroDex.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0,
                                                    NewRoster, OldRoster, YNToBool(SiteInfo.TreatFirstPubasPubchange), ChangeTypes, False) 'first time pub will usually be for a whole year

            ' SendDiff is called only when the helper finds changed shifts, so an unchanged roster
            ' sends nothing.
            If helper.HasChangedShifts() Then
                helper.SendDiff()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True and sets Msg when holidays do not reach a year past today. On every False path
    ''' Msg is left as the caller passed it.
    ''' </summary>
    Public Function ShouldRefreshPubHols(ByRef Msg As String) As Boolean
        Dim Result As Boolean
        Dim NoGroupHols As Boolean
        Dim HolFound As Boolean
        Dim MissingAreas As String

        Dim YrDate_Renamed As DateTime
        Dim i As Integer
        Dim j, k As Integer
        Dim StartDay As Integer
        Dim EndDay As Integer

        NoGroupHols = True
        ' The current time is captured once and used as the reference date in the non-area branch.
        YrDate_Renamed = Now

        ' With pay group batches in use the holiday check always runs. Otherwise it is skipped
        ' when the group in effect now has no public holidays.
        If _comodFiles.GarviDex.UsePayGroupBatches Then
            NoGroupHols = False
        Else
            NoGroupHols = HasNoPubHols(_comodFiles.Groups.At(YrDate_Renamed))
        End If

        If NoGroupHols Then
            Result = False
        Else
            HolFound = False
            ' Area mode reloads _comodFiles.PubHols once per area, so after the loop that
            ' collection holds the last area's holidays.
            If _comodFiles.GarviDex.SeparatePubHolsByArea Then
                MissingAreas = ""
                For i = 0 To _comodFiles.GarviDex.Areas.Count - 1
                    HolFound = False
                    _comodSerialise.ReadPubHols(Nothing, _comodFiles.GarviDex.Areas.Item(i), False, False, False, False, True)
                    ' With no entries this is -1, the inner loop does not run, and the area is
                    ' counted as missing.
                    StartDay = CountPubHolEntries(_comodFiles.PubHols) - 1
                    'check if days found a year ahead
                    For j = 0 To StartDay
                        ' Both dates go through ToShortDateString and ParseDate, which drops the
                        ' time of day. A match is any entry where CompareDates returns zero or
                        ' more against the date one year from now.
                        If CompareDates(ParseDate(_comodFiles.PubHols.Item(j).DateValue.ToShortDateString), ParseDate(Now.AddYears(1).ToShortDateString)) >= 0 Then
                            HolFound = True
                            Exit For
                        End If
                    Next
                    If Not HolFound Then
                        ' Each missing area's name is appended along with the text of message
                        ' 4824.
                        MissingAreas = CStr(ConcatThreeStrings(MissingAreas, _comodFiles.GarviDex.Areas.Item(i), StringTable.StringTable.GetMessageText(4824)))
                    End If
                Next

                If MissingAreas = "" Then
                    Result = False
                ElseIf _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        Msg = StringTable.StringTable.GetMessageText(840642) & MissingAreas
                        Result = True
                    Else
                        Result = False
                    End If
                Else
                    Msg = StringTable.StringTable.GetMessageText(840642) & MissingAreas
                    Result = True
                End If
            Else
                ' Non-area mode reads a single holiday list with different flags from the per-area
                ' read.
                _comodSerialise.ReadPubHols(Nothing, "", False, False, False, True, True)
                EndDay = CountPubHolEntries(_comodFiles.PubHols) - 1
                'check if days found a year ahead
                For k = 0 To EndDay
                    ' The holiday date here is converted with CDate, not ParseDate, and compared
                    ' against a year after the captured YrDate_Renamed.
                    If CompareDates(CDate(_comodFiles.PubHols.Item(k).DateValue.ToShortDateString), ParseDate(YrDate_Renamed.AddYears(1).ToShortDateString)) >= 0 Then
                        HolFound = True
                        Exit For
                    End If
                Next

                If HolFound Then
                    Result = False
                ElseIf _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        Msg = "This location has no Holidays configured for this Period."
                        Result = True
                    Else
                        Result = False
                    End If
                Else
                    Msg = "This location has no Holidays configured for this Period."
                    Result = True
                End If
            End If
        End If

        Return Result
    End Function

    Friend Function RemoveDelegate(ByVal source As Object, ByVal value As Object) As Object
        ' Delegate.Remove removes the last occurrence of value's invocation list from source. It
        ' returns Nothing when nothing remains.
        Return [Delegate].Remove(CType(source, [Delegate]), CType(value, [Delegate]))
    End Function

    Friend Function GetListCount(ByVal list As Object) As Integer
        ' The argument must be a List(Of String), otherwise the cast throws InvalidCastException.
        Return CType(list, List(Of String)).Count
    End Function

    Friend Function GetListBoxItems(ByVal listBox As Object) As Object
        Return CType(listBox, ListBox).Items
    End Function

    Friend Function AddListBoxItem(ByVal items As Object, ByVal item As Object) As Integer
        ' Returns the index at which the item was added.
        Return CType(items, ListBox.ObjectCollection).Add(item)
    End Function

    Friend Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        ' Text compares case-insensitively and Binary compares by character code. The result is
        ' -1, 0 or 1.
        Return StrComp(CStr(left), CStr(right), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
    End Function

    Friend Function GetSplitCount(ByVal splits As Object) As Integer
        Return CType(splits, List(Of clRoster.clSplit)).Count
    End Function

    Friend Function ChooseValue(ByVal condition As Boolean, ByVal truePart As Object, ByVal falsePart As Object) As Object
        ' IIf receives both parts as arguments, so each is already evaluated whatever the
        ' condition.
        Return IIf(condition, truePart, falsePart)
    End Function

    Friend Function NegateValue(ByVal value As Object) As Object
        ' The negation is resolved at run time from the boxed value's actual type.
        Return -value
    End Function

    Friend Function LookupText(ByVal id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return CStr(first) & CStr(second)
    End Function

    Friend Function ReadPath(ByVal paths As Object, ByVal first As Object, ByVal second As Object) As Object
        Return CType(paths, clPaths)(CStr(first), CStr(second))
    End Function

    Friend Function GetOriginalLocation() As Object
        Return WelroDex.Cloud.Session.modSession.OrigLocation
    End Function

    Friend Function GetOriginalUsername() As Object
        Return WelroDex.Cloud.Session.modSession.OrigUsername
    End Function

    Friend Function IsFormOpen(ByVal form As Object) As Boolean
        ' The result is whatever SyncHelpers.LoadPayGroups returns for the form.
        Return SiteSync.SyncHelpers.LoadPayGroups(CType(form, Form))
    End Function

    Friend Sub ReadPayGroupsCentralised(ByVal area As Object)
        _comodSerialise.CentralisedReadPayGroups(CStr(area))
    End Sub

    Friend Function ConvertPayGroupsToOldFormat(ByVal payGroups As Object) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(CType(payGroups, ObsaTo.Core.PayGroups))
    End Function

    Friend Function GetSiteCount(ByVal sites As Object) As Integer
        Return CType(sites, List(Of clGarviDexSettings.clSite)).Count
    End Function

    Friend Function GetApplication() As Object
        Return My.Application
    End Function

    Friend Function GetApplicationInfo(ByVal application As Object) As Object
        Return CType(application, ApplicationServices.ApplicationBase).Info
    End Function

    Friend Function GetAssemblyName(ByVal info As Object) As Object
        Return CType(info, ApplicationServices.AssemblyInfo).AssemblyName
    End Function

    Friend Function GetClockPointLocationId() As Long
        Return _comodMain.GetClockPointLocId()
    End Function

    Friend Function ConvertDepartmentsForPrinting(ByVal settings As Object) As Object
        Return UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(CType(settings, ObsaTo.Core.UserSettings))
    End Function

    Friend Function ConvertPubHolsForPrinting(ByVal pubHols As Object) As Object
        Return PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(CType(pubHols, ObsaTo.Core.PubHols))
    End Function

    Friend Function ConvertGlobalSettingsForPrinting(ByVal settings As Object, ByVal mappings As Object, ByVal UsingXero As Boolean) As Object
        Return UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclGlobalSettingsForPrinting(CType(settings, ObsaTo.Core.UserSettings), CType(mappings, ObsaTo.Core.Mappings), UsingXero)
    End Function

    Friend Sub ApplyPastelColours()
        _comodSerialise.PastelliseColours()
    End Sub

    Friend Function ConvertPayLevelsForPrinting(ByVal payDetails As Object) As Object
        Return PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclPayLevelsForPrinting(CType(payDetails, ObsaTo.Core.PayDetails))
    End Function

    Friend Function ConvertQualificationsForPrinting(ByVal payDetails As Object) As Object
        Return PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclQualificationsForPrinting(CType(payDetails, ObsaTo.Core.PayDetails))
    End Function

    Friend Function ConvertQualificationForPrinting(ByVal payDetails As Object) As Object
        Return PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclQualificationForPrinting(CType(payDetails, ObsaTo.Core.PayDetails))
    End Function

    Friend Function IsFormDisplayed(ByVal form As Object) As Boolean
        ' The result is whatever SyncHelpers.ShowTimesheetSettings returns for the form.
        Return SiteSync.SyncHelpers.ShowTimesheetSettings(CType(form, Form))
    End Function

    Friend Function GetAllScreens() As Object
        Return Screen.AllScreens
    End Function

    Friend Function GetWorkingArea(ByVal screenObject As Object) As Rectangle
        ' WorkingArea excludes taskbars and docked windows.
        Return CType(screenObject, Screen).WorkingArea
    End Function

    Friend Function GetControlWidth(ByVal control As Object) As Integer
        Return CType(control, Control).Width
    End Function

    Friend Function RoundValue(ByVal value As Double) As Double
        ' Math.Round rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
        Return Math.Round(value)
    End Function

    Friend Function GetControlHeight(ByVal control As Object) As Integer
        Return CType(control, Control).Height
    End Function

    Friend Sub SetControlBounds(ByVal control As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        ' Only the bounds flagged in specified are applied. The other arguments are ignored.
        CType(control, Control).SetBounds(x, y, width, height, specified)
    End Sub

    Friend Function ShowFormDialog(ByVal form As Object) As DialogResult
        ' Blocks until the form closes, then returns its DialogResult.
        Return CType(form, Form).ShowDialog()
    End Function

    Friend Sub RefreshControl(ByVal control As Object)
        CType(control, Control).Refresh()
    End Sub

    Friend Sub HideControl(ByVal control As Object)
        CType(control, Control).Hide()
    End Sub

    Friend Function SerialiseToJson(ByVal value As Object, ByVal names As Object) As Object
        Return ObsaTo.Core.JSONSerialise(value, CType(names, String()))
    End Function

    Friend Function GetRosterPath(ByVal paths As Object, ByVal first As Object, ByVal second As Object) As Object
        Return CType(paths, clPaths).Roster(CStr(first), CStr(second))
    End Function

    Friend Function GetHost() As Object
        Return WelroDex.Cloud.Session.modSession.Host
    End Function

    Friend Function GetApplicationSetting() As Object
        Return My.Computer
    End Function

    Friend Function GetFileSystem(ByVal computer As Object) As Object
        ' My.Computer in a Windows application derives from ServerComputer, so this cast accepts
        ' the object GetApplicationSetting returns.
        Return CType(computer, Devices.ServerComputer).FileSystem
    End Function

    Friend Function CheckFileExists(ByVal fileSystem As Object, ByVal path As Object) As Boolean
        Return CType(fileSystem, MyServices.FileSystemProxy).FileExists(CStr(path))
    End Function

    Friend Sub DeleteFileWithOptions(ByVal fileSystem As Object, ByVal path As Object, ByVal showUI As FileIO.UIOption, ByVal recycle As FileIO.RecycleOption)
        ' showUI and recycle decide whether progress dialogs appear and whether the file goes to
        ' the Recycle Bin or is deleted outright.
        CType(fileSystem, MyServices.FileSystemProxy).DeleteFile(CStr(path), showUI, recycle)
    End Sub

    Friend Sub ExitMonitor(ByVal lockObject As Object)
        ' Must run on the thread that holds the lock, otherwise Monitor.Exit throws
        ' SynchronizationLockException.
        Threading.Monitor.Exit(lockObject)
    End Sub

    Friend Function GetCurrentTime() As DateTime
        ' Returns local time, not UTC.
        Return Now
    End Function

    Friend Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Format(value, CStr(style))
    End Function

    Friend Function GetGroupAt(ByVal groups As Object, ByVal PeriodStartDate As DateTime) As Object
        ' Returns the group entry that clGroups.At selects for the given period start.
        Return CType(groups, clGroups).At(PeriodStartDate)
    End Function

    Friend Function ShowFormForDate(ByVal form As Object, ByVal periodDate As DateTime, ByVal flag As Boolean) As Object
        ' Forwards to GetSubmittedForPrinting with the form, date and flag unchanged.
        Return GetSubmittedForPrinting(CType(form, Form), periodDate, flag)
    End Function

End Module
End Namespace
