' Lets the user overwrite one week of a staff member's shift templates with the days of another
' week, taken either from a different employee or from another week of the same employee. Two data
' shapes are handled side by side: the clStaffExt template list and the ObsaTo.Core ShiftTemplate
' list, and the constructor used decides which one every handler works on. In employee mode,
' picking a name in ComboBox1 fills ComboBox2 with that person's weeks. In week mode, ComboBox2 is
' filled at once with the model's own weeks. OK finds the entry for the current week in the
' caller's list, replaces it in place and returns DialogResult.OK.
Namespace WelroDex
Public Class frmEmployeeOrWeekChooser
    Private _CurrentWeek As Integer
    Private _ModelStaffCode As String
    Private _ModelStaffExt As clStaffExt
    Private _ModelLeaveExt As List(Of clStaffExt.clShiftTemplate)
    Private _ModelLeave As List(Of ObsaTo.Core.ShiftTemplate)
    Private _Staff As clStaff
    Private _NewStaffList As ObsaTo.Core.StaffList
    Private _WeekList As New List(Of String)
    ''' <summary>
    ''' Source templates of the employee picked in ComboBox1; set by the selection handler and read
    ''' by OK when not copying within the same employee.
    ''' </summary>
    Private _ModelLeaveExtToCopy As New List(Of clStaffExt.clShiftTemplate)
    Private _ModelLeaveToCopy As New List(Of ObsaTo.Core.ShiftTemplate)
    ''' <summary>
    ''' True hides the employee picker, so the week source is the model's own templates rather than
    ''' another employee's.
    ''' </summary>
    Private _CopyFromAnotherWeek As Boolean
    ''' <summary>
    ''' Set only by the ObsaTo constructors; True routes populate2, the selection handler and OK
    ''' through the ObsaTo lists, False through the clStaffExt lists.
    ''' </summary>
    Private _LoadFlagDone As Boolean = False
    ''' <summary>
    ''' Position in _NewStaffList.Items of the employee chosen in ComboBox1; stays -1 until a code
    ''' match is found.
    ''' </summary>
    Private _NewStaffSelectedIndex As Integer = -1

    ''' <summary>
    ''' Holds the shown name with the staff code, so the list can be sorted by name while lookups
    ''' still use the code.
    ''' </summary>
    Private Class ComboItem
        Public Sub New(ByVal c1 As String, ByVal c2 As String)
            Display = c1
            Code = c2
        End Sub

        Public Overrides Function ToString() As String
            Return Display
        End Function

        Public Display As String

        Public Code As String
    End Class

    ''' <summary>
    ''' Sets up the dialog over clStaffExt data; Leave is the model's own template list, and OK
    ''' replaces one of its elements.
    ''' </summary>
    Public Sub New(ByVal CopyFromAnotherWeek As Boolean, ByVal Staff As clStaff, ByVal StaffExt As clStaffExt, ByVal StaffCode As String, ByVal CurrentWeek As Integer, ByRef Leave As List(Of clStaffExt.clShiftTemplate))
        InitializeComponent()
        _CurrentWeek = CurrentWeek
        _ModelStaffExt = StaffExt
        _Staff = Staff
        _ModelStaffCode = StaffCode
        _ModelLeaveExt = Leave
        _CopyFromAnotherWeek = CopyFromAnotherWeek
        ' In employee mode the dialog keeps its full height (166) for both rows; week mode hides
        ' the employee row and shrinks to 121.
        If CopyFromAnotherWeek = False Then
            Me.Height = 166
            populate()
        Else
            Label1.Visible = False
            ComboBox1.Visible = False
            Me.Height = 121
            populate2()
            Me.ComboBox2.Items.Remove(CurrentWeek)
        End If
    End Sub

    ''' <summary>
    ''' Sets up the dialog over ObsaTo data; the StaffList is also converted to clStaff so populate
    ''' can use the same name and termination checks as the other constructor.
    ''' </summary>
    Public Sub New(ByVal CopyFromAnotherWeek As Boolean, ByVal Staff As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal CurrentWeek As Integer, ByRef Leave As List(Of ObsaTo.Core.ShiftTemplate))
        InitializeComponent()
        _CurrentWeek = CurrentWeek
        _NewStaffList = Staff
        _Staff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(Staff)
        _ModelStaffCode = StaffCode
        _ModelLeave = Leave
        _CopyFromAnotherWeek = CopyFromAnotherWeek
        _LoadFlagDone = True
        If CopyFromAnotherWeek = False Then
            Me.Height = 166
            populate()
        Else
            Label1.Visible = False
            ComboBox1.Visible = False
            Me.Height = 121
            populate2()
            Me.ComboBox2.Items.Remove(CurrentWeek)
        End If
    End Sub

    ''' <summary>
    ''' As above, opened over the staff edit form that asks for the copy: it sits centred on it.
    ''' </summary>
    Public Sub New(ByVal CopyFromAnotherWeek As Boolean, ByVal Staff As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal CurrentWeek As Integer, ByRef Leave As List(Of ObsaTo.Core.ShiftTemplate), ByVal ParentForm As Form)
        ' Runs the full setup first; only the owner and start position differ.
        Me.New(CopyFromAnotherWeek, Staff, StaffCode, CurrentWeek, Leave)
        Me.Owner = ParentForm
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Lists every employee except the model and anyone terminated, because a template cannot be
    ''' copied from oneself in this mode.
    ''' </summary>
    Private Sub populate()
        Dim v As Integer

        ComboBox1.Items.Clear()
        For v = 0 To _Staff.Count - 1
            If _Staff(v).Code = _ModelStaffCode Then
                Continue For
            End If
            If _Staff(v).IsTerminated Then
                Continue For
            End If
            Me.ComboBox1.Items.Add(New ComboItem(_Staff(v).FullName(False, True, False, False), _Staff(v).Code))
        Next
        ' Sorting goes by ComboItem.ToString, which gives the displayed full name.
        ComboBox1.Sorted = True
    End Sub

    ''' <summary>
    ''' Fills the week list from the model's own templates, as "Week n" strings that OK later parses
    ''' back into numbers.
    ''' </summary>
    Private Sub populate2()
        Dim v As Integer
        Dim y As Integer
        ComboBox2.Items.Clear()
        If _LoadFlagDone Then
            For v = 0 To _ModelLeave.Count - 1
                If _CopyFromAnotherWeek AndAlso _ModelLeave(v).Week = _CurrentWeek Then Continue For
                ComboBox2.Items.Add("Week " & _ModelLeave(v).Week)
            Next
        Else
            For y = 0 To _ModelLeaveExt.Count - 1
                If _CopyFromAnotherWeek AndAlso _ModelLeaveExt(y).TemplateWeekNumber = _CurrentWeek Then Continue For
                ComboBox2.Items.Add("Week " & _ModelLeaveExt(y).TemplateWeekNumber)
            Next
        End If
    End Sub

    Private Sub frmEmployeeOrWeekChooser_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles ComboBox1 despite its name: each employee choice rebuilds the week list from that
    ''' employee's templates.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim StaffEntry As Integer
        Dim ExtList As Integer
        Dim StaffList As Integer
        If ComboBox1.SelectedIndex = -1 Then
            Return
        End If
        ' Old weeks are cleared first so that weeks of a previously picked employee cannot be
        ' chosen.
        ComboBox2.Items.Clear()
        If _LoadFlagDone Then
            'copy from new structure
            For StaffEntry = 0 To _NewStaffList.Items.Count - 1
                If _NewStaffList.Items(StaffEntry).Code = CType(ComboBox1.SelectedItem, ComboItem).Code Then
                    _NewStaffSelectedIndex = StaffEntry
                    Exit For
                End If
            Next
            If _NewStaffSelectedIndex <> -1 Then
                ' The employee's templates are read from the SiteInfo entry keyed by the signed-in
                ' session username.
                For StaffList = 0 To _NewStaffList.Items(_NewStaffSelectedIndex).SiteInfo(Cloud.Session.modSession.Username).ShiftTemplates.Count - 1
                    ComboBox2.Items.Add("Week " & _NewStaffList.Items(_NewStaffSelectedIndex).SiteInfo(Cloud.Session.modSession.Username).ShiftTemplates(StaffList).Week)
                Next
                _ModelLeaveToCopy = _NewStaffList.Items(_NewStaffSelectedIndex).SiteInfo(Cloud.Session.modSession.Username).ShiftTemplates
            End If
        Else
            'copy from old struct
            _ModelLeaveExtToCopy = _ModelStaffExt.ShiftTemplate(CType(ComboBox1.SelectedItem, ComboItem).Code)
            ' The chosen employee's templates come from _ModelStaffExt keyed by staff code and are
            ' kept for OK to copy from.
            For ExtList = 0 To _ModelLeaveExtToCopy.Count - 1
                ComboBox2.Items.Add("Week " & _ModelLeaveExtToCopy(ExtList).TemplateWeekNumber)
            Next
        End If
        ' Preselects the first week so OK can proceed without a second click.
        If ComboBox2.Items.Count > 0 Then
            ComboBox2.SelectedIndex = 0
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'btn OK click event
        Dim ToReplace As Integer
        Dim CopySource As Integer
        Dim LeaveItem As Integer
        Dim NonExtListItem As Integer
        Dim StaffEntry As Integer
        Dim ExtListItem As Integer
        Dim StaffLeave As Integer
        Dim CopyItem As Integer
        Dim NonExtShift As ObsaTo.Core.ShiftTemplate
        Dim Newsht As ObsaTo.Core.ShiftTemplate

        ' The employee check only applies when the picker is shown; in week mode ComboBox1 is
        ' hidden and empty by design.
        If ComboBox1.Text = "" Then
            If ComboBox1.Visible Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select the employee from the dropdown menu", MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
        End If

        If ComboBox2.Text = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a week from the dropdown menu", MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        ' Both indexes start at -1 and are set by scans that keep the last match rather than
        ' stopping at the first.
        ToReplace = -1
        CopySource = -1

        If _LoadFlagDone Then
            'copy from new structure
            For LeaveItem = 0 To _ModelLeave.Count - 1
                If _ModelLeave(LeaveItem).Week = _CurrentWeek Then
                    ToReplace = LeaveItem
                End If
            Next LeaveItem

            If _CopyFromAnotherWeek Then
                For NonExtListItem = 0 To _ModelLeave.Count - 1
                    ' The week number is the text after "Week ": for "Week 3", IndexOf gives 0,
                    ' the start is 5 and the length 6 - 5 = 1, so Substring gives "3" and CInt
                    ' gives 3.
                    If _ModelLeave(NonExtListItem).Week = CInt(Me.ComboBox2.Text.Substring(Me.ComboBox2.Text.IndexOf("Week ") + 5, Me.ComboBox2.Text.Length - (Me.ComboBox2.Text.IndexOf("Week ") + 5))) Then
                        CopySource = NonExtListItem
                    End If
                Next NonExtListItem
                ' A new template keeps the replaced entry's week number and takes only the
                ' source's Days, so the current week's position and number stay the same.
                NonExtShift = New ObsaTo.Core.ShiftTemplate
                NonExtShift.Week = _ModelLeave(ToReplace).Week
                NonExtShift.Days = _ModelLeave(CopySource).Days
                _ModelLeave(ToReplace) = NonExtShift
            Else
                For StaffEntry = 0 To _ModelLeaveToCopy.Count - 1
                    If _ModelLeaveToCopy(StaffEntry).Week = CInt(Me.ComboBox2.Text.Substring(Me.ComboBox2.Text.IndexOf("Week ") + 5, Me.ComboBox2.Text.Length - (Me.ComboBox2.Text.IndexOf("Week ") + 5))) Then
                        CopySource = StaffEntry
                    End If
                Next StaffEntry
                Newsht = New ObsaTo.Core.ShiftTemplate
                Newsht.Week = _ModelLeave(ToReplace).Week
                Newsht.Days = _ModelLeaveToCopy(CopySource).Days
                _ModelLeave(ToReplace) = Newsht
            End If
        Else
            'copy from old struct
            For ExtListItem = 0 To _ModelLeaveExt.Count - 1
                If _ModelLeaveExt(ExtListItem).TemplateWeekNumber = _CurrentWeek Then
                    ToReplace = ExtListItem
                End If
            Next ExtListItem

            If _CopyFromAnotherWeek Then
                For StaffLeave = 0 To _ModelLeaveExt.Count - 1
                    If _ModelLeaveExt(StaffLeave).TemplateWeekNumber = CInt(Me.ComboBox2.Text.Substring(Me.ComboBox2.Text.IndexOf("Week ") + 5, Me.ComboBox2.Text.Length - (Me.ComboBox2.Text.IndexOf("Week ") + 5))) Then
                        CopySource = StaffLeave
                    End If
                Next StaffLeave
                ' Same replacement on the clStaffExt list: the week number of the entry being
                ' overwritten is kept and Days comes from the source week.
                _ModelLeaveExt(ToReplace) = New clStaffExt.clShiftTemplate(_ModelLeaveExt(ToReplace).TemplateWeekNumber, _ModelLeaveExt(CopySource).Days)
            Else
                For CopyItem = 0 To _ModelLeaveExtToCopy.Count - 1
                    If _ModelLeaveExtToCopy(CopyItem).TemplateWeekNumber = CInt(Me.ComboBox2.Text.Substring(Me.ComboBox2.Text.IndexOf("Week ") + 5, Me.ComboBox2.Text.Length - (Me.ComboBox2.Text.IndexOf("Week ") + 5))) Then
                        CopySource = CopyItem
                    End If
                Next CopyItem
                _ModelLeaveExt(ToReplace) = New clStaffExt.clShiftTemplate(_ModelLeaveExt(ToReplace).TemplateWeekNumber, _ModelLeaveExtToCopy(CopySource).Days)
            End If
        End If

        ' Setting DialogResult closes the modal dialog and tells the caller that its Leave list
        ' has been changed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
End Namespace
