' Drives a three-step report wizard (sites and staff, timesheet period, report format) on top of
' the base report form, and tidies the resulting grid. LoadSteps builds the steps and wires the
' events: a site selection change refreshes the period selector and the site list, a group change
' re-runs the empty-column pass, and ReportReady triggers the heading fix-up. ValidTabInfo gates
' leaving each step, and SelectedStaff turns the ticked, visible staff rows into per-department
' lists.
Imports C1.Win.C1FlexGrid
Imports WelroDex.frmRGDateRangeOrPeriodSelection

Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    ' Repeats grdStaff of frmRGBOOTReport.vb (line 11), the designer WithEvents copy that is built.
#If False Then
    Private Property grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
#End If

    Private Sub OnReportFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Loading stays True while identity, title and skinning are applied, so handlers that
        ' check it can skip this setup work.
        Loading = True

        ReportID = Me._pendingFilterText

        ReportTitle = Me._pendingReportTitle

        DoNotDatabind = True

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        Loading = False

        ' Cutting the row count to 1 leaves only the header row, so the grid starts with no data.
        Me.ReportGrid.Rows.Count = 1

    End Sub

    Public Overrides Sub LoadSteps()

        Dim a As Integer = -1

        ' AddStep returns the new step's index, and AddCollectorToStep uses it to place each
        ' selector control in that step.
        a = Me.AddStep("Select Sites and Staff", "", 0, Nothing)

        Me.AddCollectorToStep(a, Me.SRSites, System.Windows.Forms.DockStyle.Fill)

        a = Me.AddStep("Select Timesheet Period", "", 1, Nothing)

        SrPeriodSel(True) = ePeriodSource.Timesheet

        Me.AddCollectorToStep(a, Me.SrPeriodSel, System.Windows.Forms.DockStyle.Fill)

        a = Me.AddStep("Format Report", "", 2, Me.ReportTab)

        ' These handlers are added on every call, so calling LoadSteps twice would run each
        ' handler twice per event.
        AddHandler Me.SRSites.GridSelectionChanged, AddressOf Me.SiteGridChanged

        AddHandler Me.ReportReady, AddressOf Me.FixHeadings

        AddHandler Me.ReportGroup.GroupsChanged, AddressOf GroupsChanged

    End Sub

    Public Sub LoadStaffSel(ByVal Sender As Object, ByVal e As EventArgs)
        SiteList = SRSites.SelectedSitesGarviDexList

    End Sub

    Public Sub GroupsChanged(ByVal Sender As Object, ByVal NewGroupsAsCSV As String)
        C1ReportGridLoaded(Sender, Nothing)

    End Sub

    Public Sub C1ReportGridLoaded(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim c As Boolean
        Dim o As Object

        Dim ag As Integer
        ' The first ag columns hold the group columns and are never hidden; for example,
        ' "Site,Dept" gives ag = 2, so the scan starts at column 2.
        ag = Me.ReportGroup.GroupsAsCSV.Split(","c).ToList().Count

        ' A visible column stays visible only if some non-fixed, non-node row holds a non-empty
        ' value. A column hidden in an earlier pass is skipped here, so this method never shows it
        ' again.
        For ai As Integer = ag To Me.ReportGrid.Cols.Count - 1
            c = True
            If Me.ReportGrid.Cols(ai).Visible Then
                For r As Integer = Me.ReportGrid.Rows.Fixed To Me.ReportGrid.Rows.Count - 1
                    Dim grpname As String
                    grpname = Me.ReportGrid.Cols(ai).Caption
                    If Not Me.ReportGrid.Rows(r).IsNode Then
                        Try
                            If Not IsDBNull(Me.ReportGrid(r, ai)) Then
                                o = Me.ReportGrid(r, ai)
                                If o IsNot Nothing Then
                                    If o.ToString() <> "" Then
                                        c = False
                                    ElseIf Not String.IsNullOrEmpty(CStr(Me.ReportGrid(r, ai))) Then
                                        If o.ToString() <> "" Then
                                            c = False
                                        End If
                                    End If
                                End If
                            End If

                        Catch exception1 As Exception

                        End Try

                        If Not c Then
                            Exit For
                        End If
                    End If
                Next

                Me.ReportGrid.Cols(ai).Visible = Not c
            End If
        Next

    End Sub

    Public Sub FixHeadings()

        ' Any failure while adjusting headings is swallowed, so ApplyReportGridActions still runs.
        Try
            With Me.ReportGrid
                .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop

                For n As Integer = 0 To .Cols.Count - 1

                    If .Item(0, n) IsNot Nothing AndAlso .Item(0, n).IsNode("Visible") Then

                        .Item(0, n) = CallByName(.Item(0, n), "", CallType.Get, "Visible", "")

                        .AutoSizeRow(0)

                    End If

                Next

            End With

        Catch exception1 As Exception

        End Try

        ApplyReportGridActions()

    End Sub

    Public ReadOnly Property SelectedStaff As SortedList(Of String, List(Of clsSelectedStaffInfo))
        Get

            Dim out As New SortedList(Of String, List(Of clsSelectedStaffInfo))
            ' Starting at row 1 assumes a single fixed header row. Group node rows are skipped.
            For r As Integer = 1 To grdStaff.Rows.Count - 1
                If Not grdStaff.Rows(r).IsNode Then
                    Dim StaffName As String = CStr(grdStaff(r, "Name"))
                    If CBool(grdStaff(r, "Selected")) AndAlso grdStaff.Rows(r).Visible Then
                        Dim Dept As String = CStr(grdStaff(r, "Dept Name"))
                        Dim staffID As String = CStr(grdStaff(r, "Staff_ID"))
                        Dim FTE As String = CStr(grdStaff(r, "FTE"))

                        Dim OrderBy As String = CStr(grdStaff(r, "Order By"))
                        If out.ContainsKey(Dept) = False Then
                            out.Add(Dept, New List(Of clsSelectedStaffInfo))
                        End If
                        ' Duplicate Staff_IDs are dropped only within the same department. The
                        ' same ID under two departments gets an entry in each.
                        Dim bFound As Boolean = False
                        For i As Integer = 0 To out(Dept).Count - 1
                            If out(Dept)(i).StaffID = staffID Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If bFound = False Then
                            ' A blank "Order By" sorts as 0; any other text must convert to Double
                            ' or the getter throws.
                            out(Dept).Add(New clsSelectedStaffInfo(staffID, FTE, CDbl(If(OrderBy = "", 0, OrderBy))))

                        End If
                    End If


                End If

            Next
            Return out
        End Get
    End Property

    Public Sub Loadperiods()
        ' The period selector is shown, with a Timesheet source, only when SRSites(False) is 1.
        ' Either way, it gets the current site list.
        If Me.SRSites(False) = 1 Then
            Me.SrPeriodSel.ShowPeriodSel = True
            SrPeriodSel(False) = ePeriodSource.Timesheet

        Else
            Me.SrPeriodSel.ShowPeriodSel = False

        End If
        Me.SrPeriodSel.SiteList = Me.SRSites.SelectedSitesGarviDexList
    End Sub

    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Periods are refreshed before the site list is copied to SiteList.
        Loadperiods()
        LoadStaffSel(sender, e)
    End Sub

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean

        Dim retVal As Boolean

        retVal = True

        Dim lstErrors As List(Of String)
        lstErrors = New List(Of String)

        ' Tab indexes other than 0 and 1 always validate as True.
        Select Case TabIndex

            Case 0

                ' Step 0 fails when SRSites(False) is 0.
                If SRSites(False) = 0 Then

                    lstErrors.Add("No Sites are Selected")
                    retVal = False

                End If

            Case 1

                ' Equal start and end dates pass; only a start later than the end fails.
                retVal = Me.SrPeriodSel.dtpStart.Value <= Me.SrPeriodSel.dtpEnd.Value

                If Not retVal Then
                    lstErrors.Add("Please Select a Start date that's before the End Date")
                    retVal = False
                End If

        End Select

        Dim sb As String

        sb = ""

        For Each strError As String In lstErrors
            ' Messages are joined with an empty separator. A dialog appears only when at least one
            ' error was collected.
            sb = sb & strError & ""
        Next

        If sb <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sb, MsgBoxStyle.Exclamation, Nothing)
        End If

        Return retVal

    End Function

End Class
End Namespace
