' Builds and shows, on demand, a modal window listing leave requests from grdRequests, each
' followed by a row saying which staff collide with it, and places and fills tooltips for the
' availability grid. The collision window reads its data from btnShowCollisions.Tag, a sorted list
' keyed by a request row's user-column value, mapping staff codes to date lists; without that Tag
' it only shows a message. Tooltip text comes from a hidden column of grdAvailability, and
' PositionTooltip moves the popup beside the hovered cell.
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Private Sub ShowCollisionsDialog(sender As Object, e As System.EventArgs)

        ' A missing Tag means no collision data is present, so the user gets a notice and no
        ' window opens.
        If btnShowCollisions.Tag Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(688890), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Dim ht As SortedList(Of String, SortedList(Of String, List(Of Date)))
        ht = CType(btnShowCollisions.Tag, SortedList(Of String, SortedList(Of String, List(Of Date))))

        Dim oFrm As New Form
        Dim grd1 As New C1FlexGrid, iWidth As Integer, rowRequests As Integer, t As String, theRow As Integer
        Dim colRequests As Integer, arLeaveDates As SortedList(Of String, List(Of Date)), usrName As String, msg As String, colLast As Integer
        Dim lastRequestRow As Integer, lastCopyCol As Integer, colCopy As Integer, colHide As Integer, sCode As String
        Dim panel As New Panel, button As New Button

        oFrm.StartPosition = FormStartPosition.CenterParent

        button.Text = StringTable.StringTable.GetMessageText(36414)
        oFrm.Text = StringTable.StringTable.GetMessageText(688730)

        ' Closing the window ends ShowDialog below, so the form can then be disposed.
        AddHandler button.Click, AddressOf oFrm.Close
        panel.Controls.Add(button)
        panel.Height = button.Height + 20

        button.Dock = DockStyle.Right

        oFrm.Controls.Add(panel)
        panel.Dock = DockStyle.Bottom
        oFrm.Padding = New Padding(10)
        panel.Padding = oFrm.Padding

        oFrm.Controls.Add(grd1)
        grd1.BringToFront()

        Helpers2.SkinModule.SkinFormAndFitScreen(oFrm, True)

        grd1.Dock = DockStyle.Fill
        ' Spill lets text in one cell flow into empty neighbouring cells, but only in rows whose
        ' AllowMerging is set.
        grd1.AllowMerging = AllowMergingEnum.Spill
        grd1.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue

        Dim myStyle As C1.Win.C1FlexGrid.CellStyle

        myStyle = grd1.Styles.Add(StringTable.StringTable.GetMessageText(688768))
        myStyle.WordWrap = True
        myStyle.TextAlign = TextAlignEnum.LeftTop

        grd1.Styles.Add(StringTable.StringTable.GetMessageText(688780)).TextAlign = TextAlignEnum.LeftTop

        Dim collisionStyle As C1.Win.C1FlexGrid.CellStyle
        collisionStyle = grd1.Styles.Add(StringTable.StringTable.GetMessageText(688786))
        collisionStyle.TextAlign = TextAlignEnum.LeftTop
        collisionStyle.BackColor = Color.Yellow

        ' The window is 10% wider than the requests grid, e.g. a 600-pixel grid gives 660.
        iWidth = CInt(grdRequests.Width * 1.1)

        grd1.Rows.Count = 1
        ' The last source column is not copied: with 10 source columns the new grid gets 9, and
        ' the loop copies captions and names for columns 1 to 8, column 0 being the fixed header
        ' column.
        grd1.Cols.Count = grdRequests.Cols.Count - 1

        colLast = grd1.Cols.Count - 1

        For colRequests = 1 To colLast

            grd1(0, colRequests) = grdRequests.Cols(colRequests).Caption
            grd1.Cols(colRequests).Name = grdRequests.Cols(colRequests).Name

        Next

        grd1.Cols(StringTable.StringTable.GetMessageText(682916)).Visible = False
        grd1.Cols(StringTable.StringTable.GetMessageText(67442)).Visible = False
        grd1.Cols(StringTable.StringTable.GetMessageText(43298)).Visible = False

        theRow = 0

        lastRequestRow = grdRequests.Rows.Count - 1

        For rowRequests = 1 To lastRequestRow

            ' Rows with the excluded status get neither a copied row nor a collision row.
            If grdRequests(rowRequests, StringTable.StringTable.GetMessageText(184690)) <> _excludedStatus Then

                theRow = grd1.AddItem("").Index

                usrName = CStr(grdRequests(rowRequests, StringTable.StringTable.GetMessageText(682916)))

                ' Cells are copied only up to the column just before the one named here, and by
                ' position, so both grids share column order.
                lastCopyCol = grdRequests.Cols.IndexOf(StringTable.StringTable.GetMessageText(682478)) - 1

                For colCopy = 1 To lastCopyCol
                    grd1(theRow, colCopy) = grdRequests(rowRequests, colCopy)
                Next

                msg = ""

                If ht.ContainsKey(usrName) Then

                    arLeaveDates = ht(usrName)

                    ' One line per staff code: the staff name, a display name, and the date span.
                    For Each sCode In arLeaveDates.Keys

                        t = StringTable.StringTable.GetMessageText(257310) & App.RosterHelpers.CurrentStaff.FullNameFromCode(sCode, True, True, True, False)
                        t = t & StringTable.StringTable.GetMessageText(44902) & RosterRules2.StaffRosterHelpers.GetStaffDisplayName(modSession.Username, sCode) & StringTable.StringTable.GetMessageText(173226)
                        ' Element 0 is read, so each date list must hold at least one date.
                        t = t & StringTable.StringTable.GetMessageText(688804) & arLeaveDates(sCode)(0).ToString(StringTable.StringTable.GetMessageText(16782))

                        ' A single date is shown alone; otherwise the first and last list entries
                        ' form the span, with any middle dates left out.
                        If arLeaveDates(sCode).Count > 1 Then
                            t = t & StringTable.StringTable.GetMessageText(63582) & arLeaveDates(sCode)(arLeaveDates(sCode).Count - 1).ToString(StringTable.StringTable.GetMessageText(16782))
                        End If

                        msg = msg & t & StringTable.StringTable.GetMessageText(12150)

                    Next

                    msg = StringTable.StringTable.GetMessageText(688828) & msg

                Else

                    ' Users missing from the collision list get the fixed no-collision text.
                    msg = StringTable.StringTable.GetMessageText(688864)

                End If

                ' A second row under each request holds the message, so each shown request takes
                ' two rows.
                theRow = grd1.AddItem("").Index

                grd1(theRow, StringTable.StringTable.GetMessageText(272256)) = msg

                ' Any message other than the no-collision text is treated as a collision and given
                ' the yellow style, even when a user's entry lists no staff codes.
                If msg <> StringTable.StringTable.GetMessageText(688864) Then
                    grd1.SetCellStyle(theRow, grd1.Cols(StringTable.StringTable.GetMessageText(682068)).Index, grd1.Styles(StringTable.StringTable.GetMessageText(688786)))
                End If

                grd1.Rows(theRow).AllowMerging = True

            End If

        Next

        ' Every column to the right of the named message column is hidden.
        For colHide = grd1.Cols.IndexOf(StringTable.StringTable.GetMessageText(495742)) + 1 To grd1.Cols.Count - 1
            grd1.Cols(colHide).Visible = False
        Next

        grd1.AutoSizeCols()

        grd1.Cols(StringTable.StringTable.GetMessageText(682478)).Width = 0
        grd1.Cols(StringTable.StringTable.GetMessageText(495742)).Width = 200

        grd1.AutoSizeRows()

        ' Height is 80% of this form's height.
        oFrm.Size = New Size(iWidth, CInt(Me.Size.Height * 0.8))

        oFrm.ShowDialog(Me)
        oFrm.Dispose()

    End Sub

    ''' <summary>
    ''' Places the popup horizontally at the right edge of the hovered cell and vertically at the
    ''' cursor.
    ''' </summary>
    Private Sub PositionTooltip(ByVal sender As Object, ByVal e As C1.Win.C1SuperTooltip.PopupEventArgs)

        Dim pt As Point = Me.PointToClient(Cursor.Position)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(e.Control, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim row As Integer = flex.MouseRow
        Dim col As Integer = flex.MouseCol
        Dim rect As Rectangle = flex.GetCellRect(row, col)
        Dim x As Integer = rect.Right
        ' The loop adds the Left of each non-form ancestor, turning the cell's grid-relative x
        ' into a form-relative one; if it fails, x stays the cell's right edge within the grid.
        Try
            Dim sum As Integer = x
            Dim ctrl As Control
            ctrl = e.Control.Parent
            While ctrl IsNot Nothing
                If Not TypeOf ctrl Is Form Then
                    sum += ctrl.Left
                End If
                ctrl = ctrl.Parent
            End While
            x = sum
        Catch ex As Exception
        End Try
        e.Location = New Point(x + Me.Left, pt.Y + Me.Top)

    End Sub

    Private Sub grdAvailability_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim row As Integer = grdAvailability.MouseRow

        ' Row 0 is the header, and the mouse row is below 0 outside the rows, so in both cases the
        ' tooltip is left as it is.
        If row > 0 Then
            If grdAvailability(row, StringTable.StringTable.GetMessageText(681664)) IsNot Nothing AndAlso grdAvailability(row, StringTable.StringTable.GetMessageText(681664)) <> "" Then
                SuperTooltip.Show(CStr(grdAvailability(row, StringTable.StringTable.GetMessageText(681664))), grdAvailability)
            Else
                SuperTooltip.Hide()
            End If
        End If

    End Sub

End Class
End Namespace
