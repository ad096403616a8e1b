' Partial form code that declares the availability dialog's controls, keeps a busy flag, builds
' fourteen tabs (one per day of a two-week cycle) and maps a date to week 1 or 2 of that cycle.
' PopulateTabs rebuilds the _tbDays tab control and registers each page in lookup tables by name
' and by day index. Tab events are switched off while it does so. GetWeekIndex counts whole weeks
' from a reference date: the site's first timesheet date on a fortnightly roster, or the dteStart
' picker otherwise.
Imports WelroDex

Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

#Region " Declarations "

    Public WithEvents dteStart As System.Windows.Forms.DateTimePicker
    Public WithEvents TopPanel2 As System.Windows.Forms.Panel
    Public WithEvents rdFortnight As System.Windows.Forms.RadioButton
    Public WithEvents rdWeekly As System.Windows.Forms.RadioButton
    Public WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents pnltabs As System.Windows.Forms.Panel
    Public WithEvents grdCopyToDays As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents pnlSharedEditCtls As System.Windows.Forms.SplitContainer
    Public WithEvents pnlcopytoTop As System.Windows.Forms.Panel
    Public WithEvents btnCopyCancel As System.Windows.Forms.Button
    Public WithEvents btnCopyDone As System.Windows.Forms.Button
    Public WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents tt As System.Windows.Forms.ToolTip
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents rdShowRosterOrder As System.Windows.Forms.RadioButton
    Public WithEvents rdShowDateOrder As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents Label5 As System.Windows.Forms.Label

#End Region '  Declarations

    ''' <summary>
    ''' Reads the _busy flag that SetBusy writes. Neither method does anything beyond reading or
    ''' assigning it.
    ''' </summary>
    Public Function IsBusy() As Boolean
        Return _busy
    End Function

    Public Sub SetBusy(value As Boolean)
        _busy = value
    End Sub

#Region " Led Screen Scan "

    Public Sub PopulateTabs()
        Dim sNumericHdr As String

        Dim ofs As Integer
        Dim i As Integer
        Dim tb As C1.Win.C1Command.C1DockingTabPage

        ' Tab events stay off while pages are cleared and re-added, and come back on only after
        ' ClearLayout, so tab handlers are not raised by the rebuild itself.
        SetTabEventsEnabled(False)

        With _tbDays

            .VisualStyle = (C1.Win.C1Command.VisualStyle.Custom)
            .TabPages.Clear()
            .ShowTabList = True
            .MultiLine = False
            .TabSizeMode = (C1.Win.C1Command.TabSizeModeEnum.Normal)

            .TabStyle = C1.Win.C1Command.TabStyleEnum.VisualStudio2010

            .BackColor = Color.White
            .ForeColor = Color.Black

        End With

        ' Indices 0 to 6 use this header prefix. From index 7 onward the second message replaces
        ' it to mark the second week.
        sNumericHdr = StringTable.StringTable.GetMessageText(677710)

        ofs = _comodFiles.GarviDex.StartingWeekDayIndex

        For i = 0 To 13

            If i > 6 Then
                sNumericHdr = StringTable.StringTable.GetMessageText(677722)
            End If

            tb = New C1.Win.C1Command.C1DockingTabPage
            ' Every new tab starts with the not-available icon, whatever availability is stored
            ' for that day.
            tb.Image = GetAvailabilityIcon(modEnums.enmAvailTypes.NOT_AT_ALL)

            tb.Text = GetWeekdayNameFromGarviDexDayIndex(i, False)
            ' The name joins the week prefix and the weekday text, so the two tabs for the same
            ' weekday differ only by prefix. Tag and the _pageTabsById key both hold the index 0
            ' to 13.
            tb.Name = sNumericHdr & tb.Text
            tb.Tag = i
            tb.ToolTipText = tb.Name

            _tbDays.TabPages.Add(tb)

            _pageTabsByName.Add(tb.Name, tb)
            _pageTabsById.Add(i, tb)

            ofs = ofs + 1

        Next

        ClearLayout()
        SetTabEventsEnabled(True)

    End Sub

    Public Sub ClearLayout()

    End Sub

    ''' <summary>
    ''' Returns the week of a two-week cycle as 1 or 2, also for dates before the reference date.
    ''' Example: 9 days after gives (Floor(9 / 7) And 1) + 1 = 2, and 15 days after gives 1.
    ''' </summary>
    Public Function GetWeekIndex(dt As Date) As Integer
        Dim tst As Date, dte As Date
        Dim sd As Integer

        If _comodFiles.GarviDex.FortnightlyRoster Then
            tst = _comodFiles.SiteSettings.StartDateOfFirstTimesheet

            ' Floor rounds toward negative infinity, so dates before the reference still
            ' alternate. For example, 3 days before gives Floor(-3 / 7) = -1, then -1 And 1 = 1,
            ' so the result is 2.
            sd = (CInt(Math.Floor(DateDiff(DateInterval.Day, tst, dt) / 7)) And 1) + 1
            Return sd
        Else
            ' Taking .Date drops the picker's time of day, so it cannot shift the whole-day count.
            dte = (dteStart.Value).Date

            sd = (CInt(Math.Floor(DateDiff(DateInterval.Day, dte, dt) / 7)) And 1) + 1
            Return sd
        End If
    End Function

#End Region ' Led Screen Scan

End Class
End Namespace
