' Builds a wizard-style excessive leave report form. LoadSteps registers four definition steps,
' with the site selection collector filling the first, and routes site grid edits and selection
' changes to SiteGridChanged. Each such change runs LoadLeaveRoles inside a progress dialog, which
' gathers leave roles from the selected sites into a sorted, duplicate-free checklist.
' SelectedLeaveRoles then reads back whichever entries are checked.
Namespace WelroDex
Partial Public Class frmRGExcessiveLeave
    Inherits WelroDex.frmRGBaseReport

    Dim m_sID As String

    Private Sub OnReportLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Loading = True
        ReportID = m_sID
        ReportTitle = _reportTitle
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Loading = False
    End Sub

    Public Overrides Sub LoadSteps()
        Dim nStep As Integer = -1
        nStep = AddStep("Definition", "Select the Display Options", 0, Nothing)
        AddCollectorToStep(nStep, _siteSelection, DockStyle.Fill)


        nStep = AddStep("Definition", "Select the Booked Leave Type", 1, tpDefinition)
        nStep = AddStep("Definition", "Select Leave Codes", 2, tpDefs2)
        nStep = AddStep("Definition", "Select the Sorting Options", 3, tpDisplay)

        AddHandler _siteSelection.grdSiteList.AfterEdit, AddressOf SiteGridChanged
        AddHandler _siteSelection.GridSelectionChanged, AddressOf SiteGridChanged
    End Sub

#Region "Leave Roles"

    Public ReadOnly Property SelectedLeaveRoles As List(Of String)
        Get
            Dim selected_LeaveRoles As New List(Of String)

            ' Only checked entries are returned, in checklist order, which is the sorted order set
            ' by LoadLeaveRoles.
            For Each lv As Object In chkLeaveCodes.CheckedItems
                selected_LeaveRoles.Add(lv)
            Next
            Return selected_LeaveRoles
        End Get
    End Property


    Public Sub SiteGridChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim LoadinDlg As New ProgressDlg("Loading Leave Roles", AddressOf LoadLeaveRoles, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(LoadinDlg, True)
        LoadinDlg.ShowDialog()

    End Sub

    Public Sub LoadLeaveRoles()
        Dim sLink As String

        Dim sLeave As String


        EnableMe(False)

        Dim coms As clGarviDexSettings
        Dim acc As clAccess
        ' Both settings objects are cloned before the site loop and assigned back at the end, so
        ' any change the per-site reads make to _comodFiles is undone.
        coms = Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        acc = CType(Clone(_comodFiles.Access), clAccess)

        ' Cleared first so roles from sites no longer selected drop out on each reload.
        _leaveRoles.Clear()

        ' The loop bound comes from _siteSelection(False), and each index L picks the matching key
        ' from SelectedSitesList(True).
        For L = 0 To _siteSelection(False) - 1
            sLink = _siteSelection.SelectedSitesList(True).Keys(L)

            Dim Lvs As List(Of String) = CompilerShims.RosterHelpers.GetSiteFiles(Me, sLink, Nothing, Nothing).Site_LeaveRoles(Me)

            For Each LVRole In Lvs
                ' Trimming before the check makes "Sick " and "Sick" count as one role.
                If _leaveRoles.Contains(Trim(LVRole)) Then Continue For
                _leaveRoles.Add(Trim(LVRole))
            Next

        Next

        _leaveRoles.Sort()

        chkLeaveCodes.Items.Clear()

        For Each sLeave In _leaveRoles
            chkLeaveCodes.Items.Add(sLeave)
        Next

        _comodFiles.GarviDex = coms
        _comodFiles.Access = acc

        EnableMe(True)
    End Sub

#End Region

End Class
End Namespace
