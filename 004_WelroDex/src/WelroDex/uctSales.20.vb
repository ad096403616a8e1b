' Works out wage-to-sales percentages for the sales grid, records the control's size on resize,
' and reloads sales data from the configured point-of-sale interface. _CalcPercent reads wage and
' sales figures from rows set by the caller's offsets within one department block. It writes the
' rounded percentage into a third row and picks a cell style from the site settings and
' split-sales mode. The reload handler checks whether the grid already holds sales, asks for
' confirmation in that case, and then calls LoadSales.
Namespace WelroDex
Partial Public Class uctSales
Inherits System.Windows.Forms.UserControl

#Region "Calculate Wage %"

    ''' <summary>
    ''' TopRowIndex is relative to the data area, and the three offsets place the wage, sales and
    ''' percentage rows within that block. Example: a block starting at data row 4 with one fixed
    ''' row and a percentage offset of 2 writes to grid row 7.
    ''' </summary>
    Private Sub _CalcPercent(ByVal TopRowIndex As Integer, ByVal WageLineOffset As Integer, ByVal SalesLineOffset As Integer, ByVal PCLineOffset As Integer, ByVal Actual_Col_Index As Integer)

        Dim objUtils As Utils
        Dim sDeptCode As String
        Dim sVal1 As String
        Dim sVal2 As String
        Dim dWage As Single
        Dim dSales As Single
        Dim dResult As Single
        Dim lColIndex As Integer
        Dim sBackColor As Color
        Dim sForeColor As Color

        'Reset Ptr to top of data range
        TopRowIndex += grdSales.Rows.Fixed

        objUtils = New Utils

        ' The block's first row carries the department code in UserData. It picks the
        ' per-department style in split mode.
        sDeptCode = CStr(grdSales.Rows(TopRowIndex).UserData)

        'Cell Ptr to Actual Wage Column
        sVal1 = CStr(objUtils.ToDbl(grdSales.Rows(TopRowIndex + WageLineOffset).Item(Actual_Col_Index)))
        'Cell Ptr to Actual Sales Column
        sVal2 = CStr(objUtils.ToDbl(grdSales.Rows(TopRowIndex + SalesLineOffset).Item(Actual_Col_Index)))

        lColIndex = CInt(grdSales.Cols.IndexOf("Total"))

        ' Blank cells count as zero. Each value goes through ToDbl, then a string, then Single.
        dWage = CSng(IIf(sVal1 = "", 0, sVal1))
        dSales = CSng(IIf(sVal2 = "", 0, sVal2))

        dResult = 100

        'Avoid Div/0
        If dSales = 0 Then
            dResult = 0
        Else
            Try
                ' Example: wage 450 and sales 1500 give 450 / 1500 * 100 = 30.00, rounded to two
                ' decimal places.
                dResult = CSng(Math.Round(dWage / dSales * 100, 2))
            Catch ex As Exception
                dResult = 100
            End Try
        End If

        ' The tolerance highlight takes priority over department colouring. It applies only when
        ' highlighting is switched on in the site settings.
        If dResult > _comodFiles.SiteSettings.WagePercentTolerance AndAlso _comodFiles.SiteSettings.HighlightAboveWageTolerance Then

            grdSales.SetCellStyle(TopRowIndex + PCLineOffset, Actual_Col_Index, grdSales.Styles("WagePercentToleranceBackColour"))

        ElseIf mbSplitSales Then

            ' In split mode, the "Sales" block's cell uses the normal style.
            If sDeptCode <> "Sales" Then

                ' Each department style is created once, based on "Normal", with that department's
                ' back and fore colours. Later calls reuse it.
                If Not grdSales.Styles.Contains(sDeptCode) Then
                    grdSales.Styles.Add(sDeptCode, "Normal")

                    _comodFiles.Colours.GetDeptColours(sDeptCode, sBackColor, sForeColor)

                    With grdSales.Styles(sDeptCode)
                        .BackColor = sBackColor
                        .ForeColor = sForeColor
                        ' Clearing Font lets the style take its font from the base style.
                        .Font = Nothing
                    End With
                End If

                grdSales.SetCellStyle(TopRowIndex + PCLineOffset, Actual_Col_Index, grdSales.Styles(sDeptCode))

            Else

                grdSales.SetCellStyle(TopRowIndex + PCLineOffset, Actual_Col_Index, grdSales.Styles.Normal)

            End If

        Else

            grdSales.SetCellStyle(TopRowIndex + PCLineOffset, Actual_Col_Index, grdSales.Styles.Normal)

        End If

        'Set value into the cell
        grdSales.Rows(TopRowIndex + PCLineOffset).Item(Actual_Col_Index) = FormattedCellValue(TopRowIndex + PCLineOffset, dResult)

    End Sub
#End Region

    Private Sub uctSales_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stores the size less 6 pixels in each direction.
        miWidth = Me.Width - 6
        miHeight = Me.Height - 6
    End Sub


    ''' <summary>
    ''' Manually Refresh the data from DB
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub btnReloadSalesData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim bSalesExist As Boolean
        Dim lDate As Integer
        Dim objUtils As Utils
        Dim iRow As Integer
        Dim iWaitCounter As Integer
        Dim eSalesInterfaceType As modEnums.enmSalesType
        Dim sMsg As String

        bSalesExist = False

        ' Passes 13 to LoadSales for a fortnightly roster, otherwise 6.
        lDate = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

        objUtils = New Utils

        ' Any positive value among grid cells (2, 0) to (2, 6) means sales are already loaded. Any
        ' such value triggers the confirmation prompt.
        For iRow = 0 To 6
            'Daily Sales Grab
            If objUtils.ToDbl(grdSales(2, iRow)) > 0 Then
                bSalesExist = True
                Exit For
            End If
        Next

        ' A fortnightly roster also checks cells (2, 7) to (2, 13).
        If _comodFiles.GarviDex.FortnightlyRoster Then
            For iWaitCounter = 7 To 13
                If objUtils.ToDbl(grdSales(2, iWaitCounter)) > 0 Then
                    bSalesExist = True
                    Exit For
                End If
            Next
        End If

        'For Safety
        sMsg = "Sales"

        'Load Based on Interface
        eSalesInterfaceType = _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType

        ' Interface types not listed keep the default wording "Sales" in the prompt.
        Select Case eSalesInterfaceType
            Case modEnums.enmSalesType.RALDEREX
                sMsg = "Sales"
            Case modEnums.enmSalesType.Z_SOFTWARE
                sMsg = "Z Software"
            Case modEnums.enmSalesType.BRIDATO_API
                sMsg = "BridaTo API"
            Case modEnums.enmSalesType.BLUIZE
                sMsg = "Bluize"
            Case modEnums.enmSalesType.MYOB
                sMsg = "MYOB"
            Case modEnums.enmSalesType.DOSHII
                sMsg = "Doshii"
            Case modEnums.enmSalesType.HANDL
                sMsg = "Handl"
        End Select

        If Debugger.IsAttached Then
            _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName = "devpc.example"
        End If

        ' Only existing data needs confirmation. Answering anything but Yes leaves the grid
        ' unchanged.
        If bSalesExist Then

            If MessageBox.Show(Me, "Are you sure you wish to reload your " + SALES_TXT + " information?" + vbLf + vbLf + _
                      "All previous " + sMsg + " data will be replaced with new data and if there" + vbLf + _
                      "are discrepancies then period data may need to be manually re-entered.", _
                      "Reload Sales", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                Exit Sub
            End If

            LoadSales(lDate)

        ElseIf AppSettings.ControlHelpers.CaptureInProgress Then

            ' While a capture is in progress, a waiting overlay covers the parent form. The Using
            ' block removes it when LoadSales returns or throws.
            Using objWaitCursor As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                LoadSales(lDate)
            End Using

        Else

            LoadSales(lDate)

        End If

    End Sub


End Class
End Namespace
