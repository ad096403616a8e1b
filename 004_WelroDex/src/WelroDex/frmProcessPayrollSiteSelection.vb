' Lets the user pick a pay period ending date and the sites whose payroll falls due on it, then
' returns the picks to the caller. Each date change clears the site list and rebuilds it through
' LoadStores, which filters the shared site collection by start weekday and, for fortnightly
' timesheets, by week of the fortnight. On OK the date goes to tDate and the checked sites' names
' and collection indexes are appended to the public lists.
Imports System.Collections.Generic
Namespace WelroDex
Public Class frmProcessPayrollSiteSelection

    Public tDate As Date

    Public Property LvStores() As ListView
        Get
            Return lvwStores
        End Get
        Set(ByVal value As ListView)
            lvwStores = value
        End Set
    End Property

    Private Sub LoadStores()
        Dim blAlternateWeek As Boolean
        Dim dtEnding As Date, dtCycle As Date
        Dim maxNoOfSite As Integer, I As Integer
        Dim blChecked As Boolean
        Dim dtPeriod As Date = dtpEndingOn.Value
        ' Zero-based weekday of the period's first day (13 days back for fortnights, 6 for weeks)
        ' minus the configured starting weekday; zero means the usual start day, so only sites
        ' without an override qualify below.
        Dim startDayOffset As Integer = Weekday(dtPeriod.AddDays(-IIf(_comodFiles.GarviDex.FortnightlyTimesheet = True, 13, 6)), FirstDayOfWeek.Monday) - 1 - _comodFiles.GarviDex.StartingWeekDayIndex

        blAlternateWeek = False
        dtEnding = dtpEndingOn.Value.Date
        dtCycle = _comodFiles.GarviDex.CentralisedPayrollStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet = True, 13, 6) + startDayOffset).Date
        ' If the first cycle end after the centralised start date is still past the chosen date,
        ' no sites are listed.
        If dtCycle > dtEnding Then Exit Sub

        If _comodFiles.GarviDex.FortnightlyTimesheet = True Then
            ' Jumps 14 days until reaching or passing the chosen date; landing 7 days past it, for
            ' example, makes blAlternateWeek True.
            Do While dtCycle < dtEnding
                dtCycle = dtCycle.AddDays(14)
            Loop
            blAlternateWeek = dtCycle <> dtEnding
        End If

        maxNoOfSite = _comodFiles.GarviDex.Sites.Count - 1
        For I = 0 To maxNoOfSite
            blChecked = False
            With _comodFiles.GarviDex.Sites(I)
                If startDayOffset <> 0 Then
                    If .OverrideStartingWeekDayIndexPlusOne > 0 Then
                        ' The override holds the start index plus one, so the period ends at
                        ' (override + 5) mod 7; an override of 1 (Monday start) matches a Sunday
                        ' ending, index 6.
                        blChecked = Weekday(dtpEndingOn.Value, FirstDayOfWeek.Monday) - 1 = (.OverrideStartingWeekDayIndexPlusOne + 5) Mod 7
                    End If
                Else
                    blChecked = .OverrideStartingWeekDayIndexPlusOne = 0
                End If

                If blChecked Then
                    blChecked = False
                    If _comodFiles.GarviDex.FortnightlyTimesheet = False Then
                        blChecked = True
                    ElseIf .ProcessWeekly Then
                        blChecked = True
                    ElseIf .ProcessOnAlternateFortnights Then
                        blChecked = blAlternateWeek
                    Else
                        blChecked = Not blAlternateWeek
                    End If
                End If

                If blChecked Then
                    Dim lvL As ListViewItem = lvwStores.Items.Add(.FullSiteName)
                    lvL.Tag = I : lvL.Checked = True : lvL.ForeColor = Color.White
                    ' Setting this fires chkCheckAll_CheckedChanged, which re-checks every listed
                    ' item.
                    chkCheckAll.Checked = True
                End If
            End With
        Next
    End Sub

    Public chosenStores As List(Of String), chosenStoreIndex As List(Of Integer)

    ''' <summary>
    ''' Both lists must already be assigned by the caller; they are appended to, never cleared.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I As Integer
        tDate = dtpEndingOn.Value

        For I = 0 To lvwStores.CheckedItems.Count - 1
            chosenStores.Add(lvwStores.CheckedItems(I).Text)
            chosenStoreIndex.Add(CInt(lvwStores.CheckedItems(I).Tag))
        Next

        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub chkCheckAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckAll.CheckedChanged
        Dim I As Integer
        For I = 0 To lvwStores.Items.Count - 1
            If chkCheckAll.Checked = True Then
                lvwStores.Items(I).Checked = True
            Else
                lvwStores.Items(I).Checked = False
            End If
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub dtpEndingOn_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEndingOn.ValueChanged
        lvwStores.Items.Clear()
        LoadStores()
    End Sub

    Private Sub btnPreviousWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim parentForm As Form = Me, DateCount As Date
        Helpers2.SkinModule.SkinFormAndFitScreen(parentForm, True)
        DateCount = Now
        ' Walks back from today, inclusive, to the day before the starting weekday, the last day
        ' of a week; a changed value reloads the sites through ValueChanged.
        Do Until Weekday(DateCount, FirstDayOfWeek.Monday) - 1 = (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
            DateCount = DateCount.AddDays(-1)
        Loop
        dtpEndingOn.Value = DateCount
    End Sub

    Private Sub btnNextWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
