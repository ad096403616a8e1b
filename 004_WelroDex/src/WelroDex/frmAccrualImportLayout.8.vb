' Supports a form where labels are dragged onto a file-preview grid to build an accrual import
' layout. A label's Tag holds drag state while it moves. A disabled label counts as placed, and
' clearing a grid cell re-enables it. ValidateLayout reads those enabled flags across the three
' mappings. The preview and the profile loader both depend on the data-down radio button, which
' selects the validation and cell-clearing rules.
#Region "Imports"

Imports WelroDex.clsGenericAccrImport
Imports C1.Win.C1FlexGrid
Imports Helpers2
Imports MessageDialogs

#End Region

Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#End Region

#Region "Methods"

    Private Sub MoveDraggedControl(ByVal ctl As Control)
        ' Only a control whose Tag holds a DragInfo is being dragged, so clearing the Tag
        ' elsewhere stops any further moves.
        If ctl.Tag IsNot Nothing AndAlso TypeOf ctl.Tag Is DragInfo Then
            Dim p As Point = CType(ctl.Tag, DragInfo).NewLocation(MousePosition)
            Dim r As Rectangle = Me.ClientRectangle
            ' labels location must not be deeper than rectangle borders
            If r.Contains(New Rectangle(p, ctl.Size)) Then
                ctl.Location = p
            End If
        End If
    End Sub

    Private Sub ClearControlDrag(ByVal ctl As Control)
        ' Dragging ends here because MoveDraggedControl does nothing once the Tag no longer holds
        ' a DragInfo.
        ctl.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Checks run in order, and their messages are joined into one dialog. The result is True only
    ''' if no message was added and every flag held. Controls marked yellow keep that colour after
    ''' the check.
    ''' </summary>
    Public Function ValidateLayout() As Boolean

        Dim bNoDuplicates As Boolean = True
        Dim bNoDuplicateColumns As Boolean = True
        Dim bHasAmountField As Boolean = True
        Dim strError As String = ""

        ' 1. a placed field must not leave a related field unplaced
        For Each r In LayoutMapping
            ' A disabled control is a placed one. Any related control from FilterByControl that is
            ' still enabled is an unplaced partner, so it is marked yellow.
            If Not r.BoundControl.Enabled Then
                For Each r1 In LayoutMapping.FilterByControl(r.BoundControl)
                    If r1.BoundControl Is r.BoundControl Then Continue For
                    If r1.BoundControl.Enabled Then
                        bNoDuplicates = False
                        r1.BoundControl.BackColor = Color.Yellow
                    End If
                Next
            End If
        Next
        If Not bNoDuplicates Then
            strError &= CStr(GetResourceByIndex(313814))
            strError &= StringTable.StringTable.GetMessageText(313946)
        End If

        ' 2. check the column fields
        Dim bHasColumnFields As Boolean = False
        ' Data down requires every column field to be placed. Across needs only one. With three
        ' column fields and two placed, down fails and across passes.
        If rdDataDown.Checked Then 'down
            bHasColumnFields = True
            For Each r In SecondLayoutMapping
                If r.BoundControl.Enabled Then bHasColumnFields = False
            Next
            If Not bHasColumnFields Then
                strError &= CStr(GetResourceByIndex(314038))
                strError &= CStr(GetResourceByIndex(314238))
            End If
        Else 'across
            For Each r In SecondLayoutMapping
                If Not r.BoundControl.Enabled Then bHasColumnFields = True
            Next
            If Not bHasColumnFields Then
                strError &= CStr(GetResourceByIndex(314302))
                strError &= CStr(GetResourceByIndex(314430))
            End If
        End If

        ' The related-field check is repeated only when the column-field rule passed, and it
        ' reports with the same messages as check 1.
        If bHasColumnFields Then
            For Each r In SecondLayoutMapping
                If Not r.BoundControl.Enabled Then
                    For Each r1 In LayoutMapping.FilterByControl(r.BoundControl)
                        If r1.BoundControl Is r.BoundControl Then Continue For
                        If r1.BoundControl.Enabled Then
                            bNoDuplicateColumns = False
                            r1.BoundControl.BackColor = Color.Yellow
                        End If
                    Next
                End If
            Next
            If Not bNoDuplicateColumns Then
                strError &= CStr(GetResourceByIndex(313814))
                strError &= StringTable.StringTable.GetMessageText(313946)
            End If
        End If

        ' 3. at least one amount field must be placed
        bHasAmountField = False
        For Each r In ThirdLayoutMapping
            If Not r.BoundControl.Enabled Then bHasAmountField = True
        Next
        If Not bHasAmountField Then
            strError &= CStr(GetResourceByIndex(314494))
            strError &= CStr(GetResourceByIndex(314430))
        End If

        If strError <> "" Then
            MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.OkOnly, Nothing)
        End If

        ' The non-short-circuit And is harmless because every operand is already computed.
        Return strError = "" And bNoDuplicates And bHasAmountField And bNoDuplicateColumns

    End Function

    ''' <summary>
    ''' Cells FromC to ToC are joined with no separator, and an empty cell adds nothing. A negative
    ''' row gives an empty string. For cells "a", "b" + tab and an empty cell, the result "ab" + tab
    ''' is trimmed to "ab".
    ''' </summary>
    Public Function GetRowAsString(ByVal Grd As C1FlexGrid, ByVal R As Integer, ByVal FromC As Integer, ByVal ToC As Integer) As String
        Dim strRow As String = ""
        If R >= 0 Then
            For c As Integer = FromC To ToC
                Dim strCell As String = ""
                If Grd(R, c) Is Nothing Then
                    strCell = ""
                Else
                    strCell = Grd(R, c).ToString()
                End If
                strRow &= strCell
            Next
        End If
        strRow = strRow.TrimEnd(New Char() {ControlChars.Tab})
        Return strRow
    End Function



#End Region

#Region "Events"

    Private Sub OnFileViewSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim row As Integer = fGreFileView.Row
        Dim col As Integer = fGreFileView.Col

        ' In across mode only a header-row or first-column cell can hold a placed label. In down
        ' mode any cell can.
        If (row = 0 Or col = 0) OrElse rdDataDown.Checked Then
            If TypeOf fGreFileView.GetUserData(row, col) Is Label Then
                ' The label is returned to the palette by enabling it and detaching it from the
                ' cell, and the default style is restored.
                CType(fGreFileView.GetUserData(row, col), Label).Enabled = True
                fGreFileView.SetUserData(row, col, Nothing)
                fGreFileView.SetCellStyle(row, col, fGreFileView.Styles(CStr(GetResourceByIndex(32746))))
                ' The cell text is cleared only in across mode. In down mode the cell keeps its
                ' file data.
                If Not rdDataDown.Checked Then
                    fGreFileView(row, col) = Nothing
                End If
                fGreFileView.SetCellImage(row, col, Nothing)
            End If
        End If
    End Sub

    Private Sub HandleFileViewMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub BuildLayoutPreview(ByVal sender As Object, ByVal e As System.EventArgs)

        ' No preview is built for a layout that fails validation. The validation dialog has
        ' already explained why.
        If Not ValidateLayout() Then Exit Sub

        Dim x As New System.Windows.Forms.Form()
        ' setup  new form 
        x.Text = "Validate Layout"
        x.Size = Me.Size
        Dim pnl As New Panel() With {.Dock = DockStyle.Bottom}
        Dim lbl As New Label
        lbl.Font = clsSkin2.MakeFont(14, FontStyle.Regular, FontStyle.Regular, "")
        lbl.Text = StringTable.StringTable.GetMessageText(314654)
        lbl.Text = lbl.Text & CStr(GetResourceByIndex(314734))
        lbl.Text = lbl.Text & StringTable.StringTable.GetMessageText(12150)
        lbl.AutoSize = True
        ' AutoSize is turned on and then off so the label keeps a fixed height of four lines when
        ' it is docked.
        lbl.Height = lbl.Font.Height * 4
        lbl.AutoSize = False
        x.Controls.Add(lbl)
        lbl.Dock = DockStyle.Top
        x.Controls.Add(pnl)
        pnl.Dock = DockStyle.Bottom
        Dim grd = Me.PrepLayoutGrid
        Dim btn As New Button
        btn.Text = "OK"
        AddHandler btn.Click, Sub(s As Object, ev As EventArgs) x.Close()
        btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        pnl.Controls.Add(btn)
        btn.Left = pnl.Width - 50 - btn.Width
        btn.Top = 10
        x.Controls.Add(grd)
        grd.Dock = DockStyle.Fill
        ' Bringing the grid to the front makes it dock last, so it fills the space left between
        ' the top label and the bottom panel.
        grd.BringToFront()
        SkinModule.SkinFormAndFitScreen(x, True)
        x.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        x.Dispose()

    End Sub

    Public Sub LoadSelectedProfile()

        Dim fm As clsFileMapping = Nothing
        fm = Helpers.ImportHelpers.LookupAccrualMapping(ForPayrollFormat, PayGroupBatch)

        ' When no mapping matches the payroll format and pay group, both radio buttons keep their
        ' current state.
        If fm IsNot Nothing Then
            rdDataDown.Checked = fm.DataOrientation = clsFileMapping.eDataOrientation.Vertical
            rdSdownAcrrualAcross.Checked = fm.DataOrientation = clsFileMapping.eDataOrientation.Horizontal
        End If


    End Sub

#End Region

End Class
End Namespace
