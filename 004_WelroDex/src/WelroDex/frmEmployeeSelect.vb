' Presents a checked list of staff for a roster and returns the codes the user ticks. The
' constructor stores the chosen departments, the staff set, the roster start date and an optional
' code to pre-tick. Load reads these to fill chkStaffList, dropping staff terminated by the
' roster's last day or outside the chosen departments. Next copies the ticked items' Tag codes
' into SelectedEmployees and closes with OK, Cancel closes with Cancel, and the select-all box
' sets every row's check state.
Namespace WelroDex
Public Class frmEmployeeSelect
    ''' <summary>
    ''' Filled only by btnNext_Click; callers read it after the dialog closes with OK.
    ''' </summary>
    Public SelectedEmployees As New List(Of String)
    Dim _empCode As String = ""

    Dim _departments As New List(Of String)
    Dim _staff As clStaff
    Dim _rosterStartDate As Date

    Public Sub New(
               ByVal Departments As List(Of String),
               ByVal stfUse As clStaff,
               ByVal RosterStartDate As Date,
               Optional EmployeeCode As String = "")
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _departments = Departments
        _empCode = EmployeeCode

        ' The staff set is kept as returned by _comodMain.Clone rather than as passed in.
        _staff = _comodMain.Clone(Of clStaff)(stfUse)

        _rosterStartDate = RosterStartDate
    End Sub

    Private Sub frmEmployeeSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim frmM As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frmM, True)

        Dim lnCount As Integer = _staff.Count - 1

        For i = 0 To lnCount
            Dim lvItem As ListViewItem

            'skip staff whose termination date falls within the roster period
            If _staff(i).IsTerminated AndAlso _staff(i).TermDate <= _rosterStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) Then
                ' The roster's last day is the start plus 13 days when fortnightly, else plus 6;
                ' with a weekly roster, a TermDate 5 days after the start is left out, while one 7
                ' days after is kept.
                Continue For
            End If

            Dim staffDepartments As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, _staff(i).Code)
            Dim DeptFound As Boolean = False

            ' When departments are off, or on with no department items defined, every staff member
            ' not skipped above is listed.
            If (_comodFiles.Depts.Use) Then
                If _comodFiles.Depts.Items.Count > 0 Then
                    Dim lnCountAct As Integer = staffDepartments.Count - 1

                    For j = 0 To lnCountAct
                        ' Sharing any one department with the selection is enough to list the
                        ' staff member.
                        If _departments.Contains(staffDepartments(j)) Then
                            DeptFound = True
                            Exit For
                        End If
                    Next

                    'staff without any department are shown when the first department is selected
                    If Not DeptFound Then
                        If _departments.Contains(_comodFiles.Depts.Items(0).Name) AndAlso staffDepartments.Count = 0 Then
                            DeptFound = True
                        End If
                    End If
                Else
                    DeptFound = True
                End If
            Else
                DeptFound = True
            End If

            If DeptFound Then
                ' Code serves as both the item key and the image key, and Tag holds it too so
                ' btnNext_Click can read it back.
                lvItem = chkStaffList.Items.Add(_staff(i).Code, _staff(i).FullName(False, True, False, False), _staff(i).Code)
                lvItem.Tag = _staff(i).Code
                If _staff(i).Code = _empCode Then lvItem.Checked = True
            End If

        Next

    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Dim n As Integer = chkStaffList.CheckedItems.Count - 1

        Dim o As Integer = 0

        While o <= n
            ' Skipping codes already present keeps SelectedEmployees free of duplicates.
            If SelectedEmployees.Contains(CStr(chkStaffList.CheckedItems(o).Tag)) = False Then
                SelectedEmployees.Add(CStr(chkStaffList.CheckedItems(o).Tag))
            End If
            o = o + 1
        End While

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub chkSelDeSelAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelDeSelAll.CheckedChanged
        Dim n As Integer = chkStaffList.Items.Count - 1
        Dim s1 As Integer = 0

        While s1 <= n    'Check/Uncheck all Items
            ' Every row follows the select-all box, so unticking it also clears ticks set by hand
            ' or from EmployeeCode.
            chkStaffList.Items(s1).Checked = chkSelDeSelAll.Checked
            s1 = s1 + 1
        End While
    End Sub

End Class
End Namespace
