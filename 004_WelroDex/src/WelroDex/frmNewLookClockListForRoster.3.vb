' Runs the staff clock list form, which shows clocked-in and clocked-out staff in two list views
' and lets the user shrink or enlarge their font. Showing the form saves the designer font, then
' loads the staff list and departments. A font change resizes both lists, and AutoSizeColumns then
' measures how many rows fit. It may flatten the rows with CollectListItems and add them again
' through AddStaffToVisibleLists. _departmentsLoaded is set True while these rebuilds run and
' cleared afterwards, and the chosen font size is saved to the form location options.
Imports C1.C1Report
Imports ObsaTo
Imports WelroDex.NewLook.Colours
Imports System.Web.Script.Serialization
Imports System.ServiceModel
Imports ObsaTo.Helpers

Namespace WelroDex
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

#Region "Staff List Related Calls"
    ''' <summary>
    ''' Set True at the start of BeginStaffListUpdate, ScaleLVS and AutoSizeColumns; only the last
    ''' two set it back to False.
    ''' </summary>
    Private _departmentsLoaded As Boolean = False
    Private _isInitialized As Boolean = False
    Private _staffList As ObsaTo.Core.StaffList = New ObsaTo.Core.StaffList
    ''' <summary>
    ''' Only its Date type matters to GetCurrentTime, which reads the shared Now through it.
    ''' </summary>
    Private _lastRefreshTime As Date = New Date
#End Region

#Region "Logic"

    ''' <summary>
    ''' Call this when you want to disable the staff list refreshes, etc occuring when a column width
    ''' is changed, an autosize occurs. This basically suspends list updates.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub BeginStaffListUpdate()
        ' Both size buttons stay disabled until something re-enables them, so the font cannot be
        ' rescaled during a reload.
        nlBtnShrink.Enabled = False
        nlBtnZoom.Enabled = False
        _departmentsLoaded = True
        nlvClockedIn.Items.Clear()
        nlvClockedOut.Items.Clear()
        ' Each list view stays in update mode until EndUpdate is called on it, so items added
        ' after this are not repainted one by one.
        nlvClockedIn.BeginUpdate()
        nlvClockedOut.BeginUpdate()
        ' Replaces the roster holder, so entries held before the reload are discarded.
        _staffLists = New frmNewLookClockListForRoster.RosterListHolder()
    End Sub

#End Region

#Region "Global"

#Region "G: New"
    Sub New()
        InitializeComponent()
        ' InitializeComponent must run first, because the theme writes to designer-created
        ' controls.
        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If
    End Sub
    Public Sub UpdateBrandTheme()
        Me.BackColor = REBRAND_BG
        SplitContainer1.BackColor = REBRAND_BG
        SplitContainer1.Panel1.BackColor = GetRebrandBackColour()
        SplitContainer1.Panel2.BackColor = REBRAND_BG
        nlpMain.BackColor = GetRebrandBackColour()
        GetHeaderPanel(Me).BackColor = REBRAND_MAGENTA
        pnlDepartments.BackColor = REBRAND_MAGENTA
        Panel3.BackColor = REBRAND_MAGENTA

        nlvClockedIn.BackColor = GetRebrandBackColour()
        nlvClockedOut.BackColor = REBRAND_BG
        nlvClockedOut.ForeColor = GetRebrandForeColour()

        ' Dark mode also recolours NewLabel3 and gives the print button a fore-colour background.
        ' Light mode uses dark grey borders and a plain background instead.
        If IsRebrandDarkModeEnabled() Then
            nlBtnShrink.ForeColor = GetRebrandForeColour()
            nlBtnZoom.ForeColor = GetRebrandForeColour()
            NewLabel3.ForeColor = REBRAND_FG
            Panel4.BackColor = REBRAND_VERY_DARK_GREY

            nlvClockedIn.TopBorderColor = REBRAND_MAGENTA
            nlvClockedIn.BorderColor = REBRAND_VERY_DARK_GREY
            nlvClockedIn.RoundedBase = NewListView.RoundedBaseOptions.LEFT_SIDE_ONLY
            nlvClockedOut.BorderColor = REBRAND_VERY_DARK_GREY
            nlvClockedOut.RoundedBase = NewListView.RoundedBaseOptions.RIGHT_SIDE_ONLY

            nbtPrintWhosHere.InvertBorder = False
            nbtPrintWhosHere.BackColor = GetRebrandForeColour()
            nbtPrintWhosHere.ForeColor = GetRebrandMagentaColour()
        Else
            nlBtnShrink.ForeColor = REBRAND_MAGENTA
            nlBtnZoom.ForeColor = GetRebrandMagentaColour()
            Panel4.BackColor = REBRAND_DARK_GREY

            nlvClockedIn.TopBorderColor = REBRAND_MAGENTA
            nlvClockedIn.BorderColor = REBRAND_DARK_GREY
            nlvClockedIn.RoundedBase = NewListView.RoundedBaseOptions.LEFT_SIDE_ONLY
            nlvClockedOut.BorderColor = REBRAND_DARK_GREY
            nlvClockedOut.RoundedBase = NewListView.RoundedBaseOptions.RIGHT_SIDE_ONLY

            nbtPrintWhosHere.InvertBorder = False
            nbtPrintWhosHere.BackColor = REBRAND_BG
            nbtPrintWhosHere.ForeColor = GetRebrandMagentaColour()
        End If
    End Sub
#End Region

#Region "G: Event Handlers"
    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Saved before any scaling, so ScaleLVS keeps taking bold or regular from the original
        ' font.
        _displayFont = nlvClockedIn.Font
        LoadClockTimes()
        LoadDepts()
    End Sub

#Region "Load Clock Times"
    Sub LoadClockTimes()
        RefreshStaffList(True)
    End Sub
#End Region

    Public Function GetCurrentTime() As Date
        ' Now is a shared member of Date, so this returns the current local time, not the stored
        ' value.
        Return _lastRefreshTime.Now
    End Function

    Private Sub HandleScaleDown(sender As Object, e As EventArgs) Handles nlBtnShrink.Click
        ScaleLVS(False)
    End Sub

    Private Sub HandleScaleUp(sender As Object, e As EventArgs)
        ScaleLVS(True)
    End Sub

    Sub ScaleLVS(ScaleUp As Boolean)
        Dim fScale As Single
        Dim tempF As Font
        Dim newF As Font

        _departmentsLoaded = True

        'CALCULATE SCALING FACTOR
        fScale = 1
        If ScaleUp Then
            fScale = 1.1
        Else
            fScale = 0.9
        End If

        tempF = nlvClockedIn.Font

        'NOW WORK OUT NEW FONT
        If _displayFont.Bold Then
            newF = New Font(tempF.FontFamily, tempF.Size * fScale, FontStyle.Bold)
        Else
            newF = New Font(tempF.FontFamily, tempF.Size * fScale, FontStyle.Regular)
        End If

        ' A step would go below 9 points, so the current font is kept. For example, 9.8 × 0.9 =
        ' 8.82 leaves 9.8 unchanged. The size is still saved below.
        If tempF.Size * fScale < 9 Then
            newF = tempF
        End If

        nlvClockedIn.Font = newF
        nlvClockedOut.Font = newF

        AutoSizeColumns(nlvClockedIn)
        AutoSizeColumns(nlvClockedOut)

        _departmentsLoaded = False
        _comodFiles.LocOpts.Time.NLListViewInOutFontSize = newF.Size
        SaveFormLocationOptions(Me)
    End Sub

#End Region

#Region "G: Functions"
    ''' <summary>
    ''' Grabs the staff listview items into a list of tuples defining tag and text (AKA a little class like in Javascript).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CollectListItems(ByVal nlv As NewListView) As List(Of frmNewLookClockListForRoster.RosterListHolder.RosterEntry)
        Dim l As New List(Of frmNewLookClockListForRoster.RosterListHolder.RosterEntry)

        For i As Integer = 0 To nlv.Items.Count - 1
            With nlv.Items(i)
                ' Entries are added row by row: the main item with its row status, then each of
                ' its sub-items.
                l.Add(New frmNewLookClockListForRoster.RosterListHolder.RosterEntry(CStr(.Tag), .Text, GetRowStatus(nlv.Items(i))))
            End With
            For j As Integer = 1 To nlv.Columns.Count - 1
                ' A row can have fewer sub-items than the list has columns, so missing cells are
                ' skipped.
                If j < nlv.Items(i).SubItems.Count Then
                    With nlv.Items(i).SubItems(j)
                        ' Drops the last two characters of each sub-item's text; any sub-item text
                        ' shorter than two characters makes Substring throw.
                        l.Add(New frmNewLookClockListForRoster.RosterListHolder.RosterEntry(CStr(.Tag), .Text.Substring(0, .Text.Length - 2), ParseStatusFromSubItem(nlv.Items(i).SubItems(j))))
                    End With
                End If
            Next
        Next

        Return l
    End Function

    Private Sub AutoSizeColumns(nlv As NewListView)
        _departmentsLoaded = True

        Dim iFitCount As Integer
        Dim lItems As List(Of RosterListHolder.RosterEntry)
        Dim listOfTuples As List(Of RosterListHolder.RosterEntry)

        ' The count passed in is the total number of shown entries, items × columns, so it stays
        ' the same whatever the layout.
        iFitCount = MeasureFittingColumns(nlv, nlv.Items.Count * nlv.Columns.Count)

        If nlv.Columns.Count = 1 Then
            ' One column: the list is rebuilt when the fit count is no more than the item count.
            ' For 30 items in a 400-pixel list with 20-pixel rows, the count is 20 (or 30 if any
            ' name is too wide), so it is rebuilt either way.
            If iFitCount <= nlv.Items.Count Then
                lItems = CollectListItems(nlv)
                nlv.Items.Clear()
                AddStaffToVisibleLists(nlv, lItems)
            End If
        ElseIf nlv.Columns.Count = 2 Then
            ' Two columns: the list is rebuilt when the fit count is greater than the item count.
            ' The rows are flattened first, so AddStaffToVisibleLists receives every cell as a
            ' separate entry.
            If iFitCount > nlv.Items.Count Then
                listOfTuples = CollectListItems(nlv)
                nlv.Items.Clear()
                AddStaffToVisibleLists(nlv, listOfTuples)
            End If
        End If

        _departmentsLoaded = False
    End Sub

    Private Function MeasureFittingColumns(ByVal nlv As NewListView, ByVal i As Integer) As Integer
        Dim iFitCount As Integer
        Dim bFits As Boolean
        Dim utils As ebutils
        Dim iItem As Integer
        Dim textSize As Size
        Dim iPadding As Integer

        ' An empty list returns 0 without measuring or changing the padding.
        If nlv.Items.Count <> 0 Then
            iFitCount = 0
            iPadding = 8
            nlv.BeginUpdate()

            ' Tries padding 8, 7 … 0 and stops at the first padding where the entries fit. The
            ' last padding tried stays applied to the list.
            Do
                If TryFitColumn(nlv, iPadding, i, iFitCount) Then Exit Do
                If iPadding = 0 Then Exit Do
                iPadding = iPadding - 1
            Loop

            ' Fewer visible rows than entries means a second column is needed. Each item's text
            ' must then fit at 2.3 times its measured width; if any does not, the result is forced
            ' to the entry count.
            bFits = iFitCount < i
            If bFits Then
                utils = New ebutils()
                Try
                    For iItem = 0 To nlv.Items.Count - 1
                        textSize = MeasureTextWidth(utils, nlv, nlv.Items(iItem).Text)
                        If textSize.Width * 2.3 > nlv.Width Then
                            bFits = False
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try

                If Not bFits Then
                    iFitCount = i
                End If
            End If

            nlv.EndUpdate()
            Return iFitCount
        End If

        Return 0
    End Function

    Private Function TryFitColumn(ByVal nlv As NewListView, ByVal fPadding As Single, ByVal i As Integer, ByRef iRows As Integer) As Boolean
        Dim iItemHeight As Integer

        iRows = 0
        ' The padding is applied before the first item's bounds are read, so the row height
        ' reflects it.
        SetListFontPaddingPoints(nlv, fPadding)
        iItemHeight = 0

        Try
            Dim rItem As Rectangle = nlv.Items(0).GetBounds(ItemBoundsPortion.Entire)
            iItemHeight = rItem.Height
        Catch ex As Exception
        End Try

        ' No readable row height counts as a fit with zero rows, which ends the padding loop.
        If iItemHeight = 0 Then
            Return True
        End If

        iRows = CInt(Math.Truncate(nlv.Height / CSng(iItemHeight)))
        ' The entries fit if two columns of whole rows can hold them. For a height of 400 and rows
        ' of 20, there are 20 rows, so up to 40 entries fit.
        Return i <= iRows * 2
    End Function

#End Region

#End Region

#Region "Form Variables R"
    ''' <summary>
    ''' Starts empty; BeginStaffListUpdate replaces it on each reload.
    ''' </summary>
    Private _staffLists As frmNewLookClockListForRoster.RosterListHolder = New frmNewLookClockListForRoster.RosterListHolder()

#End Region

End Class
End Namespace
