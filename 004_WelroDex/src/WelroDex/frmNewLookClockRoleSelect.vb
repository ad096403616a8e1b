' Lets a staff member pick a department, a role, or both before clocking, and saves a "no lunch"
' or free-text note for that staff code. The constructor's mode decides, in FormLoad, which half
' of the split container is hidden; FormShown then fills the visible lists. The two lists share
' selection through DepartmentSelectionChanged, which refills roles from the chosen department in
' Both mode. A picture list of departments can be laid over the name list, and its choice is
' copied onto the names through olLvSelChange. The form size and list font size are read from the
' local options on load and written back on each resize and on closing.
Imports System.Math
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.Cloud.Session
Namespace WelroDex
Public Class frmNewLookClockRoleSelect
    Dim XeroStaffID As String
    Dim Payrollcat As String = ""
    Dim NewSize As Drawing.Size
    Dim Newfont As Drawing.Font
    Public SelectedRole As String = ""
    Public SelectedDepartment As String = ""
    Public DeptImageList As New ImageList

    ''' <summary>
    ''' Turns True only in SetupDeptImages; AddListToLv then also fills the picture list alongside
    ''' the department names.
    ''' </summary>
    Dim ClockingInfo As Boolean = False

    ''' <summary>
    ''' Picture view of the departments, created in code and placed over nlLVDEpartments in Panel1
    ''' by SetupDeptImages.
    ''' </summary>
    Dim lvDepartments As New ListView
    Public PromptForWhat As enPromptFor = enPromptFor.Department


    Enum enPromptFor
        Department
        Role
        Both
    End Enum

    ''' <summary>
    ''' Copies a pick in the picture list onto the department name list by matching item text. Every
    ''' other name is cleared first, so at most one stays selected, and the change fires
    ''' DepartmentSelectionChanged, which reloads roles in Both mode.
    ''' </summary>
    Public Sub olLvSelChange(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim intLoop As Integer
        ' Picking one picture clears the previous one first, which raises this event with nothing
        ' selected; that pass is skipped.
        If lvDepartments.SelectedItems.Count = 0 Then Exit Sub

        Dim intEnd As Integer = Me.nlLVDEpartments.Items.Count - 1
        For intLoop = 0 To intEnd
            Me.nlLVDEpartments.Items(intLoop).Selected = False

            If Me.nlLVDEpartments.Items(intLoop).Text = lvDepartments.SelectedItems(0).Text Then
                Me.nlLVDEpartments.Items(intLoop).Selected = True
            End If
        Next
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' StaffCode is the key used for every staff lookup, department list and note on this form.
    ''' </summary>
    Public Sub New(ByVal StaffCode As String, ByVal PromptForWhat As enPromptFor)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        XeroStaffID = StaffCode
        Me.PromptForWhat = PromptForWhat
    End Sub

    Private Sub FormLoad(ByVal a As Object, ByVal b As EventArgs) Handles Me.Load
        ' Settings and data files are unavailable in the designer, so loading stops there.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' The images must be in place before skinning and sizing so the overlaid list is laid out
        ' with the form.
        If _comodFiles.GarviDex.Custom.UseDeptImages Then
            SetupDeptImages()
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Keeps the skinned title bar in step with later changes to Text, such as those made in
        ' FormShown.
        AddHandler Me.TextChanged, Sub() Me.NewTitleBar2.Text = Me.Text

        ' The stored font size replaces the designer's, and bold is kept if the designer font was
        ' bold.
        Dim nlLVDEpartmentsFont As Font = Me.nlLVDEpartments.Font
        If nlLVDEpartmentsFont.Bold Then
            Me.nlLVDEpartments.Font = New Font(nlLVDEpartmentsFont.Name, _comodFiles.LocOpts.Time.NLListViewRoleSelectFontSize, FontStyle.Bold)
        Else
            Me.nlLVDEpartments.Font = New Font(nlLVDEpartmentsFont.Name, _comodFiles.LocOpts.Time.NLListViewRoleSelectFontSize)
        End If

        lvDepartments.Font = Me.nlLVDEpartments.Font

        ' Role mode hides the department panel and Department mode hides the role panel; Both
        ' leaves both panels visible.
        Me.sclists.Panel1Collapsed = Me.PromptForWhat = enPromptFor.Role
        Me.sclists.Panel2Collapsed = Me.PromptForWhat = enPromptFor.Department

        Me.Width = CInt(_comodFiles.LocOpts.Time.NLClockRoleFormSize.Width)
        Me.Height = CInt(_comodFiles.LocOpts.Time.NLClockRoleFormSize.Height)
    End Sub

    ''' <summary>
    ''' Expects at least one department, because the first entry is taken as the staff member's
    ''' default and kept on top while the rest are sorted. Example: Kitchen, Bar, Admin becomes
    ''' Kitchen, Admin, Bar.
    ''' </summary>
    Public Function GetDepartments() As List(Of String)
        Dim ClockRoles As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, XeroStaffID)

        Dim DefaultDept As String = ClockRoles(0)
        ClockRoles.RemoveAt(0)
        ClockRoles.Sort()
        ClockRoles.Insert(0, DefaultDept)

        Return ClockRoles
    End Function

    ''' <summary>
    ''' Keeps the department's linked roles that the staff member can use. If the department is not
    ''' found, has no links, or none of its links are usable, every usable role is returned instead.
    ''' Example: links Chef and Porter with usable roles Chef and Bar gives Chef; links Porter alone
    ''' gives Chef and Bar.
    ''' </summary>
    Public Function LinkedRolesForDept(ByVal DeptName As String) As List(Of String)
        Dim AvailableRoles As List(Of String) = GetRoles()
        Dim LinkedRoles As New List(Of String)

        Dim intCount As Integer
        For intCount = 0 To _comodFiles.Depts.Items.Count - 1
            If _comodFiles.Depts.Items(intCount).Name = DeptName Then

                Dim intDepRolelinkCount As Integer
                For intDepRolelinkCount = 0 To _comodFiles.Depts.Items(intCount).LinkedRoles.Count - 1

                    If AvailableRoles.Contains(_comodFiles.Depts.Items(intCount).LinkedRoles(intDepRolelinkCount)) Then
                        LinkedRoles.Add(_comodFiles.Depts.Items(intCount).LinkedRoles(intDepRolelinkCount))
                    End If

                Next
            End If
        Next

        If LinkedRoles.Count = 0 Then
            LinkedRoles.AddRange(AvailableRoles)
        End If

        Return LinkedRoles
    End Function

    ''' <summary>
    ''' Active site allowances are always offered. Pay-group roles are added only when the staff
    ''' code is found and the site setting is on. The sort runs after both sources are merged, and
    ''' duplicates are not removed.
    ''' </summary>
    Public Function GetRoles() As List(Of String)
        Dim boolNoRoles As Boolean = False
        ' Reset on each call so a staff code that is not found leaves no pay group from an earlier
        ' lookup.
        Payrollcat = ""

        Dim index As Integer = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, XeroStaffID, True)

        If index < 0 Then
            boolNoRoles = True
        Else
            Payrollcat = _comodFiles.StaffAPI.Items(index).PayGroup

        End If

        Dim intLoop As Integer

        'List of ClockRoles to be ready for use.
        Dim ClockRoles As New List(Of String)

        For intLoop = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
            If Not _comodFiles.SiteSettings.Allowances(intLoop).Inactive Then
                ClockRoles.Add(_comodFiles.SiteSettings.Allowances(intLoop).Name)
            End If
        Next

        If boolNoRoles = False Then
            If _comodFiles.GarviDex.Custom.IncludeTSRolesForClocking = True Then
                ClockRoles.AddRange(ClockRoleHelpers.RosterHelpers.GetAvailableRoleNames(Payrollcat))
            End If
        End If


        ClockRoles.Sort()


        Return ClockRoles
    End Function

    ''' <summary>
    ''' Replaces the items of WhichList with Items in the given order and selects the first, if
    ''' there is one.
    ''' </summary>
    Public Sub AddListToLv(ByVal WhichList As NewListView, ByVal Items As List(Of String))
        WhichList.Items.Clear()
        Dim CurrentList As NewListView = WhichList
        Dim intLoop As Integer
        For intLoop = 0 To Items.Count - 1

            Dim nlLVIemRoleSel As New ListViewItem
            nlLVIemRoleSel.Text = Items(intLoop)
            WhichList.Items.Add(nlLVIemRoleSel)
        Next

        ' Department names are mirrored into the picture list with the image stored under the same
        ' name. An ImageIndex of -1 shows no picture. The first picture is selected, so Items must
        ' not be empty on this path.
        If ClockingInfo AndAlso (CurrentList Is nlLVDEpartments) Then
            For intLoop = 0 To Items.Count - 1

                Dim nlLVIemRoleSel As New ListViewItem
                nlLVIemRoleSel.Text = Items(intLoop)

                Dim intFind As Integer = -1

                Dim intImage As Integer
                For intImage = 0 To DeptImageList.Images.Count - 1
                    If DeptImageList.Images.Keys(intImage) = Items(intLoop) Then
                        intFind = intImage
                        Exit For
                    End If
                Next

                nlLVIemRoleSel.ImageIndex = intFind

                lvDepartments.Items.Add(nlLVIemRoleSel)
            Next

            lvDepartments.Items(0).Selected = True
        End If

        If WhichList.Items.Count > 0 Then
            WhichList.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a department counts as pressing OK, so in Department mode one double-click
    ''' finishes the dialog.
    ''' </summary>
    Private Sub OnOkPressed(ByVal a As Object, ByVal b As EventArgs) Handles nlbutOk.Click, nlLVDEpartments.DoubleClick
        Dim strPrompt As String = ""

        If Me.PromptForWhat = enPromptFor.Both Then
            strPrompt = " department and role"
        ElseIf Me.PromptForWhat = enPromptFor.Department Then
            strPrompt = "department"
        ElseIf Me.PromptForWhat = enPromptFor.Role Then
            strPrompt = "role"
        End If

        ' Both mode checks the department first and then the role, and stops at the first list
        ' without exactly one selection.
        If Me.PromptForWhat <> enPromptFor.Role Then
            If Me.nlLVDEpartments.SelectedItems.Count <> 1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a " & strPrompt, MsgBoxStyle.OkOnly, Nothing)
                Me.nlLVDEpartments.Focus()
                Exit Sub
            End If
            Me.SelectedDepartment = Me.nlLVDEpartments.SelectedItems(0).Text
        End If

        If Me.PromptForWhat <> enPromptFor.Department Then
            If Me.nlLvRoles.SelectedItems.Count <> 1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a " & strPrompt, MsgBoxStyle.OkOnly, Nothing)
                Me.nlLvRoles.Focus()
                Exit Sub
            End If
            Me.SelectedRole = Me.nlLvRoles.SelectedItems(0).Text
        End If

        ' Clears the value the mode did not ask for, so a value left from an earlier pick on this
        ' instance is not returned.
        If Me.PromptForWhat = enPromptFor.Department Then
            Me.SelectedRole = ""
        ElseIf Me.PromptForWhat = enPromptFor.Role Then
            Me.SelectedDepartment = ""
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' When a choice is mandatory for the site, the user must confirm with Yes before leaving.
    ''' DialogResult is not set to OK here, so callers that test for OK treat this as no choice.
    ''' </summary>
    Private Sub OnCancelPressed(ByVal a As Object, ByVal b As EventArgs) Handles nlbutCancel.Click
        If _comodFiles.SiteSettings.ClockRoleDeptMandatory Then
            Dim strPrompt As String = ""
            Select Case Me.PromptForWhat
                Case enPromptFor.Department
                    strPrompt = "department"
                Case enPromptFor.Role
                    strPrompt = "role"
                Case enPromptFor.Both
                    strPrompt = ""
            End Select

            Dim strMessage As String = "Are you sure you want to continue without selecting a " & strPrompt & "?" & vbCrLf
            strMessage = strMessage & "Click YES to continue, or NO to cancel selection" & vbCrLf & vbCrLf
            strMessage = strMessage & "Please remember this will not update the database" & vbCrLf & "with the correct/updated details."
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMessage, MsgBoxStyle.YesNo, "Confirmation required") = System.Windows.Forms.DialogResult.No Then Exit Sub
        End If

        Me.SelectedRole = ""
        Me.SelectedDepartment = ""
        Me.Close()

    End Sub

    Private Sub FormShown(ByVal a As Object, ByVal b As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Dim lvDepartmentList As New List(Of String)

        ' Newfont keeps the list font as shown; ScaleForm reads its Bold to decide whether scaled
        ' fonts stay bold.
        NewSize = Me.Size
        Newfont = Me.nlLVDEpartments.Font

        Me.nlLvRoles.Font = Me.nlLVDEpartments.Font

        If Me.PromptForWhat = enPromptFor.Department Then
            Me.nlLabel1.Text = "Please select a department"
            Me.Text = "Select department"

            lvDepartmentList = GetDepartments()
            AddListToLv(Me.nlLVDEpartments, lvDepartmentList)
        ElseIf Me.PromptForWhat = enPromptFor.Role Then
            Me.nlLabel1.Text = "Please select a role"
            Me.Text = "Select role"

            Dim lvRoleList As List(Of String) = GetRoles()
            AddListToLv(Me.nlLvRoles, lvRoleList)

            ' AddListToLv selects the first role. Clearing it makes the user choose a role
            ' explicitly, so OK refuses until one is picked.
            For Each objList As ListViewItem In Me.nlLvRoles.Items
                objList.Selected = False
            Next
        ElseIf Me.PromptForWhat = enPromptFor.Both Then
            Me.nlLabel1.Text = "Please select a department and role"
            Me.Text = "Select department and role"

            lvDepartmentList = GetDepartments()
            AddListToLv(Me.nlLVDEpartments, lvDepartmentList)

            Dim lvRoleList As List(Of String) = GetRoles()
            AddListToLv(Me.nlLvRoles, lvRoleList)

            For Each objList As ListViewItem In Me.nlLvRoles.Items
                objList.Selected = False
            Next

            ' Loads the roles linked to the department AddListToLv just selected, so the role list
            ' matches it from the start.
            DepartmentSelectionChanged(Me.nlLVDEpartments, Nothing)

            Me.sclists.SplitterDistance = Me.sclists.Width \ 2
        End If

        ' TimeStaffNotesEnabled may replace strTmp. Any result other than "No lunch" puts the
        ' button in text-note mode, which is labelled "Cancel".
        Dim strTmp As String = "Cancel"
        If _comodMain.TimeStaffNotesEnabled(App.RosterHelpers.HasChanges2, strTmp) Then
            Me.btnNoLunch.Visible = True
            If strTmp <> "No lunch" Then
                Me.btnNoLunch.Text = "Cancel"
            End If
        Else
            Me.btnNoLunch.Visible = False
            Me.btnNoLunch.Text = "Cancel"
        End If

        ' Centred after the lists are filled and the size is settled, so the position uses the
        ' final size.
        Me.CentreForm()

    End Sub

    ''' <summary>
    ''' Scales the list font and the form by 1.1 or 0.9, then saves both at once. Example: a font of
    ''' 10 grows to 11, while a shrink to 9 falls below 9.74 and keeps 10. A width of 600 on a
    ''' 1024-wide screen grows to 660 because 660 is under 921.6 and over 532; a width of 580
    ''' shrinks only to 522, which is not over 532, so it stays 580.
    ''' </summary>
    Public Sub ScaleForm(ByVal ScaleUp As Boolean)
        Dim intWidthMin As Integer = 532
        Dim intHeightMin As Integer = 540

        Dim sngAmount As Single = 1.0F

        If ScaleUp Then
            sngAmount = 1.1F
        Else
            sngAmount = 0.9F
        End If

        Dim OriginalFont As Font = Me.nlLVDEpartments.Font
        Dim ScaledFont As Font
        If Newfont.Bold Then
            ScaledFont = New Font(OriginalFont.FontFamily, OriginalFont.Size * sngAmount, FontStyle.Bold)
        Else
            ScaledFont = New Font(OriginalFont.FontFamily, OriginalFont.Size * sngAmount)
        End If

        ' Nine point seventy-four is the smallest font size that shrinking can produce; anything
        ' below it keeps the current font.
        If Not (OriginalFont.Size * sngAmount >= 9.74) Then
            ScaledFont = OriginalFont
        End If

        Me.nlLVDEpartments.Font = ScaledFont
        Me.nlLvRoles.Font = ScaledFont
        lvDepartments.Font = ScaledFont

        Dim DesiredFrmSize As Size = New Size(Me.Size.Width, Me.Size.Height)

        Dim WorkingArea As Rectangle = My.Computer.Screen.WorkingArea
        Dim WorkingAreaSize As Size = WorkingArea.Size

        ' Each side is scaled on its own. A side that would reach 90% of the working area or fall
        ' to the minimum keeps its current size.
        If DesiredFrmSize.Width * sngAmount < WorkingAreaSize.Width * 0.9 AndAlso DesiredFrmSize.Width * sngAmount > intWidthMin Then
            DesiredFrmSize.Width = CInt(DesiredFrmSize.Width * sngAmount)
        End If

        If DesiredFrmSize.Height * sngAmount < WorkingAreaSize.Height * 0.9 AndAlso DesiredFrmSize.Height * sngAmount > intHeightMin Then
            DesiredFrmSize.Height = CInt(DesiredFrmSize.Height * sngAmount)
        End If

        Me.Size = DesiredFrmSize

        Me.CentreForm()

        _comodFiles.LocOpts.Time.NLListViewRoleSelectFontSize = ScaledFont.Size

        _comodFiles.LocOpts.Time.NLClockRoleFormSize = New Rectangle(0, 0, Me.Width, Me.Height)

        _comodSerialise.WriteLocOpts(Me)
    End Sub

    ''' <summary>
    ''' Centres using only the working area's size. Example: a 1920 by 1040 area with a 600 by 500
    ''' form gives Left 660 and Top 270.
    ''' </summary>
    Public Sub CentreForm()
        Dim workingArea As Rectangle = My.Computer.Screen.WorkingArea
        Dim areaSize As Size = workingArea.Size

        Dim intTop As Integer = CInt((areaSize.Height - Me.Height) / 2)
        Dim intLeft As Integer = CInt((areaSize.Width - Me.Width) / 2)

        Me.Top = intTop
        Me.Left = intLeft
    End Sub

    Private Sub OnSmaller(ByVal a As Object, ByVal b As EventArgs) Handles nlBtnShrink.Click
        Me.ScaleForm(False)
    End Sub

    Private Sub OnLarger(ByVal a As Object, ByVal b As System.EventArgs) Handles NewButton1.Click
        Me.ScaleForm(True)
    End Sub

    ''' <summary>
    ''' Reloads the role list only in Both mode. The roles are left unselected so the user must pick
    ''' one for the new department.
    ''' </summary>
    Private Sub DepartmentSelectionChanged(ByVal a As Object, ByVal b As EventArgs) Handles nlLVDEpartments.SelectedIndexChanged
        Dim strDeptName As String

        ' A change that leaves no item selected, which happens while the selection moves, is
        ' ignored.
        If Me.nlLVDEpartments.SelectedItems.Count <> 1 Then Exit Sub

        strDeptName = Me.nlLVDEpartments.SelectedItems(0).Text

        If Me.PromptForWhat <> enPromptFor.Both Then Exit Sub

        Dim RolesToAdd As List(Of String) = LinkedRolesForDept(strDeptName)

        AddListToLv(Me.nlLvRoles, RolesToAdd)

        For Each objItem As ListViewItem In Me.nlLvRoles.Items
            objItem.Selected = False
        Next

    End Sub

    ''' <summary>
    ''' Saves the current sizes however the form closes, so the next FormLoad reopens at the size
    ''' last used.
    ''' </summary>
    Private Sub FormClosingSaveSize(ByVal a As Object, ByVal b As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The role list font is read because ScaleForm and FormShown keep it equal to the
        ' department list font.
        _comodFiles.LocOpts.Time.NLListViewRoleSelectFontSize = Me.nlLvRoles.Font.Size

        _comodFiles.LocOpts.Time.NLClockRoleFormSize = New Rectangle(0, 0, Me.Width, Me.Height)

        _comodSerialise.WriteLocOpts(Me)
    End Sub

    ''' <summary>
    ''' The button's label chooses the action: "Cancel" sends a free-text note, and any other label
    ''' records no lunch.
    ''' </summary>
    Private Sub btnNoLunch_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnNoLunch.Click
        If Me.btnNoLunch.Text = "Cancel" Then
            Me.SendTextNote()
        Else
            Me.Nolunch()
        End If
    End Sub

    ''' <summary>
    ''' Records one "No lunch" staff note for this staff code, stamped with the current local time,
    ''' the session user and the staff e-mail. Each value goes through EscapeSql and Squote before
    ''' it replaces its placeholder in the insert.
    ''' </summary>
    Public Sub Nolunch()
        Dim objU As New Utils

        Dim strSQL As String = "BEGIN TRAN; " & _
            "INSERT INTO StaffNotes(NoteBody, Subject, UserCreate, CreateTime, Staff, Email) " & _
            "VALUES([BODY], [SUBJECT], [USER], [DATE], [STAFF], [EMAIL]); " & _
            "COMMIT TRAN"
        Dim strEmail As String = RosterRules2.StaffRosterHelpers.GetStaffEmailByCode(XeroStaffID)
        Dim strDate As String = Format(Now, "yyyy-MM-dd HH:mm:ss")
        Dim strStaffName As String = ""
        Dim strNameExtra As String = ""
        strStaffName = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.StaffName(Cloud.Session.modSession.Username, _comodFiles.StaffAPI, True, False, XeroStaffID, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, strNameExtra, False, False)
        Dim strSubject As String = "No lunch - " & strStaffName
        Dim strBody As String = "No lunch taken by " & strStaffName

        modSportal.Run_SportalSqlCmd(strSQL.Replace("[USER]", objU.Squote(objU.EscapeSql(If(Cloud.Session.modSession.Username, "")))) _
            .Replace("[EMAIL]", objU.Squote(objU.EscapeSql(If(strEmail, "")))) _
            .Replace("[STAFF]", objU.Squote(objU.EscapeSql(XeroStaffID))) _
            .Replace("[SUBJECT]", objU.Squote(objU.EscapeSql(strSubject))) _
            .Replace("[BODY]", objU.Squote(objU.EscapeSql(strBody))) _
            .Replace("[DATE]", objU.Squote(objU.EscapeSql(strDate))))

        ' Disabled after saving so the same note cannot be saved again from this form.
        Me.btnNoLunch.Enabled = False
        Me.btnNoLunch.Text = "Cancel"
    End Sub

    ''' <summary>
    ''' Prompts for free text and saves it as a staff note in the same way as Nolunch. An empty
    ''' entry or a cancelled prompt saves nothing and leaves the button enabled.
    ''' </summary>
    Public Sub SendTextNote()
        Dim strNote As String = Helpers2.SkinModule.PromptInput("Please enter text note", "Text note", "")
        If strNote = "" Then Exit Sub

        Dim objU As New Utils

        Dim strSQL As String = "BEGIN TRAN; " & _
            "INSERT INTO StaffNotes(NoteBody, Subject, UserCreate, CreateTime, Staff, Email) " & _
            "VALUES([BODY], [SUBJECT], [USER], [DATE], [STAFF], [EMAIL]); " & _
            "COMMIT TRAN"
        Dim strEmail As String = RosterRules2.StaffRosterHelpers.GetStaffEmailByCode(XeroStaffID)
        Dim strDate As String = Format(Now, "yyyy-MM-dd HH:mm:ss")
        Dim strStaffName As String = ""
        Dim strNameExtra As String = ""
        strStaffName = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.StaffName(Cloud.Session.modSession.Username, _comodFiles.StaffAPI, True, False, XeroStaffID, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, strNameExtra, False, False)
        Dim strSubject As String = "Text note - " & strStaffName

        modSportal.Run_SportalSqlCmd(strSQL.Replace("[USER]", objU.Squote(objU.EscapeSql(If(Cloud.Session.modSession.Username, "")))) _
            .Replace("[EMAIL]", objU.Squote(objU.EscapeSql(If(strEmail, "")))) _
            .Replace("[STAFF]", objU.Squote(objU.EscapeSql(XeroStaffID))) _
            .Replace("[SUBJECT]", objU.Squote(objU.EscapeSql(strSubject))) _
            .Replace("[BODY]", objU.Squote(objU.EscapeSql(strNote))) _
            .Replace("[DATE]", objU.Squote(objU.EscapeSql(strDate))))

        Me.btnNoLunch.Enabled = False
        Me.btnNoLunch.Text = "Note sent"
    End Sub


    ''' <summary>
    ''' Loads each department's stored picture into DeptImageList under the department name and
    ''' shows lvDepartments, the picture list, over the department names; picking a picture selects
    ''' the matching name through olLvSelChange.
    ''' </summary>
    Private Sub SetupDeptImages()
        For Each dept As clGarviDexSettings.clDepartment In _comodFiles.Depts.Items
            If Not String.IsNullOrEmpty(dept.Image64bit) Then
                ' Each department's image is stored as Base64 text; departments with no image get
                ' no entry, so their items show no picture.
                Using stream As New IO.MemoryStream(Convert.FromBase64String(dept.Image64bit))
                    DeptImageList.Images.Add(dept.Name, Image.FromStream(stream))
                End Using
            End If
        Next

        ' Set here so that later AddListToLv calls for the department list also fill the picture
        ' list.
        ClockingInfo = True
        lvDepartments.View = View.LargeIcon
        lvDepartments.LargeImageList = DeptImageList
        lvDepartments.MultiSelect = False
        lvDepartments.HideSelection = False
        lvDepartments.Dock = DockStyle.Fill
        AddHandler lvDepartments.SelectedIndexChanged, AddressOf olLvSelChange
        Me.sclists.Panel1.Controls.Add(lvDepartments)
        ' Brought to front so the picture list covers nlLVDEpartments, which stays in Panel1
        ' underneath and still holds the selection OK reads.
        lvDepartments.BringToFront()
    End Sub
End Class
End Namespace
