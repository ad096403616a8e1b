' Draws the clock-in and clock-out markers of a roster strip and builds the hover text for its
' splits. RenderClockMarks walks mClockMarks in order and, at each mark's offset, draws a
' full-height line, an optional time label with location and role or department text, and a circle
' for mobile entries. For proximity checks on mobile entries,
' GetDepartmentAndRoleFromPreviousOrNextClockEntry borrows the department and role from the paired
' neighbouring mark. The Paint handler sends all drawing through RenderTo, and
' GetToolTipTextWhenDoingNothing turns one split's span, department and role into a single line of
' text.
Option Explicit On
Imports Microsoft.Win32, C1.C1Pdf, CURLEHelper, C1.Win.C1FlexGrid, System.IO, C1.Win.C1Report
Imports C1.Win.C1Chart
Imports C1.C1Report
Imports CheckerAPI
Imports C1.Util.Win
Imports System.Drawing.Drawing2D
Imports WelroDex.BridaToV1_API

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl

    ''' <summary>
    ''' Each mark is drawn at x + Offset, starting at y. The pens, brushes and font made here are
    ''' disposed after the loop. The modified brush is the stock Brushes.Blue, so it is not
    ''' disposed.
    ''' </summary>
    Private Sub RenderClockMarks(ByRef gr As Graphics, x As Integer, y As Integer, iend As Integer)
        Dim pnModified As New Pen(Brushes.Blue, 2)
        Dim clrClockIn As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockInLineColor)
        Dim clrClockOut As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockOutLineColor)
        Dim pnClockIn As New Pen(clrClockIn, 2)
        Dim pnClockOut As New Pen(clrClockOut, 2)
        Dim bshClockTime As New SolidBrush(clrClockIn)
        Dim bshClockTimeOut As New SolidBrush(clrClockOut)
        Dim bshClocktimeModified As Brush = Brushes.Blue
        Dim fnt As Font = New Font(Me.Font.FontFamily, 8, FontStyle.Bold)
        Dim oUtils As New Utils()

        ' During a capture the 8pt font is disposed and replaced with a 7pt bold font before the
        ' helper gets it.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            fnt.Dispose()
            fnt = New Font(Me.Font.FontFamily, 7, FontStyle.Bold)
            AppSettings.ControlHelpers.EnsureMontserratFont(fnt)
        End If

        ' Time labels are drawn only when the display mode is not STANDARD. Lines and mobile
        ' circles are drawn in every mode.
        Dim bVertical As Boolean = (mClockTimeDisplay <> enmClockTimeDisplay.STANDARD)
        Dim sLastDept As String = ""
        Dim sClockTimeString, sDept, sLocAbbrev, sDeptInBehind, sRoleInBehind As String
        Dim iClockIndex As Integer
        Dim fmt As StringFormat
        Dim cl As ClockMark

        For iClockIndex = 0 To mClockMarks.Length - 1
            cl = mClockMarks(iClockIndex)

            If bVertical Then
                sClockTimeString = cl.Time.ToString(True, False)

                fmt = New StringFormat()
                ' A Far alignment ends the text at the line and a Near one starts it there.
                ' Clock-in and clock-out labels therefore sit on opposite sides of their lines,
                ' and FLIPPED swaps both sides.
                If cl.IsClockIn Then
                    fmt.Alignment = If(
                        mClockTimeDisplay = enmClockTimeDisplay.FLIPPED,
                        StringAlignment.Near,
                        StringAlignment.Far
                    )
                Else
                    fmt.Alignment = If(
                        mClockTimeDisplay = enmClockTimeDisplay.FLIPPED,
                        StringAlignment.Far,
                        StringAlignment.Near
                    )
                End If

                ' An abbreviation is looked up only for a non-empty department. It is appended
                ' after a separator only when the lookup gives a non-empty value.
                If _comodFiles.UserSettings.Clock.UseLocations AndAlso _comodFiles.UserSettings.Clock.ShowLocAbbrev Then
                    sLocAbbrev = ""
                    If cl.Department <> "" Then
                        sLocAbbrev = _comodFiles.UserSettings.Clock.LocAbbrevs(cl.Department)
                    End If
                    If sLocAbbrev <> "" Then
                        sClockTimeString = sClockTimeString & GetResourceString(25248) & sLocAbbrev
                    End If
                End If

                sDept = ""

                If Not _comodFiles.LocOpts.Time.HideRoleDept Then
                    If _comodFiles.SiteSettings.PromptForRoleAtClockon Then
                        ' The mark's position decides whether a role is shown. With clock-out
                        ' prompting on, a role shows only on odd indexes (1, 3, ...) and only when
                        ' it is non-empty. With prompting off, a role shows on even indexes (0, 2,
                        ' ...) even when it is empty.
                        If (Not String.IsNullOrEmpty(cl.Role) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClockIndex Mod 2 <> 0) OrElse
                           (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClockIndex Mod 2 = 0) Then
                            sDept = GetResourceString(4832) & cl.Role
                        End If
                    ElseIf _comodFiles.SiteSettings.PromptForDeptAtClockon Then
                        If (Not String.IsNullOrEmpty(cl.Department) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClockIndex Mod 2 <> 0) OrElse
                           (Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept AndAlso iClockIndex Mod 2 = 0) Then
                            ' With no filter every qualifying department is shown. With a filter,
                            ' a matching department is labelled only when it differs from the last
                            ' one shown, so a run of equal departments is labelled once. A mark
                            ' outside the filter loses both its time and department text and keeps
                            ' only its line.
                            If ClockTimesDeptFilter = "" Then
                                sDept = StringTable.StringTable.GetMessageText(4832) & cl.Department
                            ElseIf cl.Department = ClockTimesDeptFilter Then
                                If sLastDept = cl.Department Then
                                    sDept = ""
                                Else
                                    sDept = GetResourceString(4832) & cl.Department
                                End If
                                sLastDept = cl.Department
                            Else
                                sDept = ""
                                sClockTimeString = ""
                            End If
                        ElseIf iClockIndex > 0 AndAlso ClockTimesDeptFilter <> "" AndAlso
                               Not String.IsNullOrEmpty(mClockMarks(iClockIndex - 1).Department) AndAlso
                               mClockMarks(iClockIndex - 1).Department <> ClockTimesDeptFilter Then
                            ' On the other parity, a mark is left unlabelled when the mark before
                            ' it has a department outside the active filter. The second mark of a
                            ' pair is then hidden along with the first.
                            sDept = ""
                            sClockTimeString = ""
                        End If
                    End If
                End If

                ' A modified mark is always blue, whatever its direction. The line below follows
                ' the same order of precedence.
                If cl.Modified Then
                    gr.DrawString(sClockTimeString & sDept, fnt, bshClocktimeModified, x + cl.Offset, y, fmt)
                ElseIf cl.IsClockIn Then
                    gr.DrawString(sClockTimeString & sDept, fnt, bshClockTime, x + cl.Offset, y, fmt)
                Else
                    gr.DrawString(sClockTimeString & sDept, fnt, bshClockTimeOut, x + cl.Offset, y, fmt)
                End If
                ' A new StringFormat is created for each labelled mark, so it is disposed inside
                ' the loop.
                fmt.Dispose()
            End If

            If cl.Modified Then
                ' The line runs from y down by the full control height.
                gr.DrawLine(pnModified, x + cl.Offset, y, x + cl.Offset, y + Me.Height)
            ElseIf cl.IsClockIn Then
                gr.DrawLine(pnClockIn, x + cl.Offset, y, x + cl.Offset, y + Me.Height)
            Else
                gr.DrawLine(pnClockOut, x + cl.Offset, y, x + cl.Offset, y + Me.Height)
            End If

            If ShowMobileClockInfo AndAlso cl.IsMobile Then
                sDeptInBehind = ""
                sRoleInBehind = ""

                ' By default the proximity check uses the mark's own department and role. When the
                ' site setting is on, the helper may replace them with those of the paired mark.
                If _comodFiles.SiteSettings.EnableMobileClockProximityCheck Then
                    sDeptInBehind = mClockMarks(iClockIndex).Department
                    sRoleInBehind = mClockMarks(iClockIndex).Role
                    GetDepartmentAndRoleFromPreviousOrNextClockEntry(sDeptInBehind,
                                                                     sRoleInBehind,
                                                                     mClockMarks,
                                                                     iClockIndex)
                End If

                ' A hollow circle marks a manual entry, a device time more than 5 minutes off in
                ' either direction (-6 gives 6, which exceeds 5), or a proximity result that is
                ' not empty. Otherwise the circle is filled: clock-in colour for a clock-in and
                ' red for a clock-out.
                If cl.IsMobileManual OrElse Math.Abs(cl.MobileTimeDiffMins) > 5 OrElse
                   CheckProximity(mClockMarks(iClockIndex), sDeptInBehind, sRoleInBehind) <> "" Then
                    If cl.IsClockIn Then
                        ' The 7x7 circle starts 4 px left of the line and 3 px below y.
                        gr.DrawEllipse(pnClockIn, x + cl.Offset - 4, y + 3, 7, 7)
                    Else
                        gr.DrawEllipse(pnClockOut, x + cl.Offset - 4, y + 3, 7, 7)
                    End If
                Else
                    If cl.IsClockIn Then
                        gr.FillEllipse(bshClockTime, x + cl.Offset - 4, y + 3, 7, 7)
                    Else
                        gr.FillEllipse(Brushes.Red, x + cl.Offset - 4, y + 3, 7, 7)
                    End If
                End If
            End If

            cl = Nothing
        Next

        pnModified.Dispose()
        pnClockIn.Dispose()
        pnClockOut.Dispose()
        bshClockTime.Dispose()
        bshClockTimeOut.Dispose()
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Department and Role are overwritten only when a paired mark is found, so otherwise the
    ''' caller's values stay unchanged. Neighbours are read from mClockMarks.
    ''' </summary>
    Private Sub GetDepartmentAndRoleFromPreviousOrNextClockEntry(ByRef Department As String,
                                                                 ByRef Role As String,
                                                                 ClockMarks As ClockMark(),
                                                                 ClockIndex As Integer)

        ' With no proximity type set, the values are left unchanged.
        If _comodFiles.SiteSettings.ProximityType = enmProximityType.None Then
            Exit Sub
        End If

        ' With clock-out prompting on, a clock-in takes its values from the clock-out right after
        ' it. For example, a clock-in at index 2 takes index 3's department and role when index 3
        ' is a clock-out.
        If _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then

            If ClockMarks(ClockIndex).IsClockIn Then
                ' The last mark has no following entry, so the bounds test comes first.
                If ClockIndex < mClockMarks.Count - 1 AndAlso Not mClockMarks(ClockIndex + 1).IsClockIn Then
                    Department = mClockMarks(ClockIndex + 1).Department
                    Role = mClockMarks(ClockIndex + 1).Role
                End If
            End If
        Else

            ' With prompting off, only a clock-out borrows, and only from a clock-in directly
            ' before it. Index 0 has no predecessor and keeps its own values.
            If Not mClockMarks(ClockIndex).IsClockIn Then

                If ClockIndex > 0 Then
                    If mClockMarks(ClockIndex - 1).IsClockIn Then
                        Department = mClockMarks(ClockIndex - 1).Department
                        Role = mClockMarks(ClockIndex - 1).Role
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Painting renders the whole strip from the control's origin.
    ''' </summary>
    Private Sub RosterStrip_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        RenderTo(e.Graphics, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Returns an empty string when the split has no span. Otherwise it returns "start to end",
    ''' then the department text when that department is visible, then a separator and the role name
    ''' when a role is set.
    ''' </summary>
    Public Function GetToolTipTextWhenDoingNothing(iSplit As Integer) As String
        Dim sTooltip As String

        If Not Splits.Item(iSplit).Span Is Nothing Then
            Dim sdIndex, sRoleIndex As String

            sdIndex = Splits(iSplit).DeptIndex
            sRoleIndex = Splits(iSplit).RoleIndex

            Dim sDeptName As String = ""
            Dim sRoleName As String = ""

            ' A negative index means no department is assigned, so no name is added.
            If sdIndex >= 0 Then
                If mbDeptVisible(sdIndex) Then
                    sDeptName = GetResourceString(44902) & GetDeptName(sdIndex) & StringTable.StringTable.GetMessageText(16844)
                End If
            End If

            If sRoleIndex >= 0 Then
                sRoleName = GetRoleName(sRoleIndex)
            End If

            'Need to write start time/finish time to tooltip
            sTooltip = CStr(Splits(iSplit).Span.StartTime) + " to " + CStr(Splits(iSplit).Span.EndTime)

            ' The tooltip is trimmed in the role-less branch and again at the end, so the result
            ' never has leading or trailing spaces whichever branch runs.
            sTooltip = sTooltip & If(sDeptName <> "", sDeptName, "")

            If sRoleName <> "" Then
                sTooltip = sTooltip & GetResourceString(4832) & sRoleName
            Else
                sTooltip = Trim(sTooltip)
            End If

            sTooltip = Trim(sTooltip)

            Return sTooltip
        End If

        Return ""
    End Function
End Class
End Namespace
