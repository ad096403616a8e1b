' Lets the user choose the folder for payroll export files, check the selected stores before
' building an accrual summary for printing, and start an export run. The folder prompt names the
' active payroll format, and the chosen path goes into LocOpts.Control.TSOutputPath before
' WriteLocOpts is called. Store checking collects the checked items' tags, and the summary then
' reads the same checked items again to look up site names. The export run uses either the main
' settings or a copy switched to the parallel format.
Imports System.Math
Imports SolriNia
Imports C1.Win.C1Command
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Private Sub ExportPayrollFile(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOutputPath.Click
        Dim lFormatName As String

        Dim fbdXLSDir As New FolderBrowserDialog

        ' lFormatName starts empty, so a format with no Case here leaves no format name in the
        ' prompt.
        lFormatName = "" : Select Case GarviDex.PayrollFormat
            Case enmPayrollFormat.TALDETEC, enmPayrollFormat.TALDETEC_CROSS_CHARGING : lFormatName = StringTable.StringTable.GetMessageText(141802)
            Case enmPayrollFormat.SYBIZ : lFormatName = StringTable.StringTable.GetMessageText(170928)
            Case enmPayrollFormat.ROCKFAST : lFormatName = LookupString(168372)
            Case enmPayrollFormat.ADP_PAYFORCE : lFormatName = LookupString(132556)
            Case enmPayrollFormat.MYOB_EXO : lFormatName = LookupString(158712)
            Case enmPayrollFormat.E_PAYDAY_CSV : lFormatName = LookupString(140300)
            Case enmPayrollFormat.PAY_PACK : lFormatName = LookupString(162470)
            Case enmPayrollFormat.MICROPAY_DRALATOR : lFormatName = LookupString(147938)
            Case enmPayrollFormat.MYOB_ADVANCED_CSV : lFormatName = LookupString(156932)
            Case enmPayrollFormat.FLAREHR : lFormatName = LookupString(140890)
            Case enmPayrollFormat.INFINET_CLOUD : lFormatName = LookupString(144252)
            Case enmPayrollFormat.E_PAYROLL_CSV : lFormatName = LookupString(139932)
            Case enmPayrollFormat.SMOOTHPAY : lFormatName = StringTable.StringTable.GetMessageText(170590)
            Case enmPayrollFormat.ASCENDER : lFormatName = LookupString(133298)
            Case enmPayrollFormat.HR3 : lFormatName = LookupString(142402)
            Case enmPayrollFormat.PAYTEK : lFormatName = LookupString(161944)
            Case enmPayrollFormat.SAPPHIRE_ONE : lFormatName = StringTable.StringTable.GetMessageText(169494)
            Case enmPayrollFormat.NORVOTOR : lFormatName = StringTable.StringTable.GetMessageText(172004)
        End Select

        ' When parallel payrolls run, this one message replaces whatever name the Select chose.
        If GarviDex.RunningParallelPayrolls = True Then
            lFormatName = StringTable.StringTable.GetMessageText(40184)
        End If

        fbdXLSDir.Description = StringTable.StringTable.GetMessageText(366138) & lFormatName & LookupString(366206)

        ' Options are read first so the last saved path can preselect the folder; the Try ignores
        ' any error from setting it.
        ReadLocOpts(Me, "", "")

        Try
            fbdXLSDir.SelectedPath = LocOpts.Control.TSOutputPath
        Catch
        End Try

        ' Cancelling exits before anything is written, so the stored path stays unchanged.
        If fbdXLSDir.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' Options are read again after the dialog closes, so only the path is changed on the
        ' current stored values before they are written back.
        ReadLocOpts(Me, "", "")

        LocOpts.Control.TSOutputPath = fbdXLSDir.SelectedPath

        WriteLocOpts(Me)
    End Sub

    Private Sub ValidateStoreSelection(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lStores As List(Of Integer)
        Dim lvwCI As Integer

        ' With no stores checked, a message is shown and no summary is built.
        If Me.lvwStores.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(366238), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        lStores = New List(Of Integer)

        For lvwCI = 0 To Me.lvwStores.CheckedItems.Count - 1
            ' The first checked store whose background is not blue stops the loop with a message
            ' naming it, so the summary opens only when every checked item is blue.
            If Me.lvwStores.CheckedItems(lvwCI).BackColor <> Color.Blue Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupString(366352) & Me.lvwStores.CheckedItems(lvwCI).Text & LookupString(366422), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Each Tag must convert to Integer or CInt throws. The same Tag is used as the key
            ' into GarviDex.Sites below.
            lStores.Add(CInt(Me.lvwStores.CheckedItems(lvwCI).Tag))
        Next

        Call ShowPayrollSummary(lStores)
    End Sub

    Private Sub ShowPayrollSummary(ByVal lStores As List(Of Integer))
        Dim lPrintData As New clPrintData

        Dim lStoreNames As New List(Of String)
        Dim lStoreNameCI As Integer

        ' Each name is looked up in GarviDex.Sites by the item's Tag, in checked-item order.
        For lStoreNameCI = 0 To Me.lvwStores.CheckedItems.Count - 1
            lStoreNames.Add(GarviDex.Sites(CInt(Me.lvwStores.CheckedItems(lStoreNameCI).Tag)).SiteName)
        Next

        If lStoreNames.Count > 0 Then
            ' The ending date is passed as a short date string. A False result shows a message,
            ' while a True result with no sections shows nothing.
            If AccrualReports.AccrualComparers.BuildAccrualReport(Me, lPrintData, Me.dtpEndingOn.Value.ToShortDateString, "", lStoreNames) Then
                If lPrintData.Sections.Count > 0 Then
                    Dim lTitle As String = StringTable.StringTable.GetMessageText(366526) & Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(131546))
                    ' The print form is shown modally and disposed once it closes.
                    Dim lPrintForm As New DepartmentPrinting.PrintOptionsForm(StringTable.StringTable.GetMessageText(310908), StringTable.StringTable.GetMessageText(310908), lTitle, lPrintData, New ObsaTo.Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
                    lPrintForm.ShowDialog(Me)
                    lPrintForm.Dispose()
                    Exit Sub
                End If
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(366556), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If
    End Sub


    Private Sub RunPayrollExports(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lOptS As clGarviDexSettings

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            ' The settings are cloned so that switching PayrollFormat to the parallel format
            ' changes only this run's copy and not the shared GarviDex settings.
            lOptS = Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

            lOptS.PayrollFormat = lOptS.ParallelPayrollFormat

            Call Go(False, True, lOptS, _comodFiles.GlobalSettings.Parallel)
        Else
            ' The main run passes the shared settings object itself, with the MYOB global settings
            ' and the two flags reversed.
            Call Go(True, False, _comodFiles.GarviDex, _comodFiles.GlobalSettings.MYOB)
        End If
    End Sub
End Class
End Namespace
