' Prepares a payroll export run from the form's store list. It first picks a display name and a
' folder name from the configured payroll format; some formats get these from the app object
' returned by a format dialog. It then checks the store selection and collects the checked site
' ids and names, plus the ids of every listed store. Next it removes old combined output files for
' the Reckon, HR3 and Norvotor formats. Finally it passes everything to DoExport, which runs only
' if no earlier step exited.
Imports WelroDex.modEnums
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

#Region "Classic Payroll Interface"
    ''' <summary>
    ''' Checks the store selection, clears old combined export files for the Reckon, HR3 and Norvotor
    ''' formats, then hands the checked sites to DoExport. Any early exit means nothing is exported.
    ''' </summary>
    Private Sub Go(ByVal PromptForDays As Boolean, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings)
        ' Both names stay empty when a branch sets neither or the dialog returns Nothing. The
        ' empty folder name is still passed on to DoExport.
        Dim FileFormat As String = ""
        Dim FileFormatForFolder As String = ""

        Dim SelectedList As List(Of Integer)
        Dim SelectedNames As List(Of String)
        Dim SiteList As List(Of Integer)
        Dim db As PayrollExporter.IAppInfo
        Dim format As enmPayrollFormat
        Dim counter As Integer
        Dim count As Integer
        Dim LastItem As Integer
        Dim CountCheck As Integer
        Dim j As Integer
        Dim SiteIndex As Integer
        Dim SelectedMappingIndex As Integer
        Dim Combinedir As String, CombinedFileName As String
        Dim CombineName As String

        ' This one value decides both the names chosen below and which cleanup block runs later.
        format = GarvidexSettings.PayrollFormat

        Select Case format
            Case enmPayrollFormat.MICROPAY_DALSALIO
                FileFormat = LookupString(148480)
                FileFormatForFolder = LookupString(147938)

            Case enmPayrollFormat.WAGELINK, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.E_PAYROLL_CSV
                FileFormat = LookupString(366844)
                FileFormatForFolder = LookupString(37850)

            Case enmPayrollFormat.CSV_FILES
                FileFormat = Global.StringTable.StringTable.GetMessageText(366604)
                FileFormatForFolder = LookupString(259108)

            Case enmPayrollFormat.TABS
                FileFormat = LookupString(366684)
                FileFormatForFolder = LookupString(366716)

            Case enmPayrollFormat.LANDMARK
                FileFormat = LookupString(366626)
                FileFormatForFolder = LookupString(147092)

            Case enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS

            Case enmPayrollFormat.PAYPAC
                FileFormat = Global.StringTable.StringTable.GetMessageText(366658)
                FileFormatForFolder = LookupString(160136)

            Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_BI
                FileFormat = Global.StringTable.StringTable.GetMessageText(137116)
                FileFormatForFolder = LookupString(135540)

            Case enmPayrollFormat.WAGEEASY
                FileFormat = LookupString(366728)
                FileFormatForFolder = LookupString(173778)

            Case enmPayrollFormat.ACCRIVIA
                FileFormat = Global.StringTable.StringTable.GetMessageText(366760)
                FileFormatForFolder = Global.StringTable.StringTable.GetMessageText(131020)

            Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                FileFormat = LookupString(366792)
                FileFormatForFolder = Global.StringTable.StringTable.GetMessageText(139272)

            Case enmPayrollFormat.ADP, enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.MICROPAY_MERIDIAN,
                 enmPayrollFormat.ADP Or enmPayrollFormat.MYOB Or enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS,
                 enmPayrollFormat.ATTACHE_SINGLE_FILE, enmPayrollFormat.XERO_API, enmPayrollFormat.RECKON, enmPayrollFormat.E_PAYDAY_CSV
                ' For these formats the display name comes from the returned app's OutputType and
                ' the folder name from GetAppTitle, not from fixed string table entries.
                db = ShowPayrollFormatDialog(Me, GarvidexSettings.PayrollFormat)
                If db IsNot Nothing Then
                    FileFormat = db.OutputType()
                    FileFormatForFolder = PayrollExporter.GetAppTitle(db)
                End If

            Case Else
                db = ShowPayrollFormatDialog(Me, GarvidexSettings.PayrollFormat)
                If db IsNot Nothing Then
                    FileFormat = db.OutputType()
                    FileFormatForFolder = PayrollExporter.GetAppTitle(db)
                End If
        End Select

        ' FileFormat is already set here, so the no-selection message can name the chosen format.
        If lvwStores.CheckedItems.Count = 0 Then
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupString(366858) & FileFormat & LookupString(365280), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        SiteList = New List(Of Integer)
        SelectedNames = New List(Of String)
        LastItem = lvwStores.CheckedItems.Count - 1

        For counter = 0 To LastItem
            ' A red background on any checked store aborts the whole run at the first such store,
            ' before any file is deleted. The message names that store.
            If lvwStores.CheckedItems(counter).BackColor = Color.Red Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupString(366956) & FileFormat & LookupString(126568) & lvwStores.CheckedItems(counter).Text & LookupString(363568), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            ' Tag holds the site id, and CInt throws if it is not numeric. Entries in SiteList and
            ' SelectedNames line up by index, so the second checked store is entry 1 in both.
            SiteList.Add(CInt(lvwStores.CheckedItems(counter).Tag))
            SelectedNames.Add(lvwStores.CheckedItems(counter).Text)
        Next

        SelectedList = New List(Of Integer)
        ' SelectedList takes every store in the list, checked or not. For an empty list CountCheck
        ' is -1, so the loop body never runs.
        CountCheck = lvwStores.Items.Count - 1

        For j = 0 To CountCheck
            SelectedList.Add(CInt(lvwStores.Items(j).Tag))
        Next

#Region "CHECKING FOR EXISTING FILES"
        ' Reckon cleanup is done by the helper, which gets the ending date and the checked names.
        ' A False result stops the export.
        If GarvidexSettings.PayrollFormat = enmPayrollFormat.RECKON_IIF_FILE OrElse GarvidexSettings.PayrollFormat = enmPayrollFormat.RECKON Then

            If Not CheckForCombinedFileIssuesAndDeleteExistingFiles(Me, GarvidexSettings.PayrollFormat, Mappings, dtpEndingOn.Value, SelectedNames) Then
                Exit Sub
            End If

        ElseIf GarvidexSettings.PayrollFormat = enmPayrollFormat.HR3 Then

            ' HR3 files are deleted without asking, one per checked site. This happens only when
            ' an output path is set and the site's name has a company file mapping; an index of -1
            ' means no mapping, so the site is skipped.
            count = SiteList.Count - 1
            For SiteIndex = 0 To count
                If LocOpts.Control.TSOutputPath <> "" Then
                    SelectedMappingIndex = Mappings.IndexOfCompanyFile(GarviDex.Sites(SiteList(SiteIndex)).SiteName)
                    If SelectedMappingIndex <> -1 Then

                        ' A non-empty job number names the file; otherwise the site's full name is
                        ' used. For example, job number J7 gives a file name built from J7 and the
                        ' ending date.
                        If Mappings.CompanyFiles(SelectedMappingIndex).JobNumber <> "" Then
                            CombineName = Mappings.CompanyFiles(SelectedMappingIndex).JobNumber
                        Else
                            CombineName = GarviDex.Sites(SiteList(SiteIndex)).FullSiteName
                        End If

                        ' Invalid file name characters are stripped from the name first, so a site
                        ' name containing them still yields a usable path.
                        Combinedir = LocOpts.Control.TSOutputPath & LookupString(17466) & RemoveInvalidFileNameChars(CombineName) & LookupString(4832) & Strings.Format(dtpEndingOn.Value, LookupString(12760)) & LookupString(126218)

                        If My.Computer.FileSystem.FileExists(Combinedir) Then
                            My.Computer.FileSystem.DeleteFile(Combinedir)
                        End If

                    End If
                End If
            Next

        ElseIf GarvidexSettings.PayrollFormat = enmPayrollFormat.NORVOTOR Then

            ' Norvotor cleanup runs only for the session user who matches this string table entry;
            ' for any other user nothing is deleted.
            If modSession.Username = Global.StringTable.StringTable.GetMessageText(172256) Then

                CombinedFileName = LocOpts.Control.TSOutputPath & LookupString(172126)

                If My.Computer.FileSystem.FileExists(CombinedFileName) Then
                    ' The file is deleted only when the dialog returns Yes; any other result keeps
                    ' it.
                    If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, LookupString(366996) & CombinedFileName & LookupString(367018), MsgBoxStyle.OkOnly, Nothing) = DialogResult.Yes Then
                        My.Computer.FileSystem.DeleteFile(CombinedFileName)
                    End If
                End If

            End If

        End If
#End Region

        ' This is reached only if no check above exited. It receives the checked site ids, the ids
        ' of all listed stores, and the folder name chosen at the top.
        DoExport(SiteList, RunningParallel, GarvidexSettings, Mappings, SelectedList, PromptForDays, FileFormatForFolder)
    End Sub
#End Region

End Class
End Namespace
