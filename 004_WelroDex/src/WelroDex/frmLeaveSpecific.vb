' Adds to the leave form a staff code property that loads that person's stored leave dates into
' the form's leave requests, plus a set of shared helper functions. Most helpers either pass
' straight through to a shared member of another class or cast an Object argument to a known type
' and read or set one member. This lets callers holding untyped references reach form controls,
' roster strip menu items, leave dates and grid cell styles. DirectCast in these helpers raises
' InvalidCastException when the argument is of another type. The holiday test reads the public and
' local holiday tables held in _comodFiles.
Imports System.ComponentModel.TypeConverter

Imports WelroDex.clGeneral
Imports WelroDex.clLeave

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Public WithEvents tipMain As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Setting the staff code rebuilds LeaveRequests from stored leave. StartDate and EndDate bound
    ''' that lookup, so they must be set before this property or the wrong range is read.
    ''' </summary>
    Public Property StaffCode() As String
        Get
            Return mStaffCode

        End Get
        Set(ByVal value As String)
            mStaffCode = value

            'put all dates into leave dates
            Dim staffLeave As List(Of clsLeaveDates.clsLeaveDate) = Nothing
            ' An empty code skips the lookup entirely, leaving staffLeave as Nothing.
            If mStaffCode <> "" Then
                staffLeave = LeaveDates.getLeaveFromStaffAndDate(mStaffCode, StartDate, EndDate)
            End If


            ' When nothing is found, LeaveRequests and LastPayDate2 keep whatever they held
            ' before, since the clear only runs inside this branch.
            If staffLeave IsNot Nothing AndAlso staffLeave.Count > 0 Then
                'ensure the leave req array is empty again
                LeaveRequests.Clear()
                For Each leave As clsLeaveDates.clsLeaveDate In staffLeave
                    ' Dates flagged for deletion are dropped, so three stored dates with one
                    ' flagged yield two requests. Each request gets only its date here.
                    If leave.DeleteThisDate = False Then
                        Dim leaveReq As clLeaveReq = New clLeaveReq
                        leaveReq.Date = leave.getDateOfLeave
                        LeaveRequests.Add(leaveReq)
                    End If
                Next

                ' If every date was flagged, the list stays empty and LastPayDate2 is left
                ' unchanged.
                If LeaveRequests.Count > 0 Then
                    ' LastPayDate2 takes the first request's date in the order the lookup returned
                    ' them, which need not be the earliest date.
                    LastPayDate2 = LeaveRequests(0).Date
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shares its storage with DeptCode, so writing either one changes what the other reads.
    ''' </summary>
    Public Property PortalLeaveRequestId As String
        Get
            Return DeptCode
        End Get
        Set(ByVal value As String)
            DeptCode = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves a numeric message id to its text through the shared string table.
    ''' </summary>
    Friend Shared Function GetLookupValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function FindAccrualIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindAccrualIndex(a, b)
    End Function

    Friend Shared Function GetBlackColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetBlackColor()
    End Function

    Friend Shared Function GetGroupAtDate(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        Return Global.WelroDex.clsSiteFiles.GetGroupAtDate(groups, PeriodStartDate)
    End Function

    Friend Shared Function GetTransparentColor() As Color
        Return Global.WelroDex.frmLorvoNoConfig.GetTransparentColor()
    End Function

    ''' <summary>
    ''' The target must be a frmLeaveSpecific; the control is returned as Object.
    ''' </summary>
    Friend Shared Function GetDailyHoursLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmLeaveSpecific).DailyHoursLabel
    End Function

    Friend Shared Function GetLeavePanel(ByVal target As Object) As Object
        Return DirectCast(target, frmLeaveSpecific).LeavePanel
    End Function

    Friend Shared Function ReadTotalMinutes(ByVal target As Object) As Integer
        Return DirectCast(target, clLeaveReq).TotalMinutes
    End Function

    Friend Shared Sub SetCellStyleName(ByVal target As Object, ByVal value As Object)
        ' The value must be a String; the grid style's name is replaced in place.
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).Name = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetForceRoleSelect(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, RosterStrip).ForceRoleSelect = value
    End Sub

    ''' <summary>
    ''' IncludeTerminated is passed through unchanged to decide whether terminated staff can match.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function ReadSelectedKey(ByVal target As Object) As Object
        Return DirectCast(target, uctSortedCombo).SelectedKey
    End Function

    Friend Shared Function GetCurrentDateValue() As Date
        ' Today gives the local date with the time part at midnight.
        Return Today
    End Function

    Friend Shared Function GetMaroonColor() As Color
        Return Color.Maroon
    End Function

    Friend Shared Function ReadClearMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStrip).tsmiClear
    End Function

    Friend Shared Function ReadCutMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStrip).tsmiCut
    End Function

    Friend Shared Function ReadLeaveShiftStruct(ByVal target As Object) As Object
        Return DirectCast(target, clsLeaveDates.clsLeaveDate).getLeaveShiftStruct
    End Function

    Friend Shared Function ReadPasteMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStrip).tsmiPaste
    End Function

    Friend Shared Function ReadStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, clsLeaveDates.clsLeaveDate).getStaffCode
    End Function

    Friend Shared Function ReadToolTip(ByVal target As Object) As Object
        Return DirectCast(target, frmLeaveSpecific).MainToolTip
    End Function

    Friend Shared Function ReadLeaveDate(ByVal leave As Object) As Date
        Return DirectCast(leave, clsLeaveDates.clsLeaveDate).getDateOfLeave
    End Function

    ''' <summary>
    ''' The text colour of a day off, drawn on the maroon day-off background.
    ''' </summary>
    Friend Shared Function GetDayOffForeColor() As Color
        Return Color.White
    End Function

    ''' <summary>
    ''' A date is shown as a day off when it is a public or local holiday.
    ''' </summary>
    Friend Shared Function TestDateRule(ByVal onDate As Date) As Boolean
        ' Public holidays are checked first. A missing table counts as no holiday rather than an
        ' error, and a date found in either table returns True.
        If _comodFiles.PubHols IsNot Nothing AndAlso _comodFiles.PubHols.PubHolEntry(onDate) IsNot Nothing Then Return True
        Return _comodFiles.LocHols IsNot Nothing AndAlso _comodFiles.LocHols.PubHolEntry(onDate) IsNot Nothing
    End Function

    Friend Shared Sub AttachClickHandler(ByVal item As Object, ByVal handler As EventHandler)
        ' Adding the same handler twice makes it run twice on each click.
        AddHandler DirectCast(item, ToolStripItem).Click, handler
    End Sub

    ' The colours of the theme in force.
    Friend Shared Function FetchDefaultValue() As Object
        Return Helpers2.SkinModule.CreateTheme()
    End Function

    ' How a leave date reads (staff, date, leave times, total), to tell whether it changed.
    Friend Shared Function DescribeLeaveDate(ByVal leaveDate As Object) As String
        Return DirectCast(leaveDate, clsLeaveDates.clsLeaveDate).ToString()
    End Function
End Class
End Namespace
