Imports System.IO
Imports ClosedXML.Excel
Imports WelroDex

''' <summary>Accruals imported from an Excel workbook, through the program's own import class.</summary>
Public Class AccrualImportTests

    <Fact>
    Public Sub BinaryWorkbook_IsConvertedByExcelAndItsCellsRead()
        Dim dir As String = Path.Combine(Path.GetTempPath, "accruals-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' The stand-in for Excel reads Open XML only, so the ".xlsb" file holds an .xlsx workbook.
            Dim made As String = Path.Combine(dir, "made.xlsx")
            Using wb As New XLWorkbook
                Dim ws = wb.AddWorksheet("Balances")
                ws.Cell(1, 1).Value = "Payroll Code"
                ws.Cell(1, 2).Value = "Annual Leave"
                ws.Cell(1, 3).Value = "Sick Leave"
                ws.Cell(2, 1).Value = "E100"
                ws.Cell(2, 2).Value = 38.5
                ws.Cell(2, 3).Value = 7.25
                ws.Cell(3, 1).Value = "E200"
                ws.Cell(3, 2).Value = 12
                wb.SaveAs(made)
            End Using
            Dim binary As String = Path.Combine(dir, "accruals.xlsb")
            File.Move(made, binary)

            ' As frmImportAccruals does: convert through Excel, then import the converted file.
            Dim converted As String = binary
            Dim errorMsg As String = ""
            Assert.True(clsGenericAccrImport.ConvertXLSBtoXLSX(binary, converted, errorMsg), errorMsg)
            Assert.Equal(Path.Combine(dir, "accruals.xlsx"), converted)

            Dim import As New clsGenericAccrImport(clsGenericAccrImport.eFormatType.XLFile, converted, "", modEnums.enmPayrollFormat.WAGELINK, New clStaff,
                                                   New clsGenericAccrImport.clsFileMapping("Balances", "", clsGenericAccrImport.clsFileMapping.eDataOrientation.Horizontal),
                                                   Now, "", "harbourcafe", New clGlobalSettings)

            Dim grid = import.DataContainer
            Assert.Equal("Annual Leave", grid(0, 1))
            Assert.Equal("E200", grid(2, 0))
            Assert.Equal(38.5, grid(1, 1))
            Assert.Equal(7.25, grid(1, 2))
            Assert.Null(grid(2, 2))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A Micropay balances file is dated at the end of the last timesheet processed, as the form passes it, not today.</summary>
    <Fact>
    Public Sub MicropayBalancesAreDatedAtTheEndOfTheLastTimesheetProcessed()
        Dim file As String = Path.GetTempFileName
        Try
            ' The default layout: site, first name, surname, staff id, ..., available (12), accrued (13).
            IO.File.WriteAllLines(file, {"Site,First,Last,Staff,4,5,6,7,8,9,10,11,Available,Accrued",
                                         "harbourcafe,Ann,Lee,E100,,,,,,,,,38.5,76"})
            Dim errorMsg As String = ""
            Dim sites = New clImportAccruals().ReadMicropay(False, file, New Date(2025, 3, 9), errorMsg)
            Assert.Equal("", errorMsg)
            Dim balance = sites.Single.AccrualInfo.Single.Accrual(0)
            Assert.Equal(76.0, balance.Hours)
            Assert.Equal(New Date(2025, 3, 9, 23, 59, 59), balance.DateAccrued)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>A binary workbook named with an upper-case extension (".XLSB") converts as a lower-case one does.</summary>
    <Fact>
    Public Sub BinaryWorkbook_WithAnUpperCaseExtension_IsConverted()
        Dim dir As String = Path.Combine(Path.GetTempPath, "accruals-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim binary As String = Path.Combine(dir, "ACCRUALS.XLSB")
            Using wb As New XLWorkbook
                wb.AddWorksheet("Balances").Cell(1, 1).Value = "Payroll Code"
                wb.SaveAs(Path.Combine(dir, "made.xlsx"))
            End Using
            File.Move(Path.Combine(dir, "made.xlsx"), binary)

            Dim converted As String = binary
            Dim errorMsg As String = ""
            Assert.True(clsGenericAccrImport.ConvertXLSBtoXLSX(binary, converted, errorMsg), errorMsg)
            Assert.Equal(Path.Combine(dir, "ACCRUALS.xlsx"), converted)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Column headings repeated further down the sheet (a report printed page by page) are hidden, so they are not read as a staff row.</summary>
    <Fact>
    Public Sub RepeatedColumnHeadings_AreHiddenFromTheImport()
        Dim dir As String = Path.Combine(Path.GetTempPath, "accruals-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim book As String = Path.Combine(dir, "accruals.xlsx")
            Using wb As New XLWorkbook
                Dim ws = wb.AddWorksheet("Balances")
                ws.Cell(1, 1).Value = "Payroll Code"
                ws.Cell(1, 2).Value = "Annual Leave"
                ws.Cell(1, 3).Value = "Sick Leave"
                ws.Cell(2, 1).Value = "E100"
                ws.Cell(2, 2).Value = 38.5
                ws.Cell(2, 3).Value = 7.25
                ws.Cell(3, 1).Value = "Payroll Code"
                ws.Cell(3, 2).Value = "Annual Leave"
                ws.Cell(3, 3).Value = "Sick Leave"
                ws.Cell(4, 1).Value = "E200"
                ws.Cell(4, 2).Value = 12
                wb.SaveAs(book)
            End Using

            Dim import As New clsGenericAccrImport(clsGenericAccrImport.eFormatType.XLFile, book, "", modEnums.enmPayrollFormat.WAGELINK, New clStaff,
                                                   New clsGenericAccrImport.clsFileMapping("Balances", "", clsGenericAccrImport.clsFileMapping.eDataOrientation.Vertical),
                                                   Now, "", "harbourcafe", New clGlobalSettings)

            ' As TryProcessImport runs it, before the values are read.
            Assert.True(import.PrepFile())
            Dim rows = import.Finalgrid.Rows
            Assert.True(rows(0).Visible)
            Assert.True(rows(1).Visible)
            Assert.False(rows(2).Visible)
            Assert.True(rows(3).Visible)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A cancelled file picker stops the Micropay import: the user is told once, and the import does not go on to report the missing file.</summary>
    <Fact>
    Public Sub CancelledFilePicker_StopsTheImport()
        Dim boxes = 0
        Using f As New frmImportAccruals, t As New Timer With {.Interval = 100}
            ' Cancels the picker and closes each message, as its user would.
            AddHandler t.Tick, Sub()
                                   For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                       boxes += 1
                                       box.Close()
                                   Next
                               End Sub
            t.Start()
            Member(f, "ProcessAccrualImport")
            Assert.Equal(2, boxes)
        End Using
    End Sub

End Class
