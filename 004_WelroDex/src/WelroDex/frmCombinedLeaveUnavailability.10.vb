' Loads the staff leave dates and availability lists into the form, then prunes the availability
' list before converting it into the Avail printing structure. The prune drops terminated staff's
' items that start within the next twelve months, then drops any staff entry left with no items.
' If pruning empties the list, it is read once more and that second result is used without
' pruning. A count routine fills the leave and unavailability labels, and a font helper always
' returns a usable font.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    ''' <summary>
    ''' Gates the leave-count label in GetSportalCounts; when False that label is left unchanged.
    ''' </summary>
    Dim mIsSportalAdmin As Boolean

    ' Repeats LeaveRequestCount and UnavailabilityRequestCount of frmCombinedLeaveUnavailability.2.vb (lines 23 and 33), the copies that are built.
#If False Then
    Public Property LeaveRequestCount As Integer
    Public Property UnavailabilityRequestCount As Integer
#End If

    Public Sub ReadLeaveAndAvailability(ByVal LockFiles As Boolean)
        Dim LD As String
        Dim A As Integer, B As Integer
        Dim StaffIdx As Integer
        Dim DS As Date, YR As Integer
        Dim Terminated As Boolean

        DS = Now
        YR = DS.Year - 1
        LD = YR.ToString

        LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, LD, LockFiles, True)
        ' Both fields are filled from gLeaveDates, which LoadLeaveDates has just filled, each
        ' through its own Clone call.
        _leaveDates = Clone(gLeaveDates)
        LeaveDates = Clone(gLeaveDates)
        ControlTools.ControlLayout.Apply(Me)

        ' On a failed read the form is closed and Avail is never built.
        If Not ReadAvailabilityAPI2_0(Nothing, _availabilityList2, _availabilityList, True, _earliestLeaveDate) Then
            CloseForm(Me)
            Exit Sub
        End If

        ' Runs from the last index down so RemoveAt on entry B, or item A below, never shifts an
        ' entry still to be visited.
        For B = GetAvailabilityListCount(_availabilityList.Items) - 1 To 0 Step -1
            StaffIdx = FindStaffIndex(StaffAPI, CStr(_availabilityList.Items(B).StaffId), True)
            ' Staff missing from StaffAPI are treated as terminated, so their near-term items are
            ' removed.
            If StaffIdx = -1 Then
                Terminated = True
            ElseIf StaffAPI.Items(StaffIdx).TerminationDate.Set Then
                ' Terminated only when the termination date is earlier than five days before the
                ' current time.
                Terminated = CompareDates(StaffAPI.Items(StaffIdx).TerminationDate.Value, GetCurrentDateTime().AddDays(-5)) < 0
            Else
                Terminated = False
            End If

            With _availabilityList.Items(B)
                For A = GetAvailabilityItemCount(.Items) - 1 To 0 Step -1
                    ' Times are cut to midnight so the twelve-month comparison is made by whole
                    ' day.
                    .Items(A).StartDate = .Items(A).StartDate.Date
                    .Items(A).EndDate = .Items(A).EndDate.Date
                    ' Items starting twelve months out or later are kept, even for terminated
                    ' staff.
                    If .Items(A).StartDate < Now.AddMonths(12).Date Then
                        If Terminated Then
                            .Items.RemoveAt(A)
                        End If
                    End If
                Next
            End With

            If _availabilityList.Items(B).Items.Count = 0 Then
                _availabilityList.Items.RemoveAt(B)
            End If
        Next

        ' The list emptied by pruning is replaced by a fresh read, which this routine does not
        ' prune again.
        If GetAvailabilityListCount(_availabilityList.Items) = 0 Then
            If Not ReadAvailabilityAPI2_0(Nothing, _availabilityList2, _availabilityList, True, _earliestLeaveDate) Then
                CloseForm(Me)
                Exit Sub
            End If
        End If

        Avail = AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertToclAvailabilityForPrinting(_availabilityList)
        ControlTools.ControlLayout.ResetCursor(Me)
    End Sub

    Public Sub GetSportalCounts()
        Dim LeaveLabel As Label
        If mIsSportalAdmin Then
            SetLabelText(GetLblLeaveCount(Me), IntToString(LeaveRequestCount))
            LeaveLabel = CType(GetLblLeaveCount(Me), Label)
            ' The count text is set first, then read back and extended with a looked-up suffix.
            SetLabelText(LeaveLabel, ConcatStrings(GetLabelText(LeaveLabel), LookupString(682514)))
        End If
        ' The unavailability label is updated only when AvailabilityOff is True.
        If AvailabilityOff Then
            Me.lblUnavailabilityCount.Text = UnavailabilityRequestCount
            SetLabelText(Me.lblUnavailabilityCount, ConcatStrings(Me.lblUnavailabilityCount.Text, LookupString(682578)))
        End If
        ProcessPendingEvents()
    End Sub

    Private Function CreateFontOrDefault(ByVal pFont As Font, ByVal pStyle As FontStyle) As Font
        Dim NewFont As Font = Nothing
        Dim CustomFont As Font
        ' A missing font becomes an 8.25-point regular font named by string 35834, so its size is
        ' used below.
        If pFont Is Nothing Then
            pFont = New Font(StringTable.StringTable.GetMessageText(35834), 8.25F, FontStyle.Regular)
        End If
        Try
            If AppSettings.ControlHelpers.CaptureInProgress Then
                ' During capture, the looked-up font name is combined with pFont's size and the
                ' requested style.
                CustomFont = New Font(CStr(LookupString(35834)), GetFontSize(pFont), pStyle)
                AppSettings.ControlHelpers.EnsureMontserratFont(CustomFont)
                NewFont = CustomFont
            Else
                NewFont = New Font(pFont, pStyle)
            End If
        Catch ex As Exception
            ' Any failure returns an 8.25-point regular font, dropping the requested style.
            NewFont = New Font(CStr(LookupString(35834)), 8.25F, FontStyle.Regular)
        End Try
        Return NewFont
    End Function
End Class
End Namespace
