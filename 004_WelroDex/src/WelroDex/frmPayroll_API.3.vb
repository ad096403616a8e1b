' Configures the payroll form's buttons from the current settings. It first hides the two
' reallocation buttons when staff can't be assigned to several stores or when unreallocated
' timesheets are created, then labels the main and part-period buttons according to the configured
' payroll format. Formats without a fixed case take their labels from an object returned by
' ShowPayrollFormatDialog, and that path also decides whether the compare button appears. When
' parallel payrolls run, the part-period button is relabelled for the parallel format, and the
' compare button's visibility and text are merged with the parallel side. Last, it sets the
' accruals print button and the output path button.
Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Protected Overridable Sub InitialiseButtons()
        Dim xGroup As clGroups.clPayGroup
        Dim enFormat As enmPayrollFormat
        Dim xDB As PayrollExporter.IAppInfo
        Dim bShowCompare As Boolean
        Dim enParallelFormat As enmPayrollFormat
        Dim xParallelDB As PayrollExporter.IAppInfo

        ' Both checks only hide the buttons and neither shows them, so a button hidden by either
        ' condition stays hidden.
        If Not GarviDex.AllowAssigningStaffToMultipleStores Then
            DirectCast(GetBtnReallocate(Me), Control).Visible = False
            btnPrintRealloc.Visible = False
        End If

        If GarviDex.CreateUnreallocTS Then
            DirectCast(GetBtnReallocate(Me), Control).Visible = False
            btnPrintRealloc.Visible = False
        End If

        enFormat = GarviDex.PayrollFormat

        ' Each listed format gets fixed labels from the string table and hides the compare button.
        ' The ATTACHE formats also relabel the exceptions button.
        Select Case enFormat
            Case enmPayrollFormat.MICROPAY_DALSALIO
                btnGO.Text = CStr(LookupString(148436))
                btnGoPartPeriod.Text = CStr(LookupString(148368))
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.WAGELINK, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.E_PAYROLL_CSV
                btnGO.Text = Global.StringTable.StringTable.GetMessageText(163520)
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(163460)
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.CSV_FILES
                btnGO.Text = CStr(LookupString(360702))
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(360738)
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.TABS
                btnGO.Text = Global.StringTable.StringTable.GetMessageText(361018)
                btnGoPartPeriod.Text = CStr(LookupString(361056))
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.LANDMARK
                btnGO.Text = CStr(LookupString(360798))
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(360844)
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.PAYPAC
                btnGO.Text = Global.StringTable.StringTable.GetMessageText(360914)
                btnGoPartPeriod.Text = CStr(LookupString(360954))
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                btnGO.Text = Global.StringTable.StringTable.GetMessageText(137074)
                btnGoPartPeriod.Text = CStr(LookupString(137008))
                btnCompareMYOB.Visible = False
                DirectCast(GetBtnExceptions(Me), ButtonBase).Text = CStr(LookupString(360662))
            Case enmPayrollFormat.WAGEEASY
                btnGO.Text = CStr(LookupString(361118))
                btnGoPartPeriod.Text = CStr(LookupString(361164))
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.ACCRIVIA
                btnGO.Text = Global.StringTable.StringTable.GetMessageText(361234)
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361280)
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                btnGO.Text = CStr(LookupString(361350))
                btnGoPartPeriod.Text = CStr(LookupString(361416))
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                btnGO.Text = CStr(LookupString(361618))
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361652)
                btnCompareMYOB.Visible = False
            Case enmPayrollFormat.SYMPAC
                btnGO.Text = CStr(LookupString(361506))
                btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361550)
                btnCompareMYOB.Visible = False
            ' Formats not listed above get their labels from the object ShowPayrollFormatDialog
            ' returns. If it returns Nothing, both labels and the compare button keep whatever
            ' state they had before this routine ran.
            Case Else
                xDB = CType(ShowPayrollFormatDialog(Me, GarviDex.PayrollFormat), PayrollExporter.IAppInfo)

                If xDB IsNot Nothing Then
                    btnGO.Text = xDB.CentralisedPayrollButtonText(False)
                    btnGoPartPeriod.Text = xDB.CentralisedPayrollButtonText(True)
                    ' The compare button shows only for MYOB, MYOB Cloud or Xero, and Xero also
                    ' gets its own text. The False argument here pairs with the True passed to the
                    ' same checks in the parallel block below.
                    btnCompareMYOB.Visible = GarviDex.PayrollFormat = enmPayrollFormat.MYOB OrElse UsingMYOBCloud(False) OrElse UsingXero(False)
                    If UsingXero(False) Then
                        btnCompareMYOB.Text = CStr(LookupString(361710))
                    End If
                End If
        End Select

        If GarviDex.RunningParallelPayrolls Then

            enParallelFormat = GarviDex.ParallelPayrollFormat

            ' In parallel mode the part-period button is taken over by the parallel format,
            ' overwriting the label set above with that format's full-run text. For example, with
            ' TABS as the primary format and CSV_FILES as the parallel format, btnGO shows string
            ' 361018 and btnGoPartPeriod shows 360702.
            Select Case enParallelFormat
                Case enmPayrollFormat.WAGEEASY
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361118)
                Case enmPayrollFormat.MICROPAY_DALSALIO
                    btnGoPartPeriod.Text = CStr(LookupString(148436))
                Case enmPayrollFormat.WAGELINK, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.E_PAYROLL_CSV
                    btnGoPartPeriod.Text = CStr(LookupString(163520))
                Case enmPayrollFormat.CSV_FILES
                    btnGoPartPeriod.Text = CStr(LookupString(360702))
                Case enmPayrollFormat.TABS
                    btnGoPartPeriod.Text = CStr(LookupString(361018))
                Case enmPayrollFormat.LANDMARK
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(360798)
                Case enmPayrollFormat.PAYPAC
                    btnGoPartPeriod.Text = CStr(LookupString(360914))
                Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(137074)
                Case enmPayrollFormat.ACCRIVIA
                    btnGoPartPeriod.Text = CStr(LookupString(361234))
                Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361350)
                Case enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361618)
                Case enmPayrollFormat.SYMPAC
                    btnGoPartPeriod.Text = Global.StringTable.StringTable.GetMessageText(361506)
                Case Else
                    ' This branch calls the database factory directly instead of the dialog helper
                    ' used for the primary format. If the factory returns Nothing, the label from
                    ' the primary switch stays.
                    xParallelDB = Global.DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.ParallelPayrollFormat)

                    If xParallelDB IsNot Nothing Then
                        btnGoPartPeriod.Text = xParallelDB.CentralisedPayrollButtonText(False)
                    End If
            End Select

            bShowCompare = GarviDex.PayrollFormat = enmPayrollFormat.MYOB OrElse UsingMYOBCloud(True) OrElse UsingXero(True)

            ' If the primary format already made the button visible and the parallel side also
            ' qualifies, it gets the combined label 361748. Otherwise visibility comes from
            ' bShowCompare alone, and Xero on the parallel side sets the Xero text.
            If btnCompareMYOB.Visible Then
                If bShowCompare Then
                    btnCompareMYOB.Text = CStr(LookupString(361748))
                End If
            Else
                btnCompareMYOB.Visible = bShowCompare
                If UsingXero(True) Then
                    btnCompareMYOB.Text = Global.StringTable.StringTable.GetMessageText(361710)
                End If
            End If

        End If

        ' The accruals print button follows whether the pay group for the current date uses
        ' accruals.
        xGroup = Groups.GetPayGroupAt(GetCurrentDateTime())

        ' While a capture is in progress, the accruals button's visibility is left as it is.
        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            btnPrintStaffAccruals.Visible = xGroup.UsesAccruals
        End If

        btnOutputPath.Visible = ShowOutputPathButton(GarviDex.PayrollFormat)

        ' If the primary format needs no output path but the parallel one does, the button is
        ' shown and a suffix string is appended to its existing text, so the label indicates it
        ' belongs to the parallel payroll.
        If GarviDex.RunningParallelPayrolls Then
            If Not btnOutputPath.Visible Then
                btnOutputPath.Visible = ShowOutputPathButton(GarviDex.ParallelPayrollFormat)
                btnOutputPath.Text = btnOutputPath.Text & CStr(LookupString(361792))
            End If
        End If

    End Sub

End Class
End Namespace
