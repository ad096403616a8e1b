' Prepares a roster for printing and puts the screen back afterwards. TryGetRosterIndex finds the
' roster host on the parent form in one of two ways, chosen by
' AppSettings.ControlHelpers.CaptureInProgress: RosterApi in one case, PendingState in the other.
' It then asks which pages to print and sets IsMultiPage. SetPrintMode reads those fields to hide
' or restore controls, so TryGetRosterIndex must run first. Form load restores the saved options
' and creates the print object and the preview dialog.
Imports WelroDex

Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits Form

    ''' <summary>
    ''' Hide True hides controls and False restores them. Calls must alternate: two hides in a row
    ''' would store -10000 as the saved value and lose the original.
    ''' </summary>
    Public Sub SetPrintMode(Hide As Boolean)
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Controls.Find searches recursively inside the editor that TryGetRosterIndex stored
            ' in PendingState.
            Dim firstMatches() As Control = CType(PendingState, Control).Controls.Find(GetResourceString(529142), True)
            Dim secondMatches() As Control = CType(PendingState, Control).Controls.Find(GetResourceString(326244), True)
            If Not IsMultiPage Then
                Return
            End If
            ' Indexing (0) needs at least one match for each name, or it throws.
            firstMatches(0).Visible = Not Hide
            secondMatches(0).Visible = Not Hide
            Dim containers() As Control = CType(PendingState, Control).Controls.Find(GetResourceString(745126), True)
            If containers Is Nothing Then
                Return
            End If
            If containers.Length > 0 Then
                Dim container As Control = containers(0)
                ' Each child is typed as Object so that CallByName can reach its members by late
                ' binding. The Try/Catch skips, without any message, any child whose lookup or
                ' assignment fails.
                For Each ctl As Object In container.Controls
                    Try
                        ' Only children for which this chained property read and method call give
                        ' True are changed.
                        If CBool(CallByName(CallByName(CallByName(ctl, GetResourceString(26222), CallType.Get), StringTable.StringTable.GetMessageText(27306), CallType.Get), GetResourceString(783802), CallType.Get, GetResourceString(783826))) Then
                            If Hide Then
                                ' The current value is copied into a second property before being
                                ' overwritten with -10000, so the restore branch can copy it back.
                                CallByName(ctl, StringTable.StringTable.GetMessageText(29394), CallType.Let, CallByName(ctl, StringTable.StringTable.GetMessageText(28146), CallType.Get))
                                CallByName(ctl, GetResourceString(28146), CallType.Let, -10000)
                            Else
                                CallByName(ctl, GetResourceString(28146), CallType.Let, CallByName(ctl, GetResourceString(29394), CallType.Get))
                            End If
                            CallByName(ctl, StringTable.StringTable.GetMessageText(27324), CallType.Let, Not Hide)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
        Else
            ' When no capture is in progress, only the Button controls in RosterApi's commands
            ' group are toggled. Other controls in the group stay as they are.
            With CType(GetCommandsGroup(RosterApi), GroupBox)
                For Each ctl As Control In .Controls
                    If TypeOf ctl Is Button Then
                        ctl.Visible = Not Hide
                    End If
                Next
            End With
        End If
    End Sub

    Private Sub OnHelpKeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            ' Setting Handled stops further key handling of F1 after the video assist starts.
            e.Handled = True
            _comodMain.StartVideoAssist()
        End If
    End Sub

    Private Sub OnFormLoad(sender As Object, e As EventArgs)
        ' The options are loaded into the form first, so the checkbox shows its saved state before
        ' that state is copied into the roster options and saved again.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Roster.PrintRosterColours = GetPrintColoursCheck(Me).Checked
        _comodSerialise.WriteLocOpts(Me)
        _rosterPrinter = New clPrint(PrintData)
        _previewDialog = New GoodPrintPreviewDialog()
    End Sub

    ' Repeats OnPrintClick of RosterPrintForm.3.vb (line 239), the copy that is built.
#If False Then
    Private Sub OnPrintClick(sender As Object, e As EventArgs)
        If ParentForm Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(783854), MsgBoxStyle.OkOnly, Nothing)
            Return
        End If
        IsDirty = True
        Dim startIndex As Integer = 0
        Dim endIndex As Integer = 0
        If TryGetRosterIndex(startIndex, endIndex) Then
            SetPrintMode(True)
            PrintRoster(startIndex, endIndex)
            SetPrintMode(False)
            IsDirty = False
        Else
            IsDirty = False
        End If
    End Sub
#End If

    ''' <summary>
    ''' Depth-first search that returns the first RosterEditor it reaches, or Nothing. For example,
    ''' form → panel → editor: the form has children, the panel is searched, and the editor is
    ''' returned. The object must expose the late-bound child collection and count, or the call
    ''' throws.
    ''' </summary>
    Public Function FindControlRecursive(ByVal pctl As Object) As Control
        Dim ch As Control
        If TypeOf pctl Is RosterForms2.RosterEditor Then
            Return DirectCast(pctl, Control)
        End If
        If CallByName(CallByName(pctl, GetResourceString(27632), CallType.Get), GetResourceString(26208), CallType.Get) > 0 Then
            For Each c As Object In CallByName(pctl, GetResourceString(27632), CallType.Get)
                ch = FindControlRecursive(c)
                If ch IsNot Nothing Then
                    Return ch
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function TryGetRosterIndex(ByRef startIndex As Integer, ByRef endIndex As Integer) As Boolean
        Dim printAll As Boolean = False
        ' Both targets are cleared so a result from an earlier print cannot be reused.
        RosterApi = Nothing
        PendingState = Nothing
        If AppSettings.ControlHelpers.CaptureInProgress Then
            PendingState = FindControlRecursive(ParentForm)
        Else
            ' The loop does not exit early, so if several controls match, the last one is kept.
            For Each ctl As Control In ParentForm.Controls
                If TypeOf ctl Is uctRosterAPIv2_0 Then
                    RosterApi = CType(ctl, uctRosterAPIv2_0)
                End If
            Next
        End If
        If RosterApi Is Nothing Then
            If PendingState Is Nothing Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString(783910), MsgBoxStyle.Information, Nothing)
                Return False
            End If
        End If
        ' In landscape mode no question is asked and only the current page prints.
        If IsLandscape2 Then
            printAll = False
        Else
            ' DefaultButton2 makes No the default, so pressing Enter prints only the current page.
            printAll = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(783980), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes
        End If
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Users without SEE_FINANCIALS always get IsMultiPage True. Other users are asked.
            IsMultiPage = Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS)
            If Not IsMultiPage Then
                IsMultiPage = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(784056), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes
            End If
            Dim panel As ClientControls.ButtonListPanel = CType(CType(PendingState, Control).Controls.Find(GetResourceString(783784), True)(0), ClientControls.ButtonListPanel)
            If printAll Then
                startIndex = GetSelectedIndex(panel)
                endIndex = GetPageIndex(panel)
            Else
                startIndex = GetSelectedIndex(panel)
                ' endIndex is one past the last page, matching TabCount in the other branch. With
                ' page 2 selected, one page gives 2 to 3, and print-all with 5 tabs gives 2 to 5.
                endIndex = startIndex + 1
            End If
        Else
            If printAll Then
                startIndex = RosterApi.tbcRoster.SelectedIndex
                endIndex = RosterApi.tbcRoster.TabCount
            Else
                startIndex = RosterApi.tbcRoster.SelectedIndex
                endIndex = startIndex + 1
            End If
        End If
        Return True
    End Function

    Private Sub LoadEmployeeNames()
        ' The list is cleared first so that unchecked departments drop out. It is then refilled
        ' with the text of each checked item.
        _selectedDepartments.Clear()
        For Each item As Object In GetDepartmentsCheckList(Me).CheckedItems
            _selectedDepartments.Add(item.ToString())
        Next
    End Sub

End Class
End Namespace
