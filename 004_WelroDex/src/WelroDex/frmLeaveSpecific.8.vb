' Builds and refreshes the leave-request layout of the form. PaintFormStrips clears pnlleave and
' adds one roster strip per leave day that fits, each with a date label and an hours label, and
' wires the strip events. It then settles the current staff member and refreshes the days, the
' leave grid and the scroll bar. RefreshStrips passes the chosen department to every strip and
' reloads staff. InitGrid sets up the leave summary grid. The row arrays share one index with
' LeaveRequests, and SelectedRowIndex holds the strip width used for sizing.
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Imaging
Imports System.ServiceModel
Imports Renci.SshNet
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports System.Net.Mail

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    'declare the time strip

    'declare all of the rosterstrips and the day labels

    'array of leave effective times this requst will be applied to

    'current staff id being displayed
    Private CurrentStaffID As String

    'disable the channged events if something else has fired the event

#Region " Initial Form Layout "

    Public Sub PaintFormStrips()

        'Populates the strips with the days in the leave request
        Dim oScrollBar As VScrollBar
        Dim oBusHours As clGarviDexSettings.clBusHours
        Dim iStrip As Integer
        Dim oDate As Date
        Dim lDayIndex As Integer
        Dim lPanelTop As Integer
        Dim oStripHours As clGarviDexSettings.clBusHours
        Dim lCount As Integer

        'dont repaint
        ControlTools.ControlLayout.SuspendLayout(pnlleave)

        ' Every control except the scroll bar is removed and disposed so rows can be rebuilt from
        ' scratch. The controls are copied to an array first so they can still be reached and
        ' disposed after Clear empties the collection.
        oScrollBar = vscMain
        Dim oOldControls(pnlleave.Controls.Count - 1) As Control
        pnlleave.Controls.CopyTo(oOldControls, 0)
        pnlleave.Controls.Clear()
        pnlleave.Controls.Add(oScrollBar)
        For Each oOldControl As Control In oOldControls
            If oOldControl IsNot oScrollBar Then
                oOldControl.Dispose()
            End If
        Next

        ' SelectedRowIndex is used below as the width of each strip and the time strip. For
        ' example, a 800-pixel panel gives 577.
        SelectedRowIndex = pnlleave.Width - 223
        ' The number of rows is what fits at 42 pixels each, capped at the number of leave
        ' requests. For example, a height of 300 gives 300 \ 42 = 7 rows, but only 5 rows are
        ' built when there are 5 requests.
        DayCount = (pnlleave.Height \ 42)

        lCount = LeaveRequests.Count
        If DayCount > lCount Then
            DayCount = lCount
        End If

        'dimension the arrays of strips and labels
        ReDim _rosterStrips(DayCount - 1)
        ReDim DateLabels(DayCount - 1)
        ReDim HoursLabels(DayCount - 1)

        ' Only X, Y and Height are applied, so the scroll bar keeps its width. Its height spans
        ' the rows: with 5 rows it is (5-1)*36+22 = 166.
        vscMain.SetBounds(pnlleave.Width - 40, 45, 0, (DayCount - 1) * 36 + 22, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)

        oBusHours = _comodFiles.GarviDex.BusinessHours
        ' The time strip across the top uses the same business-hours span and block length as each
        ' roster strip, so their time columns line up.
        DayTimeStrip = New TimeStrip(8, SelectedRowIndex, 12, oBusHours.Span, oBusHours.BlockLength, New List(Of clPeriod))
        oBusHours = Nothing

        DayTimeStrip.SetBounds(112, 27, 0, 0, BoundsSpecified.Location)
        DayTimeStrip.Parent = pnlleave

        'draw the array row panels 
        For iStrip = 0 To DayCount - 1

            ' Row iStrip shows LeaveRequests(iStrip). The day index picks the role names and
            ' colours available on that weekday.
            oDate = LeaveRequests(iStrip).Date
            lDayIndex = _comodMain.GetDayIndex(oDate)
            oStripHours = _comodFiles.GarviDex.BusinessHours

            'draw the strip for the row 
            _rosterStrips(iStrip) = New RosterStrip(False, oStripHours.Span, 6, CInt(oStripHours.BlockLength), _comodFiles.LocOpts.MinShiftMinutes, 0, _
                modRolesDepts.AllRoleNames(False, PayGroup, False, lDayIndex, True), _
                modRolesDepts.AllRoleTextColours(False, PayGroup, False, lDayIndex, True), _
                modRolesDepts.AllRoleFillColours(False, PayGroup, False, lDayIndex, True), _
                modRolesDepts.AllDeptNames(), modRolesDepts.AllDeptTextColours(), modRolesDepts.AllDeptFillColours(), _
                StringTable.StringTable.GetMessageText(236272), 60, _
                Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour), _
                Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour), _
                Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour), _
                Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour), _
                False, False, False, False, _
                New Func(Of Integer)(AddressOf GetLastInsertMinutes), New Action(Of Integer)(AddressOf SetLastInsertMinutes), _
                False, "", False, False, True)
            ' Strips require a role to be chosen and keep it when a department is chosen.
            SetForceRoleSelect(_rosterStrips(iStrip), True)
            _rosterStrips(iStrip).PersistRoleOnDeptSelect = True
            oStripHours = Nothing

            ' Rows are 36 pixels apart, starting at 45, so they sit under the header labels and
            ' the time strip. For example, row 2 has a top of 45 + 72 - 1 = 116.
            lPanelTop = 45 + iStrip * 36 - 1

            _rosterStrips(iStrip).Name = CStr(GetLookupValue(236304)) & iStrip.ToString
            _rosterStrips(iStrip).Parent = pnlleave
            _rosterStrips(iStrip).SetBounds(120, lPanelTop, SelectedRowIndex, 22)
            ' Each strip raises selection, mouse-up, action, and clear, cut and paste menu events.
            ' All strips share the same handlers, so the handlers must work out the row from the
            ' sender.
            AddHandler _rosterStrips(iStrip).SelectionChanged, AddressOf PopulateStrips
            AddHandler _rosterStrips(iStrip).MouseUp, AddressOf RosterStrip_MouseUp
            AddHandler _rosterStrips(iStrip).ActionClicked, AddressOf RosterStrip_ActionClicked
            AttachClickHandler(ReadClearMenuItem(_rosterStrips(iStrip)), New EventHandler(AddressOf RosterStrip_copypastecut))
            AttachClickHandler(ReadCutMenuItem(_rosterStrips(iStrip)), New EventHandler(AddressOf RosterStrip_copypastecut))
            AttachClickHandler(ReadPasteMenuItem(_rosterStrips(iStrip)), New EventHandler(AddressOf RosterStrip_copypastecut))

            'load the date label for the row
            DateLabels(iStrip) = New Label
            DateLabels(iStrip).Name = CStr(GetLookupValue(774850)) & iStrip.ToString
            DateLabels(iStrip).Parent = pnlleave
            ' The Tag holds the date in a different format from the visible Text, so code reading
            ' the Tag does not depend on the displayed text.
            DateLabels(iStrip).Tag = Format(oDate, StringTable.StringTable.GetMessageText(12760))
            DateLabels(iStrip).TextAlign = ContentAlignment.MiddleLeft
            DateLabels(iStrip).AutoEllipsis = True
            DateLabels(iStrip).SetBounds(4, lPanelTop, 106, 22)
            DateLabels(iStrip).Text = Format(oDate, StringTable.StringTable.GetMessageText(773986))

            'load the hours label for the row
            HoursLabels(iStrip) = New Label
            HoursLabels(iStrip).BackColor = Color.Transparent
            HoursLabels(iStrip).Parent = pnlleave
            HoursLabels(iStrip).TextAlign = ContentAlignment.MiddleRight
            ' The hours label sits 10 pixels to the right of the strip's right edge. For example,
            ' with a width of 577 it starts at x = 707.
            HoursLabels(iStrip).SetBounds(120 + SelectedRowIndex + 10, lPanelTop + 5, 50, 13)
            CType(ReadToolTip(Me), ToolTip).SetToolTip(HoursLabels(iStrip), CStr(GetLookupValue(624536)))

        Next

        AddHeaderLabel(CStr(GetLookupValue(131624)), ContentAlignment.MiddleLeft, 4, 106, True)
        AddHeaderLabel(CStr(GetLookupValue(248000)), ContentAlignment.MiddleCenter, 120, SelectedRowIndex, True)
        AddHeaderLabel(StringTable.StringTable.GetMessageText(217854), ContentAlignment.MiddleCenter, 120 + SelectedRowIndex + 15, 40, True)

        ' With no staff member chosen yet, the first combo entry is selected.
        If CurrentStaffID = "" Then
            If cboStaff.Count > 0 Then
                cboStaff(True) = 0
            End If
        End If

        IsDirty = True

        ' CurrentStaffID is only updated when the combo has a selection. Otherwise it keeps its
        ' earlier value.
        If cboStaff(False) >= 0 Then
            CurrentStaffID = CStr(cboStaff.KeyValue(cboStaff(False)))
        End If

        ' The refreshes come last because they fill the strips, labels, grid and scroll bar that
        ' were just created.
        ShowAccruals(False)
        RefreshAllDays()
        RefreshLeaveGrid()
        ConfigureScrollBar()
        ControlTools.ControlLayout.ResumeDrawing(pnlleave)

    End Sub

#End Region

    ''' <summary>
    ''' Splitter movement changes the visible area, so every day row is redrawn.
    ''' </summary>
    Private Sub OnSplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        RefreshAllDays()
    End Sub

    Private Sub RefreshStrips(ByVal oSender As Object)
        Dim iStrip As Integer

        ' The method does nothing while IsBusy is set, so changes made in code do not start a
        ' reload.
        If IsBusy Then
            Return
        End If

        ' A department text matching that lookup value clears the department. Otherwise the
        ' selected key is used, and it is stored in CurrentStaffName.
        If cboDepts.Text = CStr(GetLookupValue(774870)) Then
            CurrentStaffName = ""
        Else
            CurrentStaffName = CStr(ReadSelectedKey(cboDepts))
        End If

        ' Strips are checked for Nothing because array slots may not have been filled yet.
        For iStrip = 0 To _rosterStrips.Length - 1
            If _rosterStrips(iStrip) IsNot Nothing Then
                _rosterStrips(iStrip).SetDepartmentForNewSplits(CurrentStaffName)
            End If
        Next

        ' Days and the grid are only refreshed when the reloaded staff list has entries.
        LoadStaff(False, True)

        If cboStaff.Count > 0 Then
            RefreshAllDays()
            RefreshLeaveGrid()
        End If
    End Sub

    Public Sub InitGrid()
        Dim oGrid As C1FlexGrid
        Dim oErrorStyle As CellStyle
        Dim oWarningStyle As CellStyle

        oGrid = Me.grdLeaveInfo
        With oGrid
            ' Only the header row is kept, and column 0 stays frozen while the other four columns
            ' scroll.
            .Rows.Count = 1
            .Cols.Fixed = 0
            .Cols.Frozen = 1
            .Cols.Count = 5

            .Cols(0).Caption = CStr(GetLookupValue(564648))
            .Cols(1).Caption = CStr(GetLookupValue(774904))
            .Cols(2).Caption = StringTable.StringTable.GetMessageText(774938)
            .Cols(3).Caption = CStr(GetLookupValue(774650))
            .Cols(4).Caption = CStr(GetLookupValue(774632))

            .Cols(0).Name = CStr(GetLookupValue(564648))
            .Cols(1).Name = StringTable.StringTable.GetMessageText(774904)
            .Cols(2).Name = CStr(GetLookupValue(774938))
            .Cols(3).Name = CStr(GetLookupValue(774650))
            .Cols(4).Name = CStr(GetLookupValue(774632))

            ' Columns 1 to 3 share one display format. Column 4 keeps the default format and
            ' alignment.
            .Cols(1).Format = CStr(GetLookupValue(17134))
            .Cols(2).Format = CStr(GetLookupValue(17134))
            .Cols(3).Format = CStr(GetLookupValue(17134))

            .Cols(0).TextAlign = TextAlignEnum.CenterTop
            .Cols(1).TextAlign = TextAlignEnum.CenterTop
            .Cols(2).TextAlign = TextAlignEnum.CenterTop
            .Cols(3).TextAlign = TextAlignEnum.CenterTop

            ' The error and warning styles are based on the same existing grid style and differ
            ' only in back colour. They are registered under names taken from the lookup table so
            ' that cells can refer to them by name.
            oErrorStyle = .Styles.Add(StringTable.StringTable.GetMessageText(688786), .Styles(StringTable.StringTable.GetMessageText(72544)))
            oErrorStyle.BackColor = Color.Red
            SetCellStyleName(oErrorStyle, GetLookupValue(688786))

            oWarningStyle = .Styles.Add(StringTable.StringTable.GetMessageText(774966), .Styles(CStr(GetLookupValue(72544))))
            oWarningStyle.BackColor = Color.OrangeRed
            SetCellStyleName(oWarningStyle, GetLookupValue(774966))
        End With

        ' The warning label starts hidden and uses the same OrangeRed as the warning cell style.
        _lblwarning.Visible = False
        _lblwarning.BackColor = Color.OrangeRed

        oGrid = Nothing
    End Sub

End Class
End Namespace
