' Backs the roster e-mail form, which manages an attachment list, the sender and CC addresses,
' per-row e-mail ticks in the grid and a check for whether the roster has changed. Attachment
' paths live in the shared _attachmentPaths list; BrowseAttachments and DelAttachment edit it,
' then call LoadAttachments, which rebuilds pnlAttachments from it. LoadSettings fills the
' address, message and weekly options from the local options and sets mbInitialised last.
' RosterHasChanged rebuilds the roster for the date picked in cboRoster and compares it with the
' roster it is given.
Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region 'Fields


#Region " Attachments "

    ''' <summary>
    ''' Paths are added with an exact, case-sensitive match, so picking a file that is already
    ''' listed does nothing. The list is created on first use.
    ''' </summary>
    Private Sub BrowseAttachments(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ofd As OpenFileDialog
        ofd = New OpenFileDialog
        ofd.Multiselect = True

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fname As String()

            fname = ofd.FileNames

            For Each f As String In fname

                If _attachmentPaths Is Nothing Then
                    _attachmentPaths = New List(Of String)
                End If
                If _attachmentPaths.Contains(f) = False Then
                    _attachmentPaths.Add(f)
                End If
            Next f

            LoadAttachments()
        End If

    End Sub

    ''' <summary>
    ''' The clicked delete icon carries its file path in Tag, which finds the entry to remove. The
    ''' panel is then rebuilt from the shortened list.
    ''' </summary>
    Public Sub DelAttachment(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pInd As Integer
        pInd = _attachmentPaths.IndexOf(sender.Tag)
        If pInd >= 0 Then
            _attachmentPaths.RemoveAt(pInd)
        End If

        LoadAttachments()
    End Sub

    ''' <summary>
    ''' Rebuilds the panel from scratch each time. Paths whose file no longer exists get no row but
    ''' stay in _attachmentPaths.
    ''' </summary>
    Public Sub LoadAttachments()
        Dim i As Integer
        Dim FileName As String
        Dim docctrl As Panel
        Dim docimg As PictureBox
        Dim doclnk As LinkLabel
        Dim docname As String
        Dim nameParts() As String

        ' Disposing a control removes it from its parent's collection, so this loop ends once the
        ' panel is empty.
        Do While pnlAttachments.Controls.Count > 0
            pnlAttachments.Controls(0).Dispose()
        Loop
        pnlAttachments.BackColor = Color.White

        For i = 0 To _attachmentPaths.Count - 1

            FileName = _attachmentPaths.Item(i)

            If My.Computer.FileSystem.FileExists(FileName) Then
                docctrl = New Panel
                pnlAttachments.Controls.Add(docctrl)
                docctrl.Dock = DockStyle.Top
                docctrl.Height = 20

                docimg = New PictureBox
                AddHandler docimg.Click, AddressOf DelAttachment

                docimg.Image = My.Resources.DeleteIcon
                docimg.Tag = FileName
                ' The delete icon is a square whose side matches the 20-pixel row height.
                docimg.Size = New Drawing.Size(docctrl.Height, docctrl.Height)
                docimg.SizeMode = PictureBoxSizeMode.CenterImage
                docctrl.Controls.Add(docimg)
                docimg.Dock = DockStyle.Right

                doclnk = New LinkLabel
                doclnk.AutoSize = True
                doclnk.Dock = DockStyle.Fill

                ' The shown name is the text after the last backslash: "C:\docs\a.pdf" gives
                ' "a.pdf".
                nameParts = FileName.Split("\"c)
                docname = nameParts(nameParts.Length - 1)

                doclnk.Text = docname
                doclnk.Tag = FileName

                AddHandler doclnk.Click, AddressOf Attachment_LLClick

                docctrl.Controls.Add(doclnk)
                doclnk.SendToBack()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the file in its Tag with whatever program the system has for it.
    ''' </summary>
    Public Sub Attachment_LLClick(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Sender.Tag IsNot Nothing Then
            System.Diagnostics.Process.Start(Sender.Tag)
        End If
    End Sub

#End Region 'Attachments


#Region " Pane 1 "

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadEmailAddresses()
        SetLabel()
    End Sub

    ''' <summary>
    ''' Keeps only the first ';'-separated address in the From box and moves the rest to CC.
    ''' Example: From "a@x; b@y" with CC empty gives From "a@x" and CC "b@y". An address is skipped
    ''' if CC already contains it as a substring, ignoring case.
    ''' </summary>
    Private Sub PopulateCcList(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim rosterList() As String
        Dim ccText As String

        If txtFromEmail.Text <> "" Then
            rosterList = Replace(txtFromEmail.Text, "", "").Split(";"c)
            ccText = txtCC.Text

            If rosterList.Length > 1 Then
                For i As Integer = 1 To rosterList.Length - 1
                    If Not ccText.ToLower.Contains(rosterList(i).ToLower.Trim) Then
                        If ccText <> "" Then
                            ccText += ";"
                        End If
                        ccText &= Trim(rosterList(i))
                    End If
                Next

                If ccText <> "" Then
                    txtCC.Text = ccText
                End If
                txtFromEmail.Text = Trim(rosterList(0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the roster again for the selected start date and converts it to a clRoster. It then
    ''' serializes both rosters' rawDays to XML and treats any difference in that text or in the
    ''' start dates as a change. Returns False when there is no roster to compare.
    ''' </summary>
    Public Function RosterHasChanged(ByVal CurrentRoster As clRoster) As Boolean
        Dim ChangedRoster As clRoster
        Dim sStartDate As Date
        Dim staffNames As List(Of String)
        Dim NewNewRoster As ObsaTo.Core.Roster
        Dim NewRoster As SolriNia.Core.Roster
        Dim fortn As Boolean

        If CurrentRoster Is Nothing Then
            Return False
        End If

        ChangedRoster = New clRoster
        NewRoster = New SolriNia.Core.Roster
        NewNewRoster = New ObsaTo.Core.Roster

        staffNames = New List(Of String)

        sStartDate = CDate(cboRoster.SelectedItem)

        fortn = False
        ' In week-by-week mode on a fortnightly roster, an even list index means the start date
        ' moves back seven days. Example: index 2 on the 14th reads from the 7th, while index 1
        ' keeps its date.
        If chkWeekByWeek.Checked Then
            If _comodFiles.GarviDex.FortnightlyRoster Then
                fortn = cboRoster.SelectedIndex Mod 2 = 0
            End If
            If fortn Then
                sStartDate = sStartDate.AddDays(-7)
            End If
        End If

        _comodSerialise.ReadRoster(Nothing, sStartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, NewRoster, Nothing, Nothing, NewNewRoster, ChangedRoster, False, False, False, True, True, False)

        ChangedRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(sStartDate, NewNewRoster)

        Dim sCurrentDays As String = GenericXmlSerializer.SerializeObject(Of clRoster.clDay())(CurrentRoster.rawDays)
        Dim sChangedDays As String = GenericXmlSerializer.SerializeObject(Of clRoster.clDay())(ChangedRoster.rawDays)

        ' The start dates and the serialized day contents are both compared.
        Return (CurrentRoster.RosterStartDate <> ChangedRoster.RosterStartDate) OrElse (sCurrentDays <> sChangedDays)
    End Function

#End Region 'Pane 1


#Region " Pane 2 "

    ''' <summary>
    ''' Handles a click in the Email column of a data row; row 0 is skipped. Rows ticked in "Do"
    ''' toggle freely. Other rows can only be switched on; trying to clear one shows a message
    ''' instead.
    ''' </summary>
    Private Sub ValidateGridSelection(ByVal sender As Object, ByVal e As System.EventArgs)
        If grdMain.Cols.IndexOf("Email") >= 0 Then
            If grdMain.Col = grdMain.Cols.Item("Email").Index Then
                If grdMain.Row > 0 Then
                    If grdMain(grdMain.Row, "Do") = True Then
                        grdMain(grdMain.Row, "Email") = Not grdMain(grdMain.Row, "Email")
                    Else
                        If Not CBool(grdMain(grdMain.Row, "Email")) Then
                            grdMain(grdMain.Row, "Email") = Not grdMain(grdMain.Row, "Email")
                        Else
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub LoadSettings(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim s As String
        Dim ccList As String

        ' Skipped in the designer so that no options are read at design time.
        If DesignMode Then
            Exit Sub
        End If

        _comodSerialise.ReadLocOpts(Me, "", "")

        If _comodFiles.LocOpts.MyEmailAddress <> "" Then
            _comodFiles.LocOpts.MyEmailAddress = Replace(_comodFiles.LocOpts.MyEmailAddress, "", "")
            ' The first stored address goes to From, and the rest become CC after dropping any
            ' that equal From. Example: "a;b;a" gives From "a" and CC "b".
            txtFromEmail.Text = _comodFiles.LocOpts.MyEmailAddress.Split(";"c)(0).Trim
            s = txtFromEmail.Text.Trim
            If _comodFiles.LocOpts.MyEmailAddress.Split(";"c).Length > 1 Then
                ccList = ""

                For i As Integer = 1 To _comodFiles.LocOpts.MyEmailAddress.Split(";"c).Length - 1
                    If _comodFiles.LocOpts.MyEmailAddress.Split(";"c)(i).Trim <> s Then
                        If ccList <> "" Then
                            ccList &= ";"
                        End If
                        ccList &= _comodFiles.LocOpts.MyEmailAddress.Split(";"c)(i).Trim
                    End If
                Next

                txtCC.Text = ccList
            End If
        End If

        chkReadReceipt.Checked = _comodFiles.LocOpts.Roster.ReadReceipt
        chkMessage(False) = _comodFiles.LocOpts.Roster.UseEmailText
        txtMessage.Text = _comodFiles.LocOpts.Roster.EmailText
        ' Weekly e-mailing is on by default. The stored choice, and its checkbox, only apply when
        ' the roster is fortnightly.
        _emailWeekly = True

        If _comodFiles.GarviDex.FortnightlyRoster Then
            chkWeekByWeek.Visible = True
            chkWeekByWeek.Checked = _comodFiles.LocOpts.Roster.EmailWeekly
            _emailWeekly = _comodFiles.LocOpts.Roster.EmailWeekly
        End If

        SetLabel()

        ' Set only after every control has been filled.
        mbInitialised = True

    End Sub

End Class
End Namespace
