' Lays out the staff-count area of the roster: a panel with an expand button, a top staff strip
' and one labelled strip per department, plus the roster scrollbar. AddStaffHourPanel places
' pnlStaffCount inside a parent and empties it. It disposes every child except the controls held
' in fields, so running it again removes the strips left by the previous setupStaffHourStrips run.
' setupStaffHourStrips then stacks the strips downward and places chkShowRatio below them. When
' AppSettings.ControlHelpers.CaptureInProgress is set, each method drops the 10-pixel margins and
' offsets, and the panel turns white.
Namespace WelroDex
    Partial Friend Class uctRosterAPIv2_0
        Inherits UserControl

#Region "Constants"
#Region "Shift Selection"
#Region "Small Shift Selectors"
#End Region
#End Region
#End Region

#Region "Controls"
        ' Repeats pnlStaffCount and btnExpandStaffStrip of uctRosterAPIv2_0.vb (lines 142-144), the WithEvents copies that are built.
#If False Then
        Private Property pnlStaffCount As Panel
        Private Property btnExpandStaffStrip As Button
#End If
#End Region

#Region "Methods Specific to workplan roster"

        ''' <summary>
        ''' Width is passed as 0, but the BoundsSpecified flags leave it out, so the scrollbar keeps
        ''' its width. In capture mode its height runs from FIRST_SHIFT_SELECTOR_TOP to the bottom
        ''' of the shift parent. Otherwise it covers SHIFT_SELECTOR_COUNT - 1 rows: for example, 10
        ''' selectors of height 30 with padding 2 give 9 * 31 = 279.
        ''' </summary>
        Private Sub RepositionScrollbar()

            Dim iXPos As Integer = 0

            If AppSettings.ControlHelpers.CaptureInProgress Then
                iXPos = GetShiftControlParent().Width - vscRoster.Width
                vscRoster.SetBounds(iXPos, FIRST_SHIFT_SELECTOR_TOP, 0, GetShiftControlParent().Height - FIRST_SHIFT_SELECTOR_TOP, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)

            Else
                ' DirectCast throws if GetRosterTabControl returns something that is not a
                ' Control.
                iXPos = DirectCast(GetRosterTabControl(Me), Control).Width - NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT
                vscRoster.SetBounds(iXPos, FIRST_SHIFT_SELECTOR_TOP, 0, (SHIFT_SELECTOR_COUNT - 1) * (SHIFT_SELECTOR_HEIGHT + SHIFT_SELECTOR_PADDING - 1), BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)
            End If

        End Sub

        Private Sub AddStaffHourPanel(ByVal Parent As Control)
            pnlStaffCount.Visible = True
            If AppSettings.ControlHelpers.CaptureInProgress Then
                pnlStaffCount.BackColor = Color.White
                pnlStaffCount.SetBounds(0, 0, Parent.Width, STAFF_STRIP_HEIGHT)
            Else
                pnlStaffCount.BackColor = Color.Moccasin
                pnlStaffCount.SetBounds(10, 10, Parent.Width - 20, STAFF_STRIP_HEIGHT)
            End If
            pnlStaffCount.Parent = Parent
            pnlStaffCount.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            pnlStaffCount.Name = "pnlStaffCount"
            pnlStaffCount.BringToFront()
            ' Clearing drops strips and labels from an earlier layout, because
            ' setupStaffHourStrips adds new ones without clearing; the button is re-added below.
            ' Those strips and department labels are disposed; the controls held in fields are reused.
            Dim oldControls(pnlStaffCount.Controls.Count - 1) As Control
            ' The children are copied to an array before Clear, because Clear would leave nothing
            ' to walk. With no children the array is empty and the loop does nothing.
            pnlStaffCount.Controls.CopyTo(oldControls, 0)
            pnlStaffCount.Controls.Clear()
            ' Array.IndexOf compares by reference here, so only these exact instances survive.
            ' Every other child is disposed, including any earlier mssStaff.
            Dim keptControls() As Control = {btnExpandStaffStrip, chkShowRatio, lblStaff, lblNewLookStaffBorder, _totalHoursLabel}
            For Each oldControl As Control In oldControls
                If Array.IndexOf(keptControls, oldControl) < 0 Then
                    oldControl.Dispose()
                End If
            Next

            ' The looked-up value must be a hex code point; it becomes a single character.
            btnExpandStaffStrip.Text = convertUnicodeToString(CStr(LookupByIndex(1005716)))
            btnExpandStaffStrip.Font = New Font(btnExpandStaffStrip.Font.Name, 5)
            btnExpandStaffStrip.Width = 20
            btnExpandStaffStrip.Height = STAFF_STRIP_HEIGHT
            btnExpandStaffStrip.FlatStyle = FlatStyle.Flat
            ' This runs after the panel has been sized, so the button lands at the right edge: a
            ' 480-wide panel gives Left 460. The right anchor keeps it there on resize.
            btnExpandStaffStrip.Left = pnlStaffCount.Width - btnExpandStaffStrip.Size.Width
            btnExpandStaffStrip.BackColor = Color.White
            btnExpandStaffStrip.ForeColor = Color.Black
            btnExpandStaffStrip.Parent = pnlStaffCount
            btnExpandStaffStrip.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Uses the same department test that makes setupStaffHourStrips stop before adding
            ' department strips.
            btnExpandStaffStrip.Visible = _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0
        End Sub

        ''' <summary>
        ''' Parses hex and returns one UTF-16 character; for example "41" gives 65, then "A". Empty
        ''' or non-hex input throws FormatException.
        ''' </summary>
        Private Function convertUnicodeToString(ByVal charString As String) As String
            Dim hexvalue As Integer
            Dim strValue As String = ""


            hexvalue = Int32.Parse(charString, System.Globalization.NumberStyles.HexNumber)
            strValue = ChrW(hexvalue).ToString

            Return strValue

        End Function

#End Region

#Region "Methods specific to API roster"
        Private Sub setupStaffHourStrips(ByVal span As clPeriod, ByVal blockLength As Byte)
            Dim yPos As Integer
            Dim dept As Integer
            Dim xPos As Integer

            ' Rostering by employee shows no staff counts; the panel is hidden and nothing is
            ' added.
            If mbRosterByEmployee Then
                pnlStaffCount.Visible = False
                Exit Sub
            End If

            pnlStaffCount.Visible = True
            ' mssStaff is replaced on each call.
            mssStaff = New StaffStrip(SHIFT_SELECTOR_WIDTH, STAFF_STRIP_HEIGHT, span, blockLength)

            mssStaff.Parent = pnlStaffCount

            mssStaff.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

            ' With SHIFT_SELECTORS_LEFT 100, the strip sits at X 90, or at 100 while capturing.
            xPos = SHIFT_SELECTORS_LEFT - If(AppSettings.ControlHelpers.CaptureInProgress, 0, 10)
            ' The top strip sits 42 pixels above the first shift selector; the department rows
            ' start one pixel below it.
            yPos = FIRST_SHIFT_SELECTOR_TOP - 42
            mssStaff.SetBounds(xPos, yPos, 0, 0, BoundsSpecified.Location)

            mssStaff.BringToFront()

            'set the top to be just below the staff strip
            yPos = mssStaff.Bottom + 1

            'if no depts are used, no need to do anything further
            If Not _comodFiles.Depts.Use OrElse _comodFiles.Depts.Items.Count <= 0 Then
                ' When departments are off, chkShowRatio keeps whatever placement and visibility
                ' it already had.
                Exit Sub
            End If

            For dept = 0 To sortedDeptsList.Count - 1
                ' Admins, and everyone when RestrictDepartments is off, see every department.
                If _comodFiles.Access.RestrictDepartments AndAlso Not _comodFiles.Access.IsAdmin() Then

                    If Not _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sortedDeptsList(dept)) Then
                        Continue For
                    End If
                End If

                Dim newStaffStrip As New StaffStrip(SHIFT_SELECTOR_WIDTH, STAFF_STRIP_HEIGHT, span, blockLength)
                Dim deptLabel As New Label

                deptLabel.Text = sortedDeptsList.Item(dept) & ":  "
                deptLabel.Top = yPos
                deptLabel.ForeColor = Color.Black
                deptLabel.Left = 5
                deptLabel.AutoSize = True
                deptLabel.Font = New Font(deptLabel.Font.Name, 7.25F, FontStyle.Bold)
                deptLabel.Parent = pnlStaffCount
                ' Sent to back so the strip, brought to front, overlaps the label where they meet.
                deptLabel.SendToBack()

                newStaffStrip.Name = CStr(LookupByIndex(1005728)) & sortedDeptsList.Item(dept)

                xPos = SHIFT_SELECTORS_LEFT - 10
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    xPos = SHIFT_SELECTORS_LEFT
                End If

                newStaffStrip.SetBounds(xPos, yPos, 0, 0, BoundsSpecified.Location)

                ' Skipped departments leave no gap, because yPos advances only for strips that are
                ' added.
                yPos = yPos + (newStaffStrip.Height + 1)

                newStaffStrip.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                newStaffStrip.Parent = pnlStaffCount
                newStaffStrip.BringToFront()
            Next

            chkShowRatio.Parent = pnlStaffCount
            chkShowRatio.Top = yPos + 5
            chkShowRatio.AutoSize = True
            chkShowRatio.Font = New Font(chkShowRatio.Font.Name, 7.25F, FontStyle.Bold)
            chkShowRatio.Text = "Show Ratios"
            ' Right is in parent coordinates; a panel at Left 10 that is 480 wide gives Right 490,
            ' so the checkbox ends 300 pixels short of that.
            chkShowRatio.Left = pnlStaffCount.Right - chkShowRatio.Width - 300
            ' Placed one way or another, the checkbox shows only if the ShowRatios setting is on.
            chkShowRatio.Visible = _comodFiles.GarviDex.ShowRatios
        End Sub
#End Region

#Region "Shared Department stuff versions 2.0"
#End Region

    End Class
End Namespace
