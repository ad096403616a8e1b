' Hosts the report wizard's steps and grid behaviour for the base report form. Collector forms are
' embedded into a wizard step's tab page, and steps are reached through a default indexed
' property. SetDataTable caches a copy of the table returned by the overridable GetData.
' ResetReport clears grouping and columns before calling ShowReport. EnableMe locks or unlocks the
' tab control and the buttons panel while work runs.
Imports C1.Win.C1FlexGrid
Imports WelroDex.IO_Routines.clExport
Imports namespaceDataColumns
Imports System.Drawing.Imaging
Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ' Repeats ReportGrid of frmRGBaseReport.4.vb (line 27), the copy that is built (the grid of ReportGroup; nothing creates this field).
#If False Then
    Public WithEvents ReportGrid As C1.Win.C1FlexGrid.C1FlexGrid
#End If

    ''' <summary>
    ''' Wraps the form in a Custom collector, adds it to the step and rebuilds the whole tab page
    ''' from the step's collector list. Returns the step's collector count minus one, so after a
    ''' third collector is added it returns 2.
    ''' </summary>
    Public Function AddCollectorToStep(ByVal StepIndex As Integer,
                                       ByVal Collector As Form,
                                       ByVal dock As DockStyle) As Integer
        Dim SST As clReportInfo.clWizardStep = _reportInfo.WizardSteps(StepIndex)

        If Collector Is Nothing Then
            Try
                Dim CollectorTypeName As String = GetTypeName(Collector)
                Dim NewInstance As Object = Activator.CreateInstance(Type.GetType(Replace(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, ResolveObjectByIndex(4832), Global.StringTable.StringTable.GetMessageText(25222)) & ResolveObjectByIndex(17374) & CollectorTypeName))
            Catch ex As Exception
            End Try
        End If

        SetChangeFilters(Collector)

        ' A step whose tab page name starts with "Void" takes no collectors (AddStep names its
        ' pages "Step n", and every report adds its collectors to those).
        If SST.TabPage.Name.StartsWith("Void") Then
            Throw New Exception(Global.StringTable.StringTable.GetMessageText(546204))
        End If

        Dim NewCollector As New clReportInfo.clDataCollector
        NewCollector.CollectorType = clReportInfo.eDatacollectorTypes.Custom
        NewCollector.UseCollector = Collector

        SST.AddCollector(NewCollector, dock)

        Dim d As Int32 = SST.DataCollectors.Count

        ' Flow layout panels are emptied first; the Clear below then removes them from the page
        ' without disposing them.
        For Each pControl In SST.TabPage.Controls
            Dim myControl As Object = pControl
            If TypeOf (myControl) Is FlowLayoutPanel Then
                DirectCast(myControl, FlowLayoutPanel).Controls.Clear()
            End If
        Next

        ' The controls are snapshotted before the page is cleared, so the removed panels can still
        ' be disposed afterwards.
        Dim oldControls(SST.TabPage.Controls.Count - 1) As Control
        SST.TabPage.Controls.CopyTo(oldControls, 0)

        _reportInfo.WizardSteps(StepIndex).TabPage.Controls.Clear()

        For Each oldControl As Control In oldControls
            ' The exact type match means only plain Panels are disposed; FlowLayoutPanel and other
            ' subclasses are skipped.
            If oldControl IsNot Nothing AndAlso oldControl.GetType() Is GetType(Panel) Then
                oldControl.Controls.Clear()
                oldControl.Dispose()
            End If
        Next

        ' Every Form collector, old and new, gets a fresh fill-docked panel and is shown again, so
        ' a step with three collectors ends with three panels.
        For Each PCol As clReportInfo.clDataCollector In SST.DataCollectors
            If TypeOf PCol.UseCollector Is Form Then
                Dim pnl As New Panel
                pnl.BackColor = Color.Transparent
                pnl.AutoScroll = True
                pnl.AutoSize = True
                pnl.Padding = New Padding(10)
                pnl.Dock = DockStyle.Fill
                _reportInfo.WizardSteps(StepIndex).TabPage.Controls.Add(pnl)
                Utils.AddFormToPanel(pnl, PCol.UseCollector)
                PCol.UseCollector.Show()
            End If
        Next

        SST = Nothing
        Return _reportInfo.WizardSteps(StepIndex).DataCollectors.Count - 1

    End Function

    ''' <summary>
    ''' Default property, so form(i) reads or replaces WizardSteps(i) directly.
    ''' </summary>
    Default Public Property Steps(ByVal Index As Int32) As clReportInfo.clWizardStep
        Get
            Return _reportInfo.WizardSteps(Index)
        End Get
        Set(ByVal value As clReportInfo.clWizardStep)
            _reportInfo.WizardSteps(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes IsExporting, so setting ManualMode also changes IsExporting.
    ''' </summary>
    Public Property ManualMode As Boolean
        Get
            Return IsExporting
        End Get
        Set(ByVal value As Boolean)
            IsExporting = value
        End Set
    End Property
    ''' <summary>
    ''' The base version throws unless the process name matches the message text, and otherwise
    ''' returns Nothing; derived reports override it.
    ''' </summary>
    Public Overridable Function GetData() As DataTable
        If Process.GetCurrentProcess().ProcessName <> Global.StringTable.StringTable.GetMessageText(445506) Then Throw New Exception("Classes inheriting clRGInstance base must override Get Data() method.  If they do not contain their own data, they need to GET their parent's datatable")
        Return Nothing
    End Function

    Public Overridable Sub LoadSteps()
        If Process.GetCurrentProcess().ProcessName <> Global.StringTable.StringTable.GetMessageText(445506) Then Throw New Exception("Classes inheriting clRGInstanceBase must override the LoadSteps() method.  This is where the steps in the wizard are defined.  If they do not contain their own steps, they will need to Get their Parents Steps collection")
        Exit Sub
    End Sub

    Public Sub ColResized(ByVal Sender As Object, ByVal e As RowColEventArgs)

        ' Late-bound call on an Object sender; it only works if the sender exposes VerifyPrintFit.
        Call Sender.VerifyPrintFit()
    End Sub

    ''' <summary>
    ''' An edit is allowed only in row 1, and only while the report group's FilterRow is on; every
    ''' other row is cancelled.
    ''' </summary>
    Public Sub HandleEdit(ByVal Sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        If e.Row = 1 Then
            If _ReportGroup.FilterRow Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If

    End Sub

#Region "Data Management"

    Public Sub SetDataTable()

        ' The data is fetched again only when the selection filter changed or nothing is cached
        ' yet; SelectionFilterChanged is not reset here.
        If SelectionFilterChanged = True Or ReportData Is Nothing = True Then
            Dim Versions As DataTable = Me.GetData()
            If Versions Is Nothing Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Data to Output", MsgBoxStyle.OkOnly, "Info")
                Exit Sub
            End If
            ' A copy is kept, so later changes to ReportData leave GetData's table untouched. An
            ' empty copy is still stored, so the next call will not refetch unless the filter
            ' changes.
            ReportData = Versions.Copy()
            If ReportData.Rows.Count = 0 Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Data to Output", MsgBoxStyle.OkOnly, "Info")
                Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Report Rendering"
    Public Sub ResetReport(Optional ByVal DoNotShowReport As Boolean = False)
        ResetColumns(GridActions)

        _ReportGroup.Groups = ""
        GetGroupGrid(ReportGroup).DataSource = Nothing

        ' Dropping to zero columns removes every existing column, including fixed ones; the single
        ' column added back becomes the fixed header column.
        ReportGrid.Cols.Count = 0
        ReportGrid.Cols.Count = 1
        ReportGrid.Cols.Fixed = 1

        ' The grid actions are reset before their numeric and private column lists are copied, so
        ' the report group receives the reset lists.
        GridActions.ResetCols()
        ReportGroup.NumericActionColumns = GridActions.NumericActionColumns
        _ReportGroup.PrivateColumnNames = GridActions.PrivateColumns
        LoadContextMenu()

        ShowReport()

    End Sub
#End Region

    Public Sub EnableMe(ByVal action As Boolean)
        ' False means busy: a wait cursor is shown and the tabs and buttons are disabled.
        If action = False Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If

        GetTabControl(Me).Enabled = action
        GetButtonsPanel(Me).Enabled = action
    End Sub

End Class

End Namespace
