' Loads the file named in txtFileName into the fGreFileView preview grid, converting it first when
' the payroll format is TABS or the workbook is an XLSB, XLSM or XLTX type, and picking a CSV,
' Excel or tab-delimited loader by extension otherwise. After loading, every cell of row 0 and
' column 0 is overwritten with zero-based index numbers, string cells are trimmed, and column
' widths are capped. BuildImportLayout and ImportAccrualLayout then run in that order before the
' second tab is shown. Any failure is reported in a message box and leaves the OK button disabled.
Imports WelroDex.modEnums
Imports System.IO
Imports System.Data.OleDb

Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    Private Sub ConvertFileToGrid()

        Dim fiFileInfo As FileInfo
        Dim strNewFileName As String
        Dim strNewFile As String
        Dim strMessage As String
        Dim strDetail As String
        Dim gridTest As C1.Win.C1FlexGrid.C1FlexGrid
        Dim MaxRows As Integer, iTest As Integer, jTest As Integer
        Dim r As Integer, c As Integer, iCol As Integer

        ' Resets the grid to a 50 by 50 placeholder with one fixed row and column; each loader
        ' below replaces these counts with the file's own size.
        fGreFileView.Clear(C1.Win.C1FlexGrid.ClearFlags.All)
        fGreFileView.Rows.Count = 50
        fGreFileView.Cols.Count = 50
        fGreFileView.Cols.Fixed = 1
        fGreFileView.Rows.Fixed = 1
        fGreFileView.Cols.Frozen = 0
        fGreFileView.Rows.Frozen = 0

' Jump target for the workbook conversion branch, so the file info and extension are read again
' from the updated txtFileName.
ReloadFile:
        fiFileInfo = My.Computer.FileSystem.GetFileInfo(txtFileName.Text)
        butOK.Enabled = True

        Try
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' In TABS format the extension is ignored: the file is always converted to CSV and
            ' loaded as comma text, e.g. pay.txt becomes pay.converted.txt beside the original.
            If ForPayrollFormat = modEnums.enmPayrollFormat.TABS Then

                strNewFile = Mid(txtFileName.Text, 1, InStrRev(txtFileName.Text, ".")) & "converted." & Mid(txtFileName.Text, InStrRev(txtFileName.Text, ".") + 1)
                strDetail = ""

                If clsGenericAccrImport.MakeCSVGuildFromTABS(Me, txtFileName.Text, strNewFile, strDetail) = False Then

                    ' strDetail carries the converter's own reason, which is placed before the
                    ' generic text in the message the user sees.
                    Throw New Exception(strDetail & " The file could not be converted.")
                Else
                    txtFileName.Text = strNewFile
                End If

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The file was converted and saved as " & strNewFile & ".", MsgBoxStyle.OkOnly, Nothing)

                If clsGenericAccrImport.ValidFileFormat(txtFileName.Text, clsGenericAccrImport.eFileFormatType.CSV) Then
                    fGreFileView.LoadGrid(txtFileName.Text, C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
                Else
                    Throw New Exception(txtFileName.Text & " is not a valid file format")
                End If

            Else

                ' ToUpper makes the extension match case-insensitive, so ".csv" and ".CSV" take
                ' the same branch.
                Select Case fiFileInfo.Extension.ToUpper

                    Case ".XLSB", ".XLSM", ".XLTX"

                        strNewFileName = Mid(txtFileName.Text, 1, InStrRev(txtFileName.Text, ".")) & "converted." & Mid(txtFileName.Text, InStrRev(txtFileName.Text, ".") + 1)
                        strMessage = ""

                        If clsGenericAccrImport.ConvertXLSBtoXLSX(txtFileName.Text, strNewFileName, strMessage) = False Then

                            Throw New Exception(strMessage & " The workbook could not be converted.")
                        End If

                        txtFileName.Text = strNewFileName

                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The workbook was converted and saved as " & strNewFileName & ".", MsgBoxStyle.OkOnly, Nothing)

                        GoTo ReloadFile

                    Case ".CSV"

                        If clsGenericAccrImport.ValidFileFormat(txtFileName.Text, clsGenericAccrImport.eFileFormatType.CSV) Then
                            fGreFileView.LoadGrid(txtFileName.Text, C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
                        Else
                            Throw New Exception(txtFileName.Text & " is not a valid file format")
                        End If

                    Case ".XLS", ".XLSX"

                        If clsGenericAccrImport.ValidFileFormat(txtFileName.Text, clsGenericAccrImport.eFileFormatType.Excel) Then

                            ' The workbook is loaded into a separate grid and copied across cell
                            ' by cell. Both loops start at 1, so row 0 and column 0 of the loaded
                            ' grid are not copied; the view's row 0 and column 0 receive index
                            ' numbers instead.
                            gridTest = New C1.Win.C1FlexGrid.C1FlexGrid

                            gridTest.LoadGrid(txtFileName.Text, C1.Win.C1FlexGrid.FileFormatEnum.Excel)

                            fGreFileView.Cols.Count = gridTest.Cols.Count
                            fGreFileView.Rows.Count = gridTest.Rows.Count
                            MaxRows = gridTest.Rows.Count - 1

                            For iTest = 1 To MaxRows

                                For jTest = 1 To gridTest.Cols.Count - 1

                                    ' Column header gets a zero-based index, e.g. grid column 3 is
                                    ' labelled 2.
                                    fGreFileView(0, jTest) = jTest - 1
                                    fGreFileView(iTest, jTest) = gridTest(iTest, jTest)
                                Next

                                fGreFileView(iTest, 0) = iTest - 1
                            Next
                        Else
                            Throw New Exception(txtFileName.Text & " is not a valid Excel file")
                        End If

                    Case ".TXT"

                        If clsGenericAccrImport.ValidFileFormat(txtFileName.Text, clsGenericAccrImport.eFileFormatType.TAB) Then
                            fGreFileView.LoadGrid(txtFileName.Text, C1.Win.C1FlexGrid.FileFormatEnum.TextTab)
                        Else
                            Throw New Exception(txtFileName.Text & " is not a valid tab delimited file")
                        End If

                    Case Else
                        Throw New Exception(txtFileName.Text & " is not a supported file type")

                End Select

            End If

            ' Runs for every branch, so whatever a loader put in row 0 or column 0 is overwritten
            ' with zero-based row and column numbers.
            For r = 1 To fGreFileView.Rows.Count - 1

                For c = 1 To fGreFileView.Cols.Count - 1

                    fGreFileView(0, c) = c - 1

                    ' Only String cells are trimmed; numbers or dates loaded from Excel are left
                    ' untouched.
                    If fGreFileView(r, c) IsNot Nothing AndAlso TypeOf fGreFileView(r, c) Is String Then
                        fGreFileView(r, c) = fGreFileView(r, c).Trim
                    End If
                Next

                fGreFileView(r, 0) = r - 1
            Next

            ' The index row and column stop being fixed and become frozen, so they stay visible
            ' while scrolling but are ordinary cells.
            fGreFileView.Rows.Fixed = 0
            fGreFileView.Rows.Frozen = 1
            fGreFileView.Cols.Fixed = 0
            fGreFileView.Cols.Frozen = 1
            fGreFileView.AutoSizeCols()

            For iCol = 0 To fGreFileView.Cols.Count - 1

                ' AutoSizeCols can make wide columns; each is capped at LoadStep pixels.
                If fGreFileView.Cols(iCol).Width > LoadStep Then

                    fGreFileView.Cols(iCol).Width = LoadStep
                End If
            Next

            Application.DoEvents()
            ' The layout is built from the loaded grid before the accrual layout is imported into
            ' it.
            BuildImportLayout()
            ImportAccrualLayout()
            tc.SelectedIndex = 1

            Me.Cursor = Cursors.Default
            butOK.Enabled = True

        Catch ex As Exception
            ' Disabling OK keeps the user from continuing with a partly loaded grid.
            butOK.Enabled = False
            Me.Cursor = Cursors.Default
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        Me.Cursor = Cursors.Default

    End Sub

End Class
End Namespace
