' Shows leave accruals for the current roster, limited to staff in the departments passed in, and
' prints them. The argument constructor stores the roster and department filter, and the Load
' handler calls InitInfo. InitInfo filters two staff collections by department and hands both,
' with the roster, to LoadAccrualRoster, which fills lvwAccruals. The print button then rebuilds
' the list view's columns and rows as a print document. The fields must be set before Load for the
' filter and roster to apply.
Namespace WelroDex
Public Class frmCheckAccruals

    ''' <summary>
    ''' Passed unchanged to LoadAccrualRoster.
    ''' </summary>
    Private rst As clRoster
    ''' <summary>
    ''' Department filter; Nothing or empty skips both filter loops, so every staff member stays.
    ''' </summary>
    Private lstDepts As List(Of String)

    ''' <summary>
    ''' For the new-look form built on this one, which sets the fields itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal rstUse As clRoster, ByVal ForDepts As List(Of String))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        rst = rstUse
        lstDepts = ForDepts

    End Sub

    Public Sub InitInfo()

        lvwAccruals.Items.Clear()
        ' The removals below act on the object returned by Clone, not on CurrentStaff itself.
        Dim lst As clStaff = _comodMain.Clone(Of clStaff)(App.RosterHelpers.CurrentStaff)

        If lstDepts IsNot Nothing AndAlso lstDepts.Count > 0 Then
            ' Walks backwards so RemoveAt never shifts an index still to be visited: with three
            ' staff it checks 2, 1 and then 0.
            For i As Integer = lst.Count - 1 To 0 Step -1
                'find person and see if they can access dept in lstDepts
                Dim lstStaffDepts As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, lst(i).Code)
                Dim bFoundEmp As Boolean = False
                ' A staff member with no departments is always kept. Otherwise they are kept if
                ' any of their departments is in lstDepts: departments {A, B} against filter {B,
                ' C} is kept, {D} is removed.
                If lstStaffDepts.Count = 0 Then
                    bFoundEmp = True
                Else
                    For Each sDept As String In lstDepts
                        If lstStaffDepts.Contains(sDept) Then
                            bFoundEmp = True
                            Exit For
                        End If
                    Next
                End If

                If bFoundEmp = False Then
                    lst.RemoveAt(i)
                End If
            Next
        End If

        Dim lstStaff As ObsaTo.Core.StaffList
        ' JSONSerialise followed by JSONDeserialise builds a new StaffList, so removing items
        ' below leaves StaffAPI as it was. When FASTER is set, APIClone is used instead.
        If ObsaTo.Core.FASTER Then
            lstStaff = ObsaTo.Core.APIClone(Of ObsaTo.Core.StaffList)(_comodFiles.StaffAPI)
        Else
            lstStaff = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffList)(ObsaTo.Core.JSONSerialise(_comodFiles.StaffAPI, New String() {}))
        End If

        If lstDepts IsNot Nothing AndAlso lstDepts.Count > 0 Then
            ' Same department test as the loop above, applied to the StaffList items and again
            ' walking backwards.
            For iStaff As Integer = lstStaff.Items.Count - 1 To 0 Step -1
                'find person and see if they can access dept in lstDepts
                Dim lstStaffDepts As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, lstStaff.Items(iStaff).Code)
                Dim bFoundEmp As Boolean = False
                If lstStaffDepts.Count = 0 Then
                    bFoundEmp = True
                Else
                    For Each sDept As String In lstDepts
                        If lstStaffDepts.Contains(sDept) Then
                            bFoundEmp = True
                            Exit For
                        End If
                    Next
                End If

                If bFoundEmp = False Then
                    lstStaff.Items.RemoveAt(iStaff)
                End If
            Next
        End If

        ' Both filtered collections go in together with rst and RosterDate, and the loader fills
        ' lvwAccruals from them.
        RosterPrinting2.RosterPrintHelper.LoadAccrualRoster(Me, WelroDex.Cloud.Session.modSession.Username, rst, lvwAccruals, App.RosterHelpers.RosterDate, lst, lstStaff)

    End Sub

    Private Sub frmCheckAccruals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Returns early in the designer, so no roster data is loaded and the form is not skinned
        ' there.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        InitInfo()

        ' Skins and sizes the form after the list has been filled.
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrintAccruals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAccruals.Click
        Dim pd As New clPrintData

        ' Header date is the period's last day: RosterDate plus 13 for a fortnightly roster, or
        ' plus 6 for a weekly one. A roster starting on a Monday gives the Sunday of the next week
        ' or of the same week.
        Dim tdateFrom As Date = App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        'Date range header
        Dim sect As New clPrintData.SectionDetail("Entitlements for period: " & Format(tdateFrom, "dd/MM/yyyy"), 20, 28, 100, False)

        'heading row
        Dim head As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
        Dim iCol As Integer
        ' One heading cell for each list view column.
        For iCol = 0 To lvwAccruals.Columns.Count - 1
            head.Cells.AddText(lvwAccruals.Columns(iCol).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        Next
        sect.HeadingRows.Add(head)

        Dim row As clPrintData.RowDetail

        ' Reads subitems 0 to 2 of each item, so every row must have at least three subitems.
        For Each item As ListViewItem In lvwAccruals.Items
            row = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
            row.Cells.AddText(item.SubItems(0).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            row.Cells.AddText(item.SubItems(1).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            row.Cells.AddText(item.SubItems(2).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            sect.Rows.Add(row)
        Next

        ' Left-aligns and bolds the first column after all rows have been added.
        sect.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, System.Drawing.FontStyle.Bold, clPrintData.enumBorders.NotSet)
        pd.Sections.Add(sect)

        ' Both dialogs get identical arguments and the same pd. PrintOptionsForm is used while
        ' CaptureInProgress is set, and RosterPrintForm otherwise.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using frm As New PayrollPrinting.PrintOptionsForm("", "", "", "", "", pd, False, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
                frm.ShowDialog(Me)
            End Using
        Else
            Using frm As New RosterPrinting.RosterPrintForm("", "", "", "", "", pd, False, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
                frm.ShowDialog(Me)
            End Using
        End If

    End Sub

End Class
End Namespace
