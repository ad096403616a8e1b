' Handles part of a message-centre form: switching tabs, ticking staff rows in a grid, showing SMS
' statistics and keeping a list of attachment paths. InitialiseMessageCentre checks the chosen tab
' against site settings and user access. It shows a message and restores _lastTabIndex when the
' tab is refused, and otherwise lays out the panels for that tab. The selection count and the
' stats both count the grid rows whose flag column is true, using FindRowsWithColumnFlag.
' Attachments collect in _attachmentPaths, and LoadAttachments is called after each add or remove
' so the display matches the list.
Imports ObsaTo.BridaToWSDL
Imports C1.Win.C1FlexGrid
Imports System.Security.Cryptography
Imports System.Net.Mail

Imports System.Web.Script.Serialization
Imports MessageDialogs
Imports GridRowUtilities
Imports AppSettings

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

    ''' <summary>
    ''' The guards are tested in order and only the first match applies: tab 3 without the portal,
    ''' tab 4 with the mobile app off, tab 3 or 4 for users who are neither admin nor system
    ''' engineer, tab 2 without clock notes, and tab 1 before a batch has started. Each refusal puts
    ''' SelectedIndex back to _lastTabIndex.
    ''' </summary>
    Private Sub InitialiseMessageCentre()

        GetRequireEmployeeConfirmCheckBox(Me).Visible = False
        nlchkSendTomobiles.Visible = False

        Using waiting As New ControlHelpers.WaitingOverlay(Me)

            ' Because this check comes first, a site not using the portal gets this message on tab
            ' 3 even when the user is an admin.
            If Not modSportal.SiteUsingPortal(Cloud.Session.modSession.Username) AndAlso nssMain.SelectedIndex = 3 Then

                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(886752), MsgBoxStyle.OkOnly, Nothing)
                nssMain.SelectedIndex = _lastTabIndex

            ElseIf nssMain.SelectedIndex = 4 AndAlso Not _comodFiles.GarviDex.EnableMobileApp Then

                MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(886972)), MsgBoxStyle.OkOnly, Nothing)
                nssMain.SelectedIndex = _lastTabIndex

            ElseIf (nssMain.SelectedIndex = 4 OrElse nssMain.SelectedIndex = 3) AndAlso Not IsAdminUser(_comodFiles.Access) AndAlso Not IsSystemEngineerUser(_comodFiles.Access) Then

                Dim strMsg As String = StringTable.StringTable.GetMessageText(887234)
                MessageBoxCompat.ShowMessage(Me, strMsg, MsgBoxStyle.OkOnly, Nothing)
                nssMain.SelectedIndex = _lastTabIndex

            ElseIf nssMain.SelectedIndex = 2 AndAlso Not _comodFiles.SiteSettings.EnableClockNotes Then

                Dim strMsg As String = CStr(GetResourceString(887404))
                MessageBoxCompat.ShowMessage(Me, strMsg, MsgBoxStyle.OkOnly, Nothing)
                nssMain.SelectedIndex = _lastTabIndex

            ElseIf nssMain.SelectedIndex = 1 AndAlso Not _batchStarted Then

                ' No is the default button. Whatever the answer, the tab is reverted below, so tab
                ' 1 never opens from this branch.
                If MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(784608)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Yes Then
                    Try
                        ' A failure to start the process shows a message instead of letting the
                        ' exception escape the tab switch.
                        Process.Start(CStr(GetResourceString(887582)) & My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(17374))
                    Catch ex As Exception
                        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(887836), MsgBoxStyle.OkOnly, Nothing)
                    End Try
                End If
                nssMain.SelectedIndex = _lastTabIndex

            Else

                ' In cases 2 to 4 this value stands. Case 0/1 hides the panel and then shows it
                ' again only for tab 1.
                If nssMain.SelectedIndex = 1 Then
                    GetCostsPanel(Me).Visible = True
                Else
                    GetCostsPanel(Me).Visible = False
                End If

                Select Case nssMain.SelectedIndex

                    Case 0, 1

                        SwitchToDataTable(_staffTable)
                        GetMainSplitter(Me).Panel1Collapsed = False
                        GetMainSplitter(Me).Panel2Collapsed = True
                        GetClockNotesToPanel(Me).Visible = False
                        nlGrdStaff.Visible = True
                        GetDepartmentFilter(Me).Visible = _comodFiles.Depts.Use
                        FilterStaff()
                        GetCostsPanel(Me).Visible = False

                        If nssMain.SelectedIndex = 0 Then
                            GetFirstTabPanel(Me).Visible = True
                            GetFirstTabOptionsPanel(Me).Visible = True
                        Else
                            GetFirstTabPanel(Me).Visible = False
                            GetFirstTabOptionsPanel(Me).Visible = False
                        End If

                        If nssMain.SelectedIndex = 1 Then
                            GetCostsPanel(Me).Visible = True
                        End If

                        pnlClockNotesTo.Visible = False

                    Case 2

                        SwitchToDataTable(_staffTable)
                        pnlsportnotedesc.Visible = False
                        PopulateNoteList(True)
                        GetClockNotesToPanel(Me).Visible = True
                        GetDepartmentFilter(Me).Visible = False
                        LoadNotesDeptOrStaff()
                        GetMainSplitter(Me).Panel1Collapsed = True
                        GetMainSplitter(Me).Panel2Collapsed = False

                        If nssMain.SelectedIndex = 2 Then
                            pnlClockNotesTo.Visible = True
                        Else
                            pnlClockNotesTo.Visible = False
                        End If

                        chkReqEmpConfirm.Visible = True

                    Case 3, 4

                        SwitchToDataTable(_staffTable)
                        ' The tab index is passed as an enTabs value, so tabs 3 and 4 share this
                        ' layout and differ only in the notes that are loaded.
                        LoadSportalNotes(CType(nssMain.SelectedIndex, enTabs))
                        pnlsportnotedesc.Visible = True
                        pnlClockNotesTo.Visible = True
                        GetDepartmentFilter(Me).Visible = False
                        LoadNotesDeptOrStaff()
                        GetMainSplitter(Me).Panel1Collapsed = True
                        GetMainSplitter(Me).Panel2Collapsed = False
                        GetClockNotesToPanel(Me).Visible = True
                        ' This checkbox is hidden at the start of the method, so it stays hidden
                        ' unless the department list has at least one entry.
                        GetSendToMobilesCheckBox(Me).Visible = (_departmentList.Count > 0)

                End Select

            End If

        End Using

        ' Runs after every branch. After a refusal, SelectedIndex has already been restored, so
        ' _lastTabIndex keeps its old value.
        nlGrdStaff.AutoSizeCols()
        _lastTabIndex = nssMain.SelectedIndex

    End Sub

    Private Sub UpdateSelectedCount(sender As Object, e As EventArgs)

        ' A click in column 0 of a data row toggles that row's tick. Row 0 is the header and is
        ' skipped. The count label is refreshed after any click.
        If nlGrdStaff.Col = 0 Then
            If nlGrdStaff.Row > 0 Then
                nlGrdStaff(nlGrdStaff.Row, 0) = Not nlGrdStaff(nlGrdStaff.Row, 0)
            End If
        End If

        GetCountLabel(Me).Text = GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, CStr(GetResourceString(320574)), True).Count.ToString & StringTable.StringTable.GetMessageText(305424)

    End Sub

    Private Sub PopulateGridRows(sender As Object, e As EventArgs)

        Dim grid As NewFlexGrid = nlGrdStaff
        ' Redraw is turned off so the grid does not repaint once for each cell it sets.
        grid.Redraw = False

        For intRow As Integer = 1 To grid.Rows.Count - 1
            ' Only visible rows, the ones left after filtering, take the select-all state. Hidden
            ' rows keep their tick and still count in the label.
            If grid.Rows(intRow).Visible Then
                grid(intRow, 0) = GetSelectAllCheckBox(Me).Checked
            End If
        Next

        grid.Redraw = True
        grid = Nothing

        GetCountLabel(Me).Text = GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, CStr(GetResourceString(320574)), True).Count.ToString & GetResourceString(305424)

    End Sub

    Private Sub StatsButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Showstats()

    End Sub

    Sub Showstats()

        Dim NumStaff As Integer
        Dim strMsg As String
        Dim NumMsg As Integer
        Dim dblCost As Double

        ' The recipient count comes from the same flag used by the count label.
        NumStaff = GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, CStr(GetResourceString(320574)), True).Count
        strMsg = CStr(ShortenSmsText(_sqlUtils, MessageBodyTextBox.Text))
        NumMsg = 0
        NumMsg = _sqlUtils.CalculateSMSCountForMessage(MessageBodyTextBox.Text)
        ' Cost is recipients times SMS parts times 0.2. For example, 10 ticked staff and a message
        ' of 2 parts give 20 messages and a cost of 4.
        dblCost = (NumStaff * NumMsg) * 0.2

        ' The length shown is for the shortened text, while the part count above is worked out
        ' from the full message text.
        GetMessageLengthLabel(Me).Text = strMsg.Length.ToString & StringTable.StringTable.GetMessageText(888020)
        GetMessageCountLabel(Me).Text = (NumStaff * NumMsg).ToString
        GetTotalCostLabel(Me).Text = Format(dblCost, StringTable.StringTable.GetMessageText(245938))

    End Sub

    Private Sub AddAttachment(sender As Object, e As System.EventArgs)

        ' Multiselect lets several files be added in one go. Cancelling the dialog exits before
        ' LoadAttachments runs.
        Using fd As New OpenFileDialog
            fd.Multiselect = True

            If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            Dim files As String() = fd.FileNames
            For Each file_element As String In files
                ' Paths already in the list are skipped, so picking a file twice does not add it
                ' twice. The list is created on the first add.
                If _attachmentPaths IsNot Nothing AndAlso _attachmentPaths.Contains(file_element) Then Continue For
                If _attachmentPaths Is Nothing Then _attachmentPaths = New List(Of String)
                _attachmentPaths.Add(file_element)
            Next
        End Using

        LoadAttachments()

    End Sub

    Public Sub DelAttachment(sender As Object, e As EventArgs)
        ' The delete control's Tag holds the attachment path. A path not found in the list leaves
        ' everything unchanged.
        Dim intAttachmentIndex As Integer = _attachmentPaths.IndexOf(sender.Tag)
        If intAttachmentIndex < 0 Then Exit Sub
        ' Removing by index drops only the first matching entry. Duplicates cannot occur because
        ' AddAttachment skips paths already in the list.
        _attachmentPaths.RemoveAt(intAttachmentIndex)
        ' The attachment display is rebuilt from the list after the removal.
        LoadAttachments()
    End Sub

End Class

End Namespace
