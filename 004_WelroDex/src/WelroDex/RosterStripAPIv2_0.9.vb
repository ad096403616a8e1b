' Draws a user control's strip of clock-in and clock-out marks. The Paint handler hands its
' Graphics to RenderTo at the control's origin. RenderClockMarks walks the mClockMarks array and
' draws one full-height vertical line per mark at x plus the mark's Offset. Depending on shared
' fields and settings, it also draws a time label and a mobile-clock circle for each mark. Those
' fields are mClockTimeDisplay, ClockTimesDeptFilter and ShowMobileClockInfo, and the label can
' carry a location abbreviation and a role or department suffix.
Option Explicit On

Namespace WelroDex
    Partial Public Class RosterStripAPIv2_0
        Inherits UserControl

        ''' <summary>
        ''' Delegates all painting to RenderTo, with zero offsets so the drawing starts at the
        ''' control's top-left corner.
        ''' </summary>
        Private Sub RosterStrip_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
            Dim g As Graphics

            g = e.Graphics

            RenderTo(g, 0, 0, True)
        End Sub

        ''' <summary>
        ''' The x and y arguments are the drawing origin, and every mark is placed relative to them.
        ''' The same pens, brushes and font serve every mark and are disposed once after the loop.
        ''' </summary>
        Private Sub RenderClockMarks(ByRef gr As Graphics, ByVal x As Integer, ByVal y As Integer)
            ' Modified marks always use this fixed blue pen, whatever the configured in and out
            ' colours are.
            Dim PenClkIn As New Pen(Brushes.Blue, 2)
            Dim clrIn As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockInLineColor)
            Dim clrOut As Color = Color.FromArgb(_comodFiles.Colours.Standard.ClockOutLineColor)
            Dim penIn As New Pen(clrIn, 2)
            Dim penClkOut As New Pen(clrOut, 2)
            Dim br As New SolidBrush(clrIn)
            Dim br2 As New SolidBrush(clrOut)
            Dim fn As New Font(Me.Font.FontFamily, 8, FontStyle.Bold)
            Dim showClockTimes As Boolean
            Dim lastDeptChecked As String
            Dim i As Integer
            Dim cClkInOut As ClockMark
            Dim myStr As String
            Dim dStr As StringFormat
            Dim myStr2 As String
            Dim sLoc As String
            Dim secondDeptFromPreviousItem As String
            Dim secondRole As String

            ' During a capture the 8pt font is replaced by a 7pt one, and the first font is
            ' disposed so it is not left undisposed.
            If AppSettings.ControlHelpers.CaptureInProgress = True Then
                fn.Dispose()
                fn = New Font(Me.Font.FontFamily, 7, FontStyle.Bold)
                AppSettings.ControlHelpers.EnsureMontserratFont(fn)
            End If

            ' Any non-zero display mode turns the labels on, so FLIPPED and the normal mode differ
            ' only in text alignment.
            showClockTimes = (mClockTimeDisplay <> 0)
            lastDeptChecked = ""

            For i = 0 To mClockMarks.Length - 1
                cClkInOut = mClockMarks(i)

                If showClockTimes = True Then
                    myStr = cClkInOut.Time.ToString(True, False)
                    dStr = New StringFormat

                    ' A clock-in label is normally aligned Far, so its text ends at the line and
                    ' sits to its left. A clock-out label is aligned Near, so it starts at the
                    ' line and sits to its right. FLIPPED swaps both sides.
                    If cClkInOut.IsClockIn = True Then
                        dStr.Alignment = IIf(Me.mClockTimeDisplay = enmClockTimeDisplay.FLIPPED, StringAlignment.Near, StringAlignment.Far)
                    Else
                        dStr.Alignment = IIf(Me.mClockTimeDisplay = enmClockTimeDisplay.FLIPPED, StringAlignment.Far, StringAlignment.Near)
                    End If

                    ' An abbreviation is appended only when both location settings are on and the
                    ' mark has a department. The department is the lookup key into LocAbbrevs, and
                    ' a message-text separator goes before the abbreviation.
                    If _comodFiles.UserSettings.Clock.UseLocations = True Then
                        If _comodFiles.UserSettings.Clock.ShowLocAbbrev = True Then
                            sLoc = ""
                            If cClkInOut.Department <> "" Then
                                sLoc = _comodFiles.UserSettings.Clock.LocAbbrevs.Item(cClkInOut.Department)
                            End If

                            If sLoc <> "" Then
                                myStr = myStr & StringTable.StringTable.GetMessageText(25248) & sLoc
                            End If
                        End If
                    End If

                    myStr2 = ""

                    ' The role prompt takes precedence over the department prompt, because the
                    ' department branch is only reached through ElseIf.
                    If _comodFiles.LocOpts.Time.HideRoleDept = False Then
                        If _comodFiles.SiteSettings.PromptForRoleAtClockon = True Then
                            ' With PromptAtClockOutForRoleOrDept on, only odd indexes carry the
                            ' role, and only when the role is non-empty. For marks 0 to 3, labels
                            ' appear on 1 and 3. With it off, even indexes get the suffix even
                            ' when the role is empty.
                            If (Not String.IsNullOrEmpty(cClkInOut.Role) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept = True AndAlso i Mod 2 <> 0) _
                                OrElse (_comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept = False AndAlso i Mod 2 = 0) Then
                                myStr2 = StringTable.StringTable.GetMessageText(4832) & cClkInOut.Role
                            End If
                        ElseIf _comodFiles.SiteSettings.PromptForDeptAtClockon = True Then
                            If (Not String.IsNullOrEmpty(cClkInOut.Department) AndAlso _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept = True AndAlso i Mod 2 <> 0) _
                                OrElse (_comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept = False AndAlso i Mod 2 = 0) Then
                                ' With no filter, the department is shown. A matching department
                                ' is shown and remembered in lastDeptChecked. A non-matching one
                                ' blanks both the time and the suffix, so the mark is drawn as a
                                ' bare line.
                                If ClockTimesDeptFilter = "" Then
                                    myStr2 = StringTable.StringTable.GetMessageText(4832) & cClkInOut.Department
                                ElseIf cClkInOut.Department = ClockTimesDeptFilter Then
                                    If lastDeptChecked <> cClkInOut.Department Then
                                        myStr2 = StringTable.StringTable.GetMessageText(4832) & cClkInOut.Department
                                    Else
                                        myStr2 = ""
                                        myStr2 = StringTable.StringTable.GetMessageText(4832) & cClkInOut.Department
                                    End If
                                    lastDeptChecked = cClkInOut.Department
                                Else
                                    myStr2 = ""
                                    myStr = ""
                                End If
                            ElseIf i > 0 Then
                                If ClockTimesDeptFilter <> "" Then
                                    If Not String.IsNullOrEmpty(mClockMarks(i - 1).Department) Then
                                        If mClockMarks(i - 1).Department <> ClockTimesDeptFilter Then
                                            myStr2 = ""
                                            myStr = ""
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The Modified state outranks the in/out colouring, for the text here and for
                    ' the line below.
                    If cClkInOut.Modified = True Then
                        gr.DrawString(myStr & myStr2, fn, Brushes.Blue, x + cClkInOut.Offset, y, dStr)
                    ElseIf cClkInOut.IsClockIn = True Then
                        gr.DrawString(myStr & myStr2, fn, br, x + cClkInOut.Offset, y, dStr)
                    Else
                        gr.DrawString(myStr & myStr2, fn, br2, x + cClkInOut.Offset, y, dStr)
                    End If
                    ' A new StringFormat is created for each labelled mark, so it is disposed
                    ' inside the loop.
                    dStr.Dispose()
                End If

                ' The line is drawn even when labels are off or blanked, and it runs from y down
                ' by the control's full height.
                If cClkInOut.Modified = True Then
                    gr.DrawLine(PenClkIn, x + cClkInOut.Offset, y, x + cClkInOut.Offset, y + Me.Height)
                ElseIf cClkInOut.IsClockIn = True Then
                    gr.DrawLine(penIn, x + cClkInOut.Offset, y, x + cClkInOut.Offset, y + Me.Height)
                Else
                    gr.DrawLine(penClkOut, x + cClkInOut.Offset, y, x + cClkInOut.Offset, y + Me.Height)
                End If

                If ShowMobileClockInfo = True Then
                    If cClkInOut.IsMobile = True Then
                        secondDeptFromPreviousItem = ""
                        secondRole = ""

                        ' With the proximity check off, CheckProximity receives an empty
                        ' department and role. With it on, the helper is given the mark's own
                        ' department and role, along with the whole array and the index.
                        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = True Then
                            secondDeptFromPreviousItem = mClockMarks(i).Department
                            secondRole = mClockMarks(i).Role
                            GetDepartmentAndRoleFromPreviousOrNextClockEntry(secondDeptFromPreviousItem, secondRole, mClockMarks, i)
                        End If

                        ' A hollow circle is drawn for a manual mobile entry, a time difference of
                        ' more than 5 minutes either way, or any non-empty CheckProximity result.
                        ' Otherwise the circle is filled.
                        If cClkInOut.IsMobileManual = True _
                            OrElse Math.Abs(cClkInOut.MobileTimeDiffMins) > 5 _
                            OrElse CheckProximity(mClockMarks(i), secondDeptFromPreviousItem, secondRole) <> "" Then
                            If cClkInOut.IsClockIn = True Then
                                ' The 7x7 circle starts 4 pixels left of the line and 3 pixels
                                ' below y, so it roughly straddles the line.
                                gr.DrawEllipse(penIn, x + cClkInOut.Offset - 4, y + 3, 7, 7)
                            Else
                                gr.DrawEllipse(penClkOut, x + cClkInOut.Offset - 4, y + 3, 7, 7)
                            End If
                        Else
                            If cClkInOut.IsClockIn = True Then
                                gr.FillEllipse(br, x + cClkInOut.Offset - 4, y + 3, 7, 7)
                            Else
                                gr.FillEllipse(br2, x + cClkInOut.Offset - 4, y + 3, 7, 7)
                            End If
                        End If
                    End If
                End If

                cClkInOut = Nothing
            Next 'each clockin / out mark on the time display

            PenClkIn.Dispose()
            penIn.Dispose()
            penClkOut.Dispose()
            br.Dispose()
            br2.Dispose()
            fn.Dispose()

        End Sub

    End Class
End Namespace
