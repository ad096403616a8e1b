' Lets the user choose how staff or accrual data is imported, opens the matching import form as a
' modal dialog, and reports the choice back through ReturnResult. The constructor stores the
' import type, parallel flag, settings and mappings. The Load handler then sets the captions of
' the three import buttons, and shows or hides them, from the payroll format and a custom flag.
' For staff imports the TABS and bulk handlers may first build a sorted list of pay groups, with
' one read per batch name, and hand it to the import form. Every button handler ends by closing
' this form, so the caller reads ReturnResult after ShowDialog returns.
Imports System.ServiceModel
Imports ObsaTo

Namespace WelroDex
Public Class frmImportSelect
    ''' <summary>
    ''' Staff must stay 1, because the Load handler compares Importwhat with the literal 1 to choose
    ''' between the Staff and Accruals captions.
    ''' </summary>
    Public Enum eImportType
        Staff = 1
        Accruals = 2
    End Enum

    Public Enum eReturnResult
        Single_Import = 1
        Bulk_Import = 2
        Exited = 3
    End Enum

    ''' <summary>
    ''' Set once by the constructor. Any value other than Staff takes the Case Else branch in every
    ''' click handler.
    ''' </summary>
    Public Importwhat As eImportType
    ''' <summary>
    ''' The staff branches never change this value, so a finished staff import reports Single_Import
    ''' whichever button ran it. Only Cancel and non-staff clicks set another value.
    ''' </summary>
    Public ReturnResult As eReturnResult = eReturnResult.Single_Import
    ''' <summary>
    ''' Passed unchanged to each import form opened below.
    ''' </summary>
    Private mblnRunningParallel As Boolean
    ''' <summary>
    ''' Must not be Nothing, because the Load handler reads PayrollFormat from it before any button
    ''' can be clicked.
    ''' </summary>
    Private mcGarvidexSettings As clGarviDexSettings
    ''' <summary>
    ''' The btnMYOB handler passes only one member of this object, while the TABS handler passes the
    ''' whole object.
    ''' </summary>
    Private mcMappings As clGlobalSettings

    Public Sub New(ByVal ImportType As eImportType, RunningParallel As Boolean, GarvidexSettings As clGarviDexSettings, Mappings As clGlobalSettings)
        MyBase.New()
        ' This call is required by the designer.
        InitializeComponent()

        'capture for later use
        Importwhat = ImportType
        mblnRunningParallel = RunningParallel
        mcGarvidexSettings = GarvidexSettings
        mcMappings = Mappings
    End Sub

#Region "Manual Import"

    Private Sub _btn4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMYOB.Click
        'import from myob

        'switch what we're doing
        Select Case Importwhat
            Case eImportType.Staff

                Dim fImportStaffAPI As frmImportStaff_API
                ' The new form may already be disposed once it is built, so IsDisposed is checked
                ' before showing it. Dispose still runs afterwards in either case.
                fImportStaffAPI = New frmImportStaff_API(mblnRunningParallel, mcGarvidexSettings, mcMappings.MYOB)
                If Not fImportStaffAPI.IsDisposed Then
                    fImportStaffAPI.ShowDialog()
                End If
                fImportStaffAPI.Dispose()

            Case Else
                ' Non-staff imports open nothing here and only record the result for the caller.
                ReturnResult = eReturnResult.Single_Import
        End Select

        Close()

    End Sub

    Private Sub _btnTABS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTABS.Click
        'import staff from the alternate payroll
        Dim SortedPayGroup As SortedList(Of String, clGroups)


        'grab all paygroupbatches and map them to generic clGroup items
        Dim x As Integer
        Dim items As Integer

        Select Case Importwhat
            Case eImportType.Staff
                If mcGarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                    SortedPayGroup = New SortedList(Of String, clGroups)
                    If mcGarvidexSettings.UsePayGroupBatches Then
                        ' Count - 1 is the last index. With no batch names it is -1, the loop
                        ' never runs and an empty list reaches the import form. With three names,
                        ' x takes 0, 1 and 2.
                        items = _comodFiles.GarviDex.GetPayGroupBatchNames().Count - 1

                        x = 0
                        While x <= items
                            ' Each read fills _comodFiles.Groups for one batch, and the next line
                            ' stores it under that batch name, so the read must come first. A
                            ' repeated batch name would make SortedList.Add throw.
                            _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.GetPayGroupBatchNames()(x))
                            SortedPayGroup.Add(_comodFiles.GarviDex.GetPayGroupBatchNames()(x), _comodFiles.Groups)
                            x += 1
                        End While
                    Else
                        ' Without batches, one read is stored under a single unnamed key.
                        _comodSerialise.CentralisedReadPayGroups("")
                        SortedPayGroup.Add("", _comodFiles.Groups)
                    End If

                    'start new form and import data
                    Dim fImportGroupsAPI As New frmImportMeridianStaff_API(SortedPayGroup, mblnRunningParallel, mcGarvidexSettings, mcMappings)
                    If Not fImportGroupsAPI.IsDisposed Then
                        fImportGroupsAPI.ShowDialog()
                    End If
                    fImportGroupsAPI.Dispose()
                Else
                    ' Other formats skip pay group gathering and use the overload without a group
                    ' list.
                    Dim fImportStaffAPI As New frmImportMeridianStaff_API(mblnRunningParallel, mcGarvidexSettings, mcMappings)
                    If Not fImportStaffAPI.IsDisposed Then
                        fImportStaffAPI.ShowDialog()
                    End If
                    fImportStaffAPI.Dispose()
                End If

            Case Else
                ' A TABS click for a non-staff import reports Bulk_Import, unlike the btnMYOB
                ' handler.
                ReturnResult = eReturnResult.Bulk_Import
        End Select

        Close()

    End Sub

#End Region

    Private Sub _btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This is the only result that tells the caller no import was chosen.
        ReturnResult = eReturnResult.Exited
        Me.Close()
    End Sub

    Private Sub _frmImportSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Only the three listed formats caption btnMYOB here. Any other format keeps the designer
        ' text.
        Select Case mcGarvidexSettings.PayrollFormat
            Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.FLAREHR, modEnums.enmPayrollFormat.ASCENDER
                btnMYOB.Text = "Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"
        End Select

        Select Case mcGarvidexSettings.PayrollFormat
            Case modEnums.enmPayrollFormat.MYOB
                btnTABS.Text = "Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"
            Case modEnums.enmPayrollFormat.FLAREHR
                btnTABS.Text = "Bulk Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"
            Case modEnums.enmPayrollFormat.ASCENDER
                btnTABS.Text = "Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"

                'TABS3 support
                btnTABS.Visible = WelroDex.Cloud.Session.modSession.Username <> "cloud.support"

                ' Among the formats, only this one makes btnBulkImport visible. The custom flag
                ' below can also show it.
                btnBulkImport.Text = "Import " & If(Importwhat = 1, "Staff", "Accruals") & " from Ascender"
                btnBulkImport.Visible = True
        End Select

        'Bulk import  flarehr staff [EnableFlareHREmulation]
        If _comodFiles.GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            btnMYOB.Text = "Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"
            btnBulkImport.Text = "Bulk Import " & If(Importwhat = 1, "Staff", "Accruals") & " from MYOB"
            btnTABS.Visible = False
            ' This block runs after the format Select, so it overrides the captions set there. It
            ' also moves the bulk button into the hidden btnTABS position, so no gap is left.
            btnBulkImport.Top = btnTABS.Top
            btnBulkImport.Visible = True
        End If

    End Sub

    Private Sub btnBulkImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBulkImport.Click
        'bulk import staff
        Dim SortedPayGroup As SortedList(Of String, clGroups)


        'grab all paygroupbatches and map them to generic clGroup items
        Dim x As Integer
        Dim items As Integer

        Select Case Importwhat
            Case eImportType.Staff

                'Bulk import  flarehr staff [EnableFlareHREmulation]
                If mcGarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER OrElse _comodFiles.GarviDex.Custom.EnableFlareHRBulkStaffImport Then
                    SortedPayGroup = New SortedList(Of String, clGroups)
                    ' This reads the flag from _comodFiles.GarviDex, not from the settings passed
                    ' to the constructor.
                    If _comodFiles.GarviDex.UsePayGroupBatches Then
                        items = _comodFiles.GarviDex.GetPayGroupBatchNames().Count - 1

                        x = 0
                        While x <= items
                            _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.GetPayGroupBatchNames()(x))
                            SortedPayGroup.Add(_comodFiles.GarviDex.GetPayGroupBatchNames()(x), _comodFiles.Groups)
                            x += 1
                        End While


                    Else
                        _comodSerialise.CentralisedReadPayGroups("")
                        SortedPayGroup.Add("", _comodFiles.Groups)
                    End If

                    'start new form and import data
                    Dim fBulkStaffimport_API As New frmBulkImport_API(SortedPayGroup, mblnRunningParallel, mcGarvidexSettings.PayrollFormat)
                    If Not fBulkStaffimport_API.IsDisposed Then
                        fBulkStaffimport_API.ShowDialog(Me)
                    End If
                    fBulkStaffimport_API.Dispose()
                Else
                    Dim fBulkStaffImportAPI As New frmBulkImport_API(mblnRunningParallel, mcGarvidexSettings.PayrollFormat)
                    If Not fBulkStaffImportAPI.IsDisposed Then
                        fBulkStaffImportAPI.ShowDialog(Me)
                    End If
                    fBulkStaffImportAPI.Dispose()
                End If

            Case Else
                ' Non-staff bulk clicks only record Bulk_Import.
                ReturnResult = eReturnResult.Bulk_Import
        End Select

        Close()
    End Sub
End Class
End Namespace
