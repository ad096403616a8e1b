' Handlers on the payroll form that turn the sites checked in the active list into recalculation
' or export runs. GatherCheckedSites splits item tags into the sites to process and the remaining
' files, then hands both lists to DoRecalculate. ExportPayrollSettings chooses between the live
' settings and a cloned copy switched to the parallel payroll format, then calls Export. Export
' resolves display names for the format, collects the checked site IDs and names, clears or checks
' existing output files for some formats, and runs DoExport behind a waiting overlay. The
' timesheet calendar handler is gated on a permission and rereads pay groups once its modal dialog
' closes.
Option Strict Off
Option Explicit On

Imports WelroDex.ParallelUtilsv2_0

Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API


    Private Sub GatherCheckedSites(sender As Object, e As EventArgs)
        Dim Ready As NewListView = Nothing
        Dim Other As NewListView
        Dim Processlist As List(Of Integer)
        Dim PaylineFiles As List(Of Integer)

        Ready = GetActiveListView()
        ' Other is the list that is not active: nlvProcessed when nlvReady is active, otherwise
        ' nlvReady.
        Other = If(Ready Is nlvReady, nlvProcessed, nlvReady)

        If Ready.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select the Sites you wish to process payrolls for.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Each checked item's Tag is converted with CInt, so a Tag that is not numeric throws
        ' here.
        Processlist = New List(Of Integer)
        For ctr As Integer = 0 To Ready.CheckedItems.Count - 1
            Processlist.Add(CInt(Ready.CheckedItems()(ctr).Tag))
        Next

        ' PaylineFiles holds the unchecked tags of the active list plus every tag of the other
        ' list. For example, if the active tags are 4, 7 and 9 with 4 and 9 checked, Processlist
        ' is {4, 9} and PaylineFiles starts with {7}.
        PaylineFiles = New List(Of Integer)
        For ctr As Integer = 0 To Ready.Items.Count - 1
            If Not Ready.Items(ctr).Checked Then
                PaylineFiles.Add(CInt(Ready.Items(ctr).Tag))
            End If
        Next

        For ctr As Integer = 0 To Other.Items.Count - 1
            PaylineFiles.Add(CInt(Other.Items(ctr).Tag))
        Next

        ' When DoRecalculate returns False, the completion message is skipped.
        If Me.DoRecalculate(Processlist, PaylineFiles) = False Then Exit Sub

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetDataItem(363694), MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub ExportPayrollSettings(sender As Object, e As EventArgs)
        Dim GarviDexSettings As clGarviDexSettings
        Dim GlobalSettings As clGlobalSettings
        Select Case _comodFiles.GarviDex.RunningParallelPayrolls
            Case True

                ' The format swap below is made on the object returned by Clone, not on
                ' _comodFiles.GarviDex itself.
                GarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
                ' Global settings are reread from storage before they are cloned.
                _comodSerialise.ReadGlobalSettings(Me, False, True, True, False)
                GlobalSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)

                With GarviDexSettings
                    .PayrollFormat = .ParallelPayrollFormat
                End With

                ' The MYOB mappings passed on in the parallel case come from the converted
                ' parallel settings.
                GlobalSettings = modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(_comodFiles.GlobalSettings)
                ' A parallel run never prompts for days and flags RunningParallel. The normal run
                ' below does the opposite and uses the live settings objects directly.
                Export(False, True, GarviDexSettings, GlobalSettings.MYOB)
            Case Else
                Export(True, False, _comodFiles.GarviDex, _comodFiles.GlobalSettings.MYOB)
        End Select
    End Sub


    Private Sub Export(ByVal PromptForDays As Boolean, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings)
        Dim Ready As NewListView
        Dim ProcessIDs As List(Of Integer)
        Dim SiteNames As List(Of String)
        Dim tmp As String
        Dim PayrollName As String
        Dim LocationName As String
        Dim I As Integer
        Dim MaxReady As Integer
        Dim MaxProcessed As Integer
        Dim FileList As List(Of Integer)
        Dim ctr As Integer
        Dim SiteCtr As Integer
        Dim PayrollDB As PayrollExporter.IAppInfo
        Dim PayrollFormat As modEnums.enmPayrollFormat
        Dim QBCtr As Integer
        Dim datafile As String
        Dim FileName As String

        PayrollName = ""
        LocationName = ""
        ' The format is read from the settings passed in, so a parallel run switches on
        ' ParallelPayrollFormat.
        PayrollFormat = GarvidexSettings.PayrollFormat

        Select Case PayrollFormat
            Case modEnums.enmPayrollFormat.MICROPAY_DALSALIO
                PayrollName = GetDataItem(148480)
                LocationName = Global.StringTable.StringTable.GetMessageText(147938)
            Case modEnums.enmPayrollFormat.WAGELINK, modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, modEnums.enmPayrollFormat.XML, modEnums.enmPayrollFormat.XML_DEPARTMENTS, modEnums.enmPayrollFormat.E_PAYROLL_CSV
                PayrollName = GetDataItem(366844)
                LocationName = GetDataItem(37850)
            Case modEnums.enmPayrollFormat.CSV_FILES
                PayrollName = GetDataItem(366604)
                LocationName = GetDataItem(259108)
            Case modEnums.enmPayrollFormat.TABS
                PayrollName = GetDataItem(366684)
                LocationName = GetDataItem(366716)
            Case modEnums.enmPayrollFormat.LANDMARK
                PayrollName = GetDataItem(366626)
                LocationName = GetDataItem(147092)
            ' INTEGRATED_PAYROLL_SYSTEMS has no body, so both names stay as empty strings.
            Case modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS
            Case modEnums.enmPayrollFormat.PAYPAC
                PayrollName = Global.StringTable.StringTable.GetMessageText(366658)
                LocationName = GetDataItem(160136)
            Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                PayrollName = Global.StringTable.StringTable.GetMessageText(137116)
                LocationName = GetDataItem(135540)
            Case modEnums.enmPayrollFormat.WAGEEASY
                PayrollName = GetDataItem(366728)
                LocationName = Global.StringTable.StringTable.GetMessageText(173778)
            Case modEnums.enmPayrollFormat.ACCRIVIA
                PayrollName = GetDataItem(366760)
                LocationName = GetDataItem(131020)
            Case modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                PayrollName = Global.StringTable.StringTable.GetMessageText(366792)
                LocationName = GetDataItem(139272)
            Case modEnums.enmPayrollFormat.SYMPAC
                PayrollName = GetDataItem(909088)
                LocationName = GetDataItem(171456)
            Case Else
                ' For any other format the names come from the opened payroll output. If
                ' OpenPayrollOutput returns Nothing, both names stay empty and the export still
                ' goes ahead.
                PayrollDB = OpenPayrollOutput(Me, GarvidexSettings.PayrollFormat)
                If PayrollDB IsNot Nothing Then
                    PayrollName = GetDbOutputType(PayrollDB)
                    LocationName = GetDbAppTitle(PayrollDB)
                End If
        End Select

        Ready = GetActiveListView()
        ' With nothing checked, the user sees a message naming the payroll, and the method exits
        ' before any file is deleted or exported.
        If Ready.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetDataItem(366858) & PayrollName & GetDataItem(365280), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ProcessIDs = New List(Of Integer)
        SiteNames = New List(Of String)
        ' MaxReady cannot be negative here, because an empty selection has already exited.
        MaxReady = Ready.CheckedItems.Count - 1
        For I = 0 To MaxReady
            ProcessIDs.Add(CInt(Ready.CheckedItems()(I).Tag))
            SiteNames.Add(Ready.CheckedItems()(I).Text)
        Next

        ' FileList takes the tag of every item in the active list, checked or not. Unlike
        ' GatherCheckedSites, it does not include the other list.
        FileList = New List(Of Integer)
        MaxProcessed = Ready.Items.Count - 1
        For ctr = 0 To MaxProcessed
            FileList.Add(CType(Ready.Items(ctr).Tag, Integer))
        Next

        If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON_IIF_FILE OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON Then
            ' For Reckon formats the combined-file check does its own deletion, and a False result
            ' cancels the export.
            If _comodMain.CheckForCombinedFileIssuesAndDeleteExistingFiles(Me, GarvidexSettings.PayrollFormat, Mappings, ndtEnding.Value, SiteNames) = False Then Exit Sub
        ElseIf GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.HR3 Then
            For SiteCtr = 0 To ProcessIDs.Count - 1
                ' A company file index of -1 means no mapping matches the site name. In that case,
                ' and when no output path is set, no file is deleted.
                QBCtr = FindCompanyFileIndex(Mappings, GarvidexSettings.Sites(ProcessIDs(SiteCtr)).SiteName)
                If _comodFiles.LocOpts.Control.TSOutputPath <> "" AndAlso QBCtr <> -1 Then
                    ' The mapping's job number is preferred, and the site's full name is used when
                    ' the job number is blank.
                    tmp = If(Mappings.CompanyFiles(QBCtr).JobNumber <> "", Mappings.CompanyFiles(QBCtr).JobNumber, _comodFiles.GarviDex.Sites(ProcessIDs(SiteCtr)).FullSiteName)
                    ' The file path joins the output path, the sanitised name and the ending date
                    ' formatted by a stored pattern, so the file removed is the one the export for
                    ' that date would write.
                    datafile = _comodFiles.LocOpts.Control.TSOutputPath & GetDataItem(17466) & SanitiseFileName(tmp) & Global.StringTable.StringTable.GetMessageText(4832) & Format(ndtEnding.Value, GetDataItem(12760)) & GetDataItem(126218)
                    If My.Computer.FileSystem.FileExists(datafile) Then
                        My.Computer.FileSystem.DeleteFile(datafile)
                    End If
                End If
            Next
        ElseIf GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.NORVOTOR Then
            ' This NORVOTOR cleanup runs only for the session user "devtester", and it asks for a
            ' Yes before deleting the existing file.
            If Cloud.Session.modSession.Username = "devtester" Then
                FileName = _comodFiles.LocOpts.Control.TSOutputPath & GetDataItem(172126)
                If My.Computer.FileSystem.FileExists(FileName) Then
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetDataItem(366996) & FileName & Global.StringTable.StringTable.GetMessageText(367018), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                        My.Computer.FileSystem.DeleteFile(FileName)
                    End If
                End If
            End If
        End If

        ' The Using block disposes the overlay whether DoExport returns or throws.
        Using WaitForm As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            DoExport(ProcessIDs, RunningParallel, GarvidexSettings, Mappings, FileList, PromptForDays, LocationName)
        End Using

    End Sub

    Private Sub RefreshActionButtons(sender As Object, e As EventArgs)
        SetActionButtons()
    End Sub

    Private Sub OpenTimesheetCalendar(sender As Object, e As EventArgs)
        ' Without the PROCESS_PAYROLLS permission, only the access-denied message is shown.
        If _comodFiles.Access.Allowed(enumUserPerm.PROCESS_PAYROLLS) = True Then
            Dim d As New frmNewLookViewTimesheetCal(_comodFiles.GarviDex.CreateUnreallocTS, _comodFiles.LocOpts.Control.PrintByPayrollCode, _comodFiles.LocOpts.ShowSurnameLast, -1)
            d.ShowDialog(Me)
            ' ShowDialog is modal, so pay groups are reread only after the calendar closes, which
            ' picks up any changes made in it.
            _comodSerialise.CentralisedReadPayGroups("")
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Access denied.", MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub


End Class
End Namespace
