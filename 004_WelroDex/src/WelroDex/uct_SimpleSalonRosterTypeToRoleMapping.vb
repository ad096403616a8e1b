' A user control that shows one roster type and lets the user choose what its mapping does: not
' sent to BridaTo, set as a normal shift, or mapped to a "TS:" allowance or timesheet column. The
' constructor stores the mapping and the name lists. Load fills the combo and then applies the
' stored mapping. GetChangedroleMapping and SelectedMapping turn the chosen values back into a
' mapping object. Both event handlers turn off "create if missing" when the roster type name,
' shortened and upper-cased, already exists among the timesheet columns.
Imports WelroDex.LorvoNo.BridaToClasses

Namespace WelroDex
Public Class uct_SimpleSalonRosterTypeToRoleMapping
    Dim Utils As Utils = New Utils
    Public RoleMapping As clSimpleSalonRosterRoleMappings.RoleMap
    Public Allowances As List(Of String) = New List(Of String)
    Public TSCols As List(Of String) = New List(Of String)
    Public LeaveRoles As List(Of String) = New List(Of String)

    ''' <summary>
    ''' The two indices must match the order of DEFAULT_ACTIONS_LIST, because LoadCombos adds that
    ''' list first. Reordering the list would change what these indices select.
    ''' </summary>
    Public Class dropdownConstants
        Public Shared DO_NOTE_SEND_TO_BRIDATO As Integer = 0
        Public Shared SET_AS_NORMAL_SHIFT As Integer = 1
        Public Shared DEFAULT_ACTIONS_LIST As List(Of String) = New List(Of String) From {"Do not send to BridaTo", "Set as normal shift"}

    End Class
    Public Sub New(ByVal RoleMappingItem As SimpleSalonAPI.RoleMappingAction, ByVal Roles As List(Of String), ByVal timeSheetColumns As List(Of String))

    End Sub
    ''' <summary>
    ''' Leave roles are appended to the timesheet columns without duplicates, so they appear in the
    ''' combo and count as timesheet roles in GetChangedroleMapping. Because TSCols is the caller's
    ''' list object, those additions are also visible to the caller.
    ''' </summary>
    Public Sub New(ByVal RoleMappingItem As clSimpleSalonRosterRoleMappings.RoleMap, ByVal Roles As List(Of String), ByVal timeSheetColumns As List(Of String), ByVal LeaveRoles As List(Of String))
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.RoleMapping = RoleMappingItem
        Me.Allowances = Roles
        Me.TSCols = timeSheetColumns
        For Each prodian In LeaveRoles
            If Not TSCols.Contains(prodian) Then TSCols.Add(prodian)
        Next
        Me.LeaveRoles = LeaveRoles
    End Sub

    Private Sub uct_SimpleSalonRosterTypeToRoleMapping_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        For Each prodian As Object In Me.Controls
            prodian.Visible = True
        Next
        ' LoadCombos must run first, since SetValues selects combo indices that exist only after
        ' the items are loaded.
        LoadCombos()
        SetValues()
    End Sub


    Sub LoadCombos()
        Dim items As List(Of String) = New List(Of String)
        items.AddRange(dropdownConstants.DEFAULT_ACTIONS_LIST)

        ' Allowances and timesheet columns both get the "TS:" prefix and are not de-duplicated.
        ' For example, Allowances {"TIPS"} and TSCols {"ANNUAL"} give: "Do not send to BridaTo",
        ' "Set as normal shift", "TS:TIPS", "TS:ANNUAL".
        For a = 0 To Allowances.Count - 1
            items.Add("TS:" & Allowances(a))

        Next
        For c = 0 To TSCols.Count - 1
            items.Add("TS:" & TSCols(c))
        Next

        Utils.LoadCombo(Me.cboAction, items)

        cboAction.SelectedIndex = dropdownConstants.SET_AS_NORMAL_SHIFT
    End Sub
    Sub SetValues()
        If RoleMapping.DoNotApplyInBridaTo = True Then
            cboAction.SelectedIndex = dropdownConstants.DO_NOTE_SEND_TO_BRIDATO
            chkCreateIfmissing.Checked = False
            chkCreateIfmissing.Enabled = False
        Else
            cboAction.SelectedIndex = dropdownConstants.SET_AS_NORMAL_SHIFT
            If RoleMapping.Create_as_Allowance = True Then
                chkCreateIfmissing.Checked = True
                chkCreateIfmissing.Enabled = True
            End If
        End If
        ' The combo is searched by a case-insensitive substring match, and the first hit wins. So
        ' a role "LEAVE" selects "TS:ANNUAL LEAVE" if that entry comes before "TS:LEAVE".
        If RoleMapping.IsTSRole OrElse RoleMapping.BridaToRole <> "" Then
            chkCreateIfmissing.Checked = False
            chkCreateIfmissing.Enabled = False
            Dim topbound As Integer = cboAction.Items.Count - 1
            For a = 0 To topbound
                If cboAction.Items(a).ToString.ToLower.Contains(RoleMapping.BridaToRole.ToLower) Then
                    Me.cboAction.SelectedIndex = a
                    Exit For
                End If
            Next
        End If
        lblRosterTypeName.Text = RoleMapping.ExtDescription
        lblRosterTypeName.AutoSize = False
        ' A "#" is added so FromHtml reads the value as hex. The prefix is written back into
        ' RoleMapping, so later copies of the mapping keep it.
        If Not RoleMapping.SSColor = "" Then
            If Not RoleMapping.SSColor.StartsWith("#") Then
                RoleMapping.SSColor = "#" & RoleMapping.SSColor
            End If
            lblRosterTypeName.BackColor = Drawing.ColorTranslator.FromHtml(RoleMapping.SSColor)

        End If


    End Sub
    ''' <summary>
    ''' The mapping as chosen in the control, in the form the salon site settings keep.
    ''' </summary>
    Public ReadOnly Property SelectedMapping As SimpleSalonAPI.RoleMappingAction
        Get
            ' The mapping is serialised to JSON and read back as the API type, which copies the
            ' values by matching JSON names.
            Return JsonHelpers.JsonHelper.FROMJS(Of SimpleSalonAPI.RoleMappingAction)(JsonHelpers.JsonHelper.JS(GetChangedroleMapping()))
        End Get
    End Property

    Function GetChangedroleMapping() As Object
        Dim newMap As clSimpleSalonRosterRoleMappings.RoleMap
        ' The JSON round trip gives a separate object, so edits below leave Me.RoleMapping
        ' unchanged.
        newMap = JsonHelpers.JsonHelper.FROMJS(Of clSimpleSalonRosterRoleMappings.RoleMap)(JsonHelpers.JsonHelper.JS(Me.RoleMapping))

        newMap.DoNotApplyInBridaTo = cboAction.SelectedIndex = dropdownConstants.DO_NOTE_SEND_TO_BRIDATO
        newMap.Create_as_Allowance = chkCreateIfmissing.Checked
        Dim newWLrole As String
        Dim comboText As String = cboAction.Text
        Dim shortened As String = BridaToSync.RosterSync2.ShortenToLength(lblRosterTypeName.Text, 15).ToUpper
        ' Default entries have no "TS:" prefix and pass through unchanged. For "Do not send" the
        ' text is dropped later, because BridaToRole is only set when DoNotApplyInBridaTo is False.
        newWLrole = comboText.Replace("TS:", "")
        ' A normal shift carries no role name, which then also makes IsTSRole False.
        If cboAction.SelectedIndex = dropdownConstants.SET_AS_NORMAL_SHIFT Then
            newWLrole = ""
        End If
        ' Selecting "TS:ANNUAL" when ANNUAL is a leave role gives IsTSRole True, IsLeaveRole True
        ' and BridaToRole "ANNUAL". A name that is only in Allowances gives IsTSRole False.
        If TSCols.Contains(newWLrole) = True Then

            newMap.IsTSRole = True
            newMap.IsLeaveRole = LeaveRoles.Contains(newWLrole)
            newMap.Create_as_Allowance = False
        Else

            newMap.IsTSRole = False
            newMap.IsLeaveRole = False
        End If
        newMap.BridaToRole = ""
        If newMap.DoNotApplyInBridaTo = False Then
            newMap.BridaToRole = newWLrole
            newMap.Create_as_Allowance = chkCreateIfmissing.Checked
        End If

        Return newMap
    End Function
    ''' <summary>
    ''' Only a normal shift enables "create if missing". For that choice, the roster type name is
    ''' then checked for a clash with existing columns.
    ''' </summary>
    Private Sub cboAction_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAction.SelectedValueChanged
        If cboAction.SelectedIndex = dropdownConstants.SET_AS_NORMAL_SHIFT Then
            Me.chkCreateIfmissing.Enabled = True
        Else
            chkCreateIfmissing.Enabled = False
            chkCreateIfmissing.Checked = False
            Exit Sub
        End If
        Dim roleName As String = Me.lblRosterTypeName.Text

        If ClashesWithExisting(roleName) Then
            Dim msg As String = "The role name "
            msg = msg & """" & roleName.ToUpper & """ clashes with an existing allowance name"
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, msg, MsgBoxStyle.OkOnly, Nothing)
            chkCreateIfmissing.Enabled = False
            chkCreateIfmissing.Checked = False

        Else
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' The name is cut to 15 characters and upper-cased, then matched exactly against TSCols.
    ''' Because List.Contains is case-sensitive, only upper-case column names can clash.
    ''' </summary>
    Function ClashesWithExisting(ByVal SSRole As String) As Boolean
        Dim testie As String = BridaToSync.RosterSync2.ShortenToLength(SSRole, 15).ToUpper

        If TSCols.Contains(testie) Then
            Return True
        End If

        Return False
    End Function
    Private Sub chkCreateIfmissing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCreateIfmissing.CheckedChanged
        ' Unchecking the box in the clash branch raises this event again, and this line ends that
        ' second call at once.
        If Not chkCreateIfmissing.Checked Then Exit Sub
        Dim msg As String
        Dim textie As String = lblRosterTypeName.Text.Trim
        textie = BridaToSync.RosterSync2.ShortenToLength(textie, 15)
        If Me.ClashesWithExisting(textie) Then
            msg = "The role name "
            msg = msg & """" & textie.ToUpper & """ clashes with an existing allowance name"
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, msg, MsgBoxStyle.OkOnly, Nothing)
            Me.chkCreateIfmissing.Enabled = False
            Me.chkCreateIfmissing.Checked = False


        End If
    End Sub
End Class
End Namespace
