' Validates and saves leave-request restriction settings from this form. SaveInfo runs only if
' ValidInfo passes, then calls each save routine only when that section's change flag is set.
' After that it shows a message, clears every flag and calls CallShown. SaveMaxLeaveCounts and
' SaveLeaveRequestEmails each build one command string from resolved text fragments, quoted
' control values and grid cells, then send it in a single Run_SportalSqlCmd call.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Collections.Generic

Namespace WelroDex
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    ''
    ''********************************************************************
    ''
    ''
    ''
    ''
    ''********************************************************************
    ''
    Public Function ValidInfo() As Boolean
        ''
        ValidInfo = True
        ''
        If EmailAddressChanged = False Then Exit Function
        ''
        Dim emailLines As List(Of String) = CType(GetTxtLeaveEmail(Me), Windows.Forms.TextBox).Text.Replace(StringTable.StringTable.GetMessageText(21468), CStr(ResolveIndexedObject(33868))).Split(";"c).ToList()

        ' Reached only when the email address changed; otherwise ValidInfo stays True. One
        ' resolved fragment is replaced before splitting on semicolons, so "a@x;;b@y;" yields four
        ' entries, two of them empty.
        For Each Email As String In emailLines

            ' Empty entries come from doubled or trailing separators and are not checked.
            If Email = "" Then Continue For

            ' The first invalid entry sets the result to False, shows a message, focuses the text
            ' box and exits, so later entries are never checked.
            If (Not Utils.ValidEmail(Email, True)) Then
                ValidInfo = False
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveIndexedObject(802140)), MsgBoxStyle.OkOnly, Nothing)
                CType(GetTxtLeaveEmail(Me), Windows.Forms.TextBox).Focus()
                Exit Function
            End If
        Next

    End Function
    ''
    ''********************************************************************
    ''
    Public Sub SaveInfo()
        ''
        If ValidInfo() Then
            ''
            If DateRestrictionChanged Then SaveDateRestrictions()

            ' Date restrictions are already saved at this point. If the lead-days check fails, the
            ' sub exits early and skips the email, count and global-settings saves, the message,
            ' the flag reset and the cursor reset at the end.
            If AccrualChanged Then
                If ValidateRequiredLeadDays() = False Then
                    Exit Sub
                End If

                SaveAccrualVisibility()
            End If

            If EmailAddressChanged Then SaveLeaveRequestEmails()

            If LeaveCountsChanged Then SaveMaxLeaveCounts()

            ' Runs on every successful save, whatever flags are set.
            WriteGlobalSettingsForNewLook()

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveIndexedObject(309414)), MsgBoxStyle.OkOnly, Nothing)
            ''
            SetInfoChanged(eWhatAcctivity.All, False)
            ' Called only after every change flag has been cleared.
            CallShown()
        End If
        ' Reached when validation fails as well as after a full save.
        Me.Cursor = Windows.Forms.Cursors.Default
        grdEmailNotifications.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Empty here; a derived form can override it to add its own save step to SaveInfo.
    ''' </summary>
    Protected Overridable Sub WriteGlobalSettingsForNewLook()
    End Sub

    ''' <summary>
    ''' The command always starts with the per-day limit and the site code, which is quoted and used
    ''' twice. Per-department entries are added only when the department-limits box is ticked.
    ''' </summary>
    Public Sub SaveMaxLeaveCounts()


        Dim i As Integer
        Dim SQL As String = ""
        Dim MaxRows As Integer


        SQL = CStr(ResolveIndexedObject(802192)) & GetLimitPerDayCount().ToString()
        SQL = SQL & StringTable.StringTable.GetMessageText(63856) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & StringTable.StringTable.GetMessageText(12150)
        SQL = SQL & StringTable.StringTable.GetMessageText(802304)
        SQL = SQL & CStr(ResolveIndexedObject(63856)) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & CStr(ResolveIndexedObject(12150))

        ' When the box is unticked, the department grid is ignored entirely.
        If CType(GetChkUseDeptLimits(Me), uctGroupCheck)(False) Then
            MaxRows = CType(FetchDeptLimitsGrid(Me), C1FlexGrid).Rows.Count - 1
            ' Row 0 is skipped. A grid with 4 rows gives MaxRows 3 and entries for rows 1 to 3; a
            ' grid with only row 0 gives 0 and adds nothing.
            For i = 1 To MaxRows
                SQL = SQL & CStr(ResolveIndexedObject(802384))
                SQL = SQL & StringTable.StringTable.GetMessageText(802526) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & StringTable.StringTable.GetMessageText(21468)
                ' Both cells are read by resolved column name and quoted with DataUtils.Squote
                ' before joining.
                SQL = SQL & DataUtils.Squote(CStr(CType(FetchDeptLimitsGrid(Me), C1FlexGrid)(i, CStr(ResolveIndexedObject(44968))))) & StringTable.StringTable.GetMessageText(21468)
                SQL = SQL & DataUtils.Squote(CStr(CType(FetchDeptLimitsGrid(Me), C1FlexGrid)(i, CStr(ResolveIndexedObject(802544))))) & StringTable.StringTable.GetMessageText(173226)
            Next
        End If

        Run_SportalSqlCmd(SQL)

    End Sub

    ''' <summary>
    ''' Builds one command holding the settings fields followed by one entry for each non-empty
    ''' email cell in the notification grid.
    ''' </summary>
    Public Sub SaveLeaveRequestEmails()
        ''
        Dim cmd As String
        Dim TheEmail As String
        Dim i As Integer
        Dim r As Integer
        Dim ShowOnCal As String
        Dim NotSite As String = ""
        Dim NumSites As Integer
        ''
        ShowOnCal = CStr(ResolveIndexedObject(50836))
        ' ShowOnCal keeps its default unless the box is ticked and the combo text matches one of
        ' the two compared items. Any other combo text keeps the default.
        If CType(FetchShowOnCalendarCheck(Me), uctGroupCheck)(False) Then
            If CType(GetCboShowOnCal(Me), Windows.Forms.ComboBox).Text = StringTable.StringTable.GetMessageText(789630) Then
                ShowOnCal = CStr(ResolveIndexedObject(732770))
            ElseIf CType(GetCboShowOnCal(Me), Windows.Forms.ComboBox).Text = CStr(ResolveIndexedObject(789646)) Then
                ShowOnCal = CStr(ResolveIndexedObject(346128))
            End If
        End If
        ''
        cmd = (CStr(ResolveIndexedObject(802570)) &
               DataUtils.Squote(CType(GetTxtLeaveEmail(Me), Windows.Forms.TextBox).Text))
        ''
        If chkUseDeptEmails(False) Then
            ' Each check box below picks one of two resolved values for the same fragment.
            cmd = cmd & CStr(ResolveIndexedObject(802698)) _
            & DataUtils.Squote(CStr(ResolveIndexedObject(12138)))
        Else
            cmd = cmd & CStr(ResolveIndexedObject(802698)) _
            & DataUtils.Squote(CStr(ResolveIndexedObject(12132)))
        End If
        ''
        cmd = cmd & StringTable.StringTable.GetMessageText(802754) & DataUtils.Squote(ShowOnCal)
        ''
        If CType(FetchSendAdminEmailsCheck(Me), uctGroupCheck)(False) Then
            cmd = cmd & StringTable.StringTable.GetMessageText(802804) &
                    DataUtils.Squote(CStr(ResolveIndexedObject(12138)))
        Else
            cmd = cmd & StringTable.StringTable.GetMessageText(802804) &
                    DataUtils.Squote(CStr(ResolveIndexedObject(12132)))
        End If
        ''
        If ChkdoNotAllowRequestsIntoFinalisedRoster.Checked Then
            ' This box maps the other way round from its neighbours: checked appends the value
            ' that the other boxes use for unchecked.
            cmd = cmd & CStr(ResolveIndexedObject(802868)) &
            DataUtils.Squote(CStr(ResolveIndexedObject(12132)))
        Else
            cmd = cmd & CStr(ResolveIndexedObject(802868)) &
            DataUtils.Squote(CStr(ResolveIndexedObject(12138)))
        End If
        ''
        If chkHideLeaveReqIfbooked.Checked Then
            cmd = cmd & CStr(ResolveIndexedObject(802958)) &
                    DataUtils.Squote(StringTable.StringTable.GetMessageText(12138))
        Else
            cmd = cmd & CStr(ResolveIndexedObject(802958)) &
                    DataUtils.Squote(CStr(ResolveIndexedObject(12132)))
        End If
        ''
        cmd = cmd & CStr(ResolveIndexedObject(63856)) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & CStr(ResolveIndexedObject(12150))
        ' The site-coded fragments are added after the settings and before any grid entries.
        cmd = cmd & StringTable.StringTable.GetMessageText(803014)
        cmd = cmd & StringTable.StringTable.GetMessageText(63856) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & StringTable.StringTable.GetMessageText(803088)

        ''do for every row - an email in each column
        NumSites = grdEmailNotifications.Rows.Count - 1
        ' Rows run from 1 to Count-1. Each row is scanned across an inclusive column range,
        ' bounded by two named columns' indexes.
        For r = 1 To NumSites

            ' Reset for every row; it is only used when a cell holds an email.
            NotSite = StringTable.StringTable.GetMessageText(78944)
            TheEmail = ""
            For i = grdEmailNotifications.Cols(CStr(ResolveIndexedObject(800544))).Index To grdEmailNotifications.Cols(CStr(ResolveIndexedObject(800602))).Index

                TheEmail = CStr(grdEmailNotifications(r, i))
                If TheEmail <> "" Then
                    ' The first column of the range gets one value and every later column gets the
                    ' other. With a range of columns 3 to 5, column 3 differs and columns 4 and 5
                    ' share a value.
                    If i <> grdEmailNotifications.Cols(CStr(ResolveIndexedObject(800544))).Index Then
                        NotSite = CStr(ResolveIndexedObject(509984))
                    Else
                        NotSite = CStr(ResolveIndexedObject(78944))
                    End If

                    cmd = cmd & CStr(ResolveIndexedObject(803180))
                    cmd = cmd & StringTable.StringTable.GetMessageText(803442) & DataUtils.Squote(modSportal.SiteCodeForSportal()) & StringTable.StringTable.GetMessageText(21468)
                    cmd = cmd & DataUtils.Squote(CStr(grdEmailNotifications(r, CStr(ResolveIndexedObject(44968))))) & CStr(ResolveIndexedObject(21468))
                    cmd = cmd & DataUtils.Squote(NotSite) & CStr(ResolveIndexedObject(21468))
                    cmd = cmd & DataUtils.Squote(TheEmail) & CStr(ResolveIndexedObject(21468))
                    ' Every entry is stamped with the current time, formatted by a resolved format
                    ' string, and with the user name from GetUserName.
                    cmd = cmd & DataUtils.Squote(Format(GetCurrentDateTime(), CStr(ResolveIndexedObject(27050)))) & CStr(ResolveIndexedObject(21468))
                    cmd = cmd & DataUtils.Squote(CStr(GetUserName(_comodFiles.Access))) & CStr(ResolveIndexedObject(803462))
                End If
            Next
        Next

        ' All settings and email entries go in this one call.
        Run_SportalSqlCmd(cmd)
    End Sub
End Class
End Namespace
