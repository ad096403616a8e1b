' Presents the SMS-sending form with restyled controls in place of the base form's originals, and
' limits the employee list to the departments checked in cboDepartments. The constructor swaps the
' controls and stores a clone of the given roster. It then initialises the restyled layout and
' fills the department list. Finally it selects the first roster and runs that selection handler
' itself. IncludethisEmployee filters staff by the checked departments, which come only from those
' DeptIsAllowed accepts. Changing the department selection refreshes either the free-text message
' or the roster view.
Namespace WelroDex
Public Class frmNewLookSMSSend
    Inherits frmSMSSend
    Public retCancelled As Boolean
    Private LocalSMSStartdate As Date
    Public Sub New(StartDate As Date, ThisRoster As clRoster)
        MyBase.New(False, StartDate)
        ' Starts True, so a caller reading it sees the form as cancelled unless it is changed
        ' afterwards.
        retCancelled = True

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Global.AppSettings.ControlHelpers.ReplaceControl(pnlMessage, nlPnlMessage)
        Global.AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        Global.AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        Global.AppSettings.ControlHelpers.CopyListViewSettings(lvwMain, nllvwmain, True)
        Global.AppSettings.ControlHelpers.ReplaceControl(lblInstruct, nllblInstruct)
        Global.AppSettings.ControlHelpers.ReplaceControl(lblLeft, nllblLeft)
        Global.AppSettings.ControlHelpers.ReplaceControl(lblNoMessages, nllblNoMessages)
        Global.AppSettings.ControlHelpers.ReplaceControl(pnlDepts, nlpnldepts)
        Global.AppSettings.ControlHelpers.ReplaceControl(cboRoster, nlCBORoster)
        Global.AppSettings.ControlHelpers.ReplaceControl(cboPublishDate, nlCBOPublishDate)
        NewLookrosterObject = _comodMain.Clone(ThisRoster)
        nllvwmain.ShowItemToolTips = True
        InitialiseforNewLook(False, StartDate)
        loadNewCboDepts()

        LocalSMSStartdate = StartDate
        cboRoster.SelectedIndex = 0
        ' The handler is called directly with Nothing, so the first roster's content is built
        ' whether or not the assignment above raised the event.
        cboRoster_SelectedIndexChanged(cboRoster, Nothing)
        ' The publish-date picker and its label appear only when single-day SMS publishing is
        ' switched on.
        nlCBOPublishDate.Visible = _comodFiles.GarviDex.Custom.singleDaySMSPublishing
        NewLabel4.Visible = _comodFiles.GarviDex.Custom.singleDaySMSPublishing
    End Sub

    ''' <summary>
    ''' Every employee is included when departments are off or none are defined. Otherwise the staff
    ''' member's departments must share an item with the checked ones; for example, staff in Kitchen
    ''' with only Bar checked returns False.
    ''' </summary>
    Overrides Function IncludethisEmployee(StaffIndex As Integer) As Boolean
        If _comodFiles.Depts.Use Then
            If _comodFiles.Depts.Items.Count > 0 Then
                Dim ThisEmpsDept As String = Global.App.RosterHelpers.CurrentStaff(StaffIndex).Code
                Dim Depts As List(Of String) = Global.RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, ThisEmpsDept)
                Dim SelectedDepts As New List(Of String)
                Dim ss As Integer = cboDepartments.CheckedItems.Count - 1
                Dim t As Integer
                For t = 0 To ss
                    SelectedDepts.Add(cboDepartments.CheckedItems(t).ToString())
                Next
                If Not Global.RosterComparisons.RosterComparison.HasCommonItems(Depts, SelectedDepts) Then Return False
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Checks run in order: all departments open, then no restriction or a system engineer, and
    ''' finally the logged-in user's own department list.
    ''' </summary>
    Public Function DeptIsAllowed(Dept As String) As Boolean
        If _comodFiles.Access.AllDepartmentsAccessible() Then
            Return True
        Else
            If _comodFiles.Access.RestrictDepartments Then
                If _comodFiles.Access.IsSystemEngineer Then
                    Return True
                Else
                    If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(Dept) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return True
            End If

        End If
    End Function

    Public Sub loadNewCboDepts()


        If _comodFiles.Depts.Use = False Then
            pnlDepts.Visible = False
            Return
        End If

        pnlDepts.Visible = True
        cboDepartments.CheckBoxes = True
        Dim LoggedInUser As Integer = _comodFiles.Access.LoggedInUserIndex
        cboDepartments.Items.Clear()


        For Each Dept As clGarviDexSettings.clDepartment In _comodFiles.Depts.Items


            If DeptIsAllowed(Dept.Name) Then
                ' Each allowed department starts checked, so every permitted department is
                ' included at first.
                cboDepartments.AddItem(Dept.Name, True)
            End If
        Next


    End Sub

    Private Sub chkSelAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelAll.CheckedChanged
        Dim ThisItem As Integer
        For ThisItem = 0 To lvwMain.Items.Count - 1
            lvwMain.Items(ThisItem).Checked = chkSelAll.Checked
        Next

    End Sub
    ''' <summary>
    ''' Refreshes the free-text preview in message mode, and the roster view otherwise.
    ''' </summary>
    Private Sub cboDepartments_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDepartments.SelectedIndexChanged
        If SendMessageInsteadOfRoster Then
            txtMessage_TextChanged(txtMessage, Nothing)
        Else
            cboRoster_SelectedIndexChanged(cboRoster, Nothing)
        End If


    End Sub

End Class
End Namespace
