' Helpers for roster screens. They show a dialog centred on a screen and turn its flags into a
' yes/no result, write a copy of a roster to disk, delete roster files under a lock, open a print
' form, and fill list views with submitted roster data. Several methods branch on
' AppSettings.ControlHelpers.CaptureInProgress to pick a different form or to add a step. The
' module state they share includes HasChanges, IsApproved, IsPrinting, SkipDelete and the
' ProgressCallback delegate.
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace App
Partial Module RosterHelpers
    ''' <summary>
    ''' Delegate that NotifyRosterChanged calls with formatted week dates; while it is Nothing no
    ''' notification happens.
    ''' </summary>
    Private ProgressCallback As DateSelectedHandler

    ''' <summary>
    ''' Returns True only when the dialog was not cancelled, did not request the login prompt and
    ''' set _proceedToApp; each earlier exit returns False.
    ''' </summary>
    Function ShowCenteredDialog(Optional ByVal owner As Form = Nothing) As Boolean
        Dim splash As MessagingLibrary.SplashForm
        If AppSettings.ControlHelpers.CaptureInProgress Then
            splash = New PrintLibrary.MainForm
        Else
            splash = New MessagingLibrary.SplashForm
        End If
        If IsPrinting Then
            ' Centring on the second screen adds the working area's offset, e.g. Left 1920, Width
            ' 1920 and a 400-wide form give X = 1920 + 760 = 2680; BoundsSpecified.Location leaves
            ' the zero width and height unused.
            Dim area As Rectangle = Screen.AllScreens(1).WorkingArea
            splash.SetBounds(CInt(area.Left + (area.Width - splash.Width) / 2), CInt(area.Top + (area.Height - splash.Height) / 2), 0, 0, BoundsSpecified.Location)
        Else
            ' The primary screen path ignores the area's Left/Top, so Width 1920 and a 400-wide
            ' form give X = 760.
            Dim primaryArea As Rectangle = Screen.AllScreens(0).WorkingArea
            splash.SetBounds(CInt((primaryArea.Width - splash.Width) / 2), CInt((primaryArea.Height - splash.Height) / 2), 0, 0, BoundsSpecified.Location)
        End If
        If owner Is Nothing Then
            ShowFormDialog(splash)
        Else
            splash.ShowDialog(owner)
        End If
        RefreshControl(splash)
        If splash._cancelled Then
            splash = Nothing
            ShowCenteredDialog = False
            Exit Function
        End If
        ' The login-prompt exit clears HasChanges without copying it into IsApproved.
        If splash._showLoginPrompt Then
            HasChanges = False
            splash = Nothing
            ShowCenteredDialog = False
            Exit Function
        End If
        ' HasChanges is copied into IsApproved before being cleared, so the value stays in
        ' IsApproved when _proceedToApp is False; on the proceed path IsApproved is reset to
        ' False.
        IsApproved = HasChanges
        HasChanges = False
        If Not splash._proceedToApp Then
            splash = Nothing
            ShowCenteredDialog = False
            Exit Function
        End If
        IsApproved = False
        HideControl(splash)
        splash = Nothing
        ShowCenteredDialog = True
    End Function

    ''' <summary>
    ''' Writes a copy of roster into the host/user roster folder, and only when capture is in
    ''' progress also writes an AutoSaveImage whose extra field depends on rosterType.
    ''' </summary>
    Sub SaveRoster(ByVal owner As Form, ByVal oldRoster As SolriNia.Core.Roster, ByVal roster As ObsaTo.Core.Roster, ByVal rosterType As modEnums.enumRosterType)
        Dim image As _comodMain.AutoSaveImage
        Dim copy As ObsaTo.Core.Roster
        ' The copy comes from APIClone when FASTER is set, otherwise from serialising roster to
        ' JSON and deserialising the result.
        If ObsaTo.Core.FASTER Then copy = ObsaTo.Core.APIClone(Of ObsaTo.Core.Roster)(roster) Else copy = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Roster)(CStr(SerialiseToJson(roster, New String() {})))
        _comodMain.WriteAPIObject(False, owner, Paths.Roster(modSession.Host, modSession.Username) & CStr(LookupText(258956)), _comodMain.rstUndoRedo.NewSaveFile(), copy, True, False, "", True)
        If Not AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub
        image = New _comodMain.AutoSaveImage(copy, New ObsaTo.Core.Roster)
        ' Only these three roster types write an image; any other value writes nothing further.
        Select Case rosterType
            Case modEnums.enumRosterType.NORMAL_ROSTER
                image.StartDate = RosterDate
                _comodMain.WriteAPIObject(False, owner, Paths.Roster(modSession.Host, modSession.Username), StringTable.StringTable.GetMessageText(780408), image, True, True, "", False)
            Case modEnums.enumRosterType.ROTATING_ROSTER
                image.RotationWeek = RotationWeek2
                _comodMain.WriteAPIObject(False, owner, Paths.Roster(modSession.Host, modSession.Username), CStr(LookupText(780436)), image, True, True, "", False)
            Case modEnums.enumRosterType.TEMPLATE
                image.TemplateName = DepartmentFilter
                ' The template image's path is built from GetHost() rather than modSession.Host.
                _comodMain.WriteAPIObject(False, owner, Paths.Roster(CStr(GetHost()), modSession.Username), CStr(LookupText(780464)), image, True, True, "", False)
        End Select
    End Sub

    ''' <summary>
    ''' SkipDelete is set even when the method then returns early, so it always reflects the last
    ''' call.
    ''' </summary>
    Sub DeleteRosterFiles(ByVal skip As Boolean)
        SyncLock [SyncLock]
            SkipDelete = skip
            If SkipDelete Then Exit Sub
            If My.Computer.FileSystem.FileExists(Paths.Roster(CStr(GetHost()), modSession.Username) & CStr(LookupText(777048))) Then
                ' Each delete sends the file to the Recycle Bin and swallows any exception, so one
                ' failed delete does not stop the remaining checks.
                Try
                    My.Computer.FileSystem.DeleteFile(Paths.Roster(modSession.Host, modSession.Username) & CStr(LookupText(777048)), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                Catch
                End Try
            End If
            If My.Computer.FileSystem.FileExists(Paths.Roster(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(777078)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(Paths.Roster(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(777078), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                Catch
                End Try
            End If
            If My.Computer.FileSystem.FileExists(Paths.Roster(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(777108)) Then
                Try
                    My.Computer.FileSystem.DeleteFile(Paths.Roster(modSession.Host, modSession.Username) & CStr(LookupText(777108)), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                Catch
                End Try
            End If
        End SyncLock
    End Sub

    Sub ShowPrintPreview(ByRef printData As clPrintData, ByRef showAll As Boolean)
        Dim stamp = Date.Now
        ' The file name is a message-table prefix followed by the current time formatted with a
        ' looked-up pattern.
        Dim fileName = StringTable.StringTable.GetMessageText(836050) & Format(stamp, CStr(LookupText(439274)))
        ' Both branches pass the same arguments; capture mode uses PrintOptionsForm, and each form
        ' is disposed once its modal dialog closes.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim optionsForm As New PayrollPrinting.PrintOptionsForm(HeaderTitle, HeaderSubtitle, CStr(LookupText(836072)), StringTable.StringTable.GetMessageText(219432), fileName, printData, showAll, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
            optionsForm.ShowDialog()
            optionsForm.Dispose()
            Exit Sub
        End If
        Dim printForm As New RosterPrinting.RosterPrintForm(HeaderTitle, HeaderSubtitle, CStr(LookupText(836072)), StringTable.StringTable.GetMessageText(219432), fileName, printData, showAll, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
        printForm.ShowDialog()
        printForm.Dispose()
    End Sub

    Sub PopulateSubmittedList(ByVal userName As String, ByVal weekStart As Date, ByVal columns As List(Of String), ByRef lvList As ListView, ByRef submitted As clSubmitted, ByVal byHours As Boolean)
        ' The pay group for weekStart is looked up on every call but is used only by the hours
        ' view.
        Dim payGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(weekStart)
        If Not byHours Then
            RosterPrinting2.RosterPrintHelper.PopulateRosterListView(userName, weekStart, submitted, columns, lvList)
        Else
            RosterPrinting2.RosterPrintHelper.PopulateHoursListView(payGroup, weekStart, submitted, columns, lvList)
        End If
    End Sub

    Sub NotifyRosterChanged(ByVal userName As String, ByVal staff As clStaff, ByVal updateList As Boolean, ByVal showDetail As Boolean, ByRef lvList As ListView, ByVal weekStart As Date, ByVal columns As List(Of String), ByVal includeAll As Boolean, ByVal currentRoster As clRoster, ByVal rosterType As modEnums.enumRosterType, ByRef submitted As clSubmitted, Optional ByVal index As Integer = 0)
        ' The list is rebuilt only when updateList is True; the progress callback below runs
        ' either way.
        If updateList Then RosterPrinting2.RosterPrintHelper.PrintRoster(userName, staff, lvList, columns, weekStart, includeAll, currentRoster, submitted, showDetail)
        Select Case rosterType
            ' Reading ProgressCallback into a local first means the delegate that is invoked is
            ' the one that was tested for Nothing; normal rosters send two formatted strings of
            ' weekStart.
            Case modEnums.enumRosterType.NORMAL_ROSTER : Dim n = ProgressCallback : If n IsNot Nothing Then n(Format(weekStart.AddDays(0), StringTable.StringTable.GetMessageText(246184)), Format(weekStart.AddDays(0), StringTable.StringTable.GetMessageText(219148)))
            ' Other roster types send only the first formatted date and an empty second value.
            Case Else : Dim n = ProgressCallback : If n IsNot Nothing Then n(Format(weekStart.AddDays(0), StringTable.StringTable.GetMessageText(246184)), "")
        End Select
    End Sub

End Module
End Namespace
