' Handles the welcome control's buttons and links and lays out its template and rotating-roster
' button groups. Most click handlers raise an event for the host to act on, after a permission or
' feature check where needed. SetupTemplates and SetupRotatingRosters show, size and place preset
' buttons from the template list and from _comodFiles.SiteSettings. The resize handler re-centres
' the roster buttons. Several paths do nothing while Helpers2.SkinModule.IsSkinReady is true.
Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits UserControl

    Private Sub btnSMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' When SMS is disabled, the user is offered a Yes/No prompt that defaults to No, and the
        ' dialog is never opened.
        If Not _comodFiles.GarviDex.SMS.Enabled Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, CStr(GetResourceString(784608)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                Try
                    ' The target is built from two resource strings around the assembly name; any
                    ' failure to start it is reported with a message instead of being thrown.
                    Process.Start(CStr(GetResourceString(784908)) & My.Application.Info.AssemblyName & CStr(GetResourceString(17374)))
                Catch
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.GetMessageText(999204), MsgBoxStyle.OkOnly, Nothing)
                End Try
            End If
            Exit Sub
        End If
        Dim a As New frmSMS()
        ' The dialog is modal and owned by this control.
        a.ShowDialog(Me)
    End Sub

#Region "  Setup Template and Rotatoing Roster Buttons  "
    ''' <summary>
    ''' Reuses up to 16 preset buttons found by name prefix plus index, and gives them one common
    ''' width of at least 90 pixels.
    ''' </summary>
    Private Sub SetupTemplates(ByVal Templates As List(Of String))
        Dim On_ As Integer = 90
        Dim i As Integer
        Dim btn As Button
        For i = 1 To 16 '<- number of templates
            btn = CType(grpTemplate.Controls(StringTable.GetMessageText(1012034) & i.ToString), Button)
            ' Buttons past the template count are hidden, but they keep their old text for the
            ' colour check below.
            btn.Visible = i <= Templates.Count
            If i <= Templates.Count Then btn.Text = Templates(i - 1)

            If Not _comodFiles.FinalisedRosters Is Nothing AndAlso _comodFiles.FinalisedRosters.ContainsTemplate(btn.Text) Then
                btn.BackColor = Color.Green
                btn.ForeColor = Color.Black
            End If
            If btn.Visible Then
                ' AutoSize is turned on briefly so the button's natural width can be read, then
                ' turned off so the shared width set below holds.
                btn.AutoSize = True
                On_ = Math.Max(On_, btn.Width)
                btn.AutoSize = False
            End If
        Next

        For Each C As Object In grpTemplate.Controls
            If TypeOf C Is Button AndAlso CallByName(C, StringTable.GetMessageText(26222), CallType.Get).ToString.StartsWith(StringTable.GetMessageText(1012034)) Then
                ' Sets the same named property to On_ on every button whose name-like property
                ' starts with the template prefix.
                CallByName(C, StringTable.GetMessageText(29456), CallType.Set, On_)
            End If
        Next
        ' ADD AN EXTRA "User defined button" (template)
        i = Templates.Count
        ' Shows one extra button after the last template when a free slot remains.
        If i < 16 Then
            i += 1
            btn = CType(grpTemplate.Controls(StringTable.GetMessageText(1012034) & i.ToString), Button)
            btn.Visible = True
            btn.Text = StringTable.GetMessageText(779682)
        End If

        ' For example, 5 templates gives i = 6, so the height is 325 - 3*30 = 235 in one column;
        ' 10 templates gives i = 11, so the group uses two columns at (On_ + 10) * 2.
        If i < 9 Then '<- the minimam number of buttons visible
            grpTemplate.Width = On_ + 10
            grpTemplate.Height = 325 - (9 - i) * 30 '(start at 325, then -30 for each button less than 9)
        Else
            grpTemplate.Width = (On_ + 10) * 2
            grpTemplate.Height = 325 '(if 16 button visible, two coloumns, otherwise one column)
        End If
    End Sub

    Private Sub SetupRotatingRosters()
        Dim i As Integer

        ' Use Rotating Rosters?
        If Not _comodFiles.SiteSettings.RotatingRosters.Use Then
            grpRotate.Visible = False
            Exit Sub
        End If
        grpRotate.Visible = True

        ' Twelve preset week buttons exist, and only the first WeekCount of them are shown.
        For i = 1 To 12
            CType(grpRotate.Controls(CStr(GetResourceString(1012052)) & i.ToString), Button).Visible = i <= _comodFiles.SiteSettings.RotatingRosters.WeekCount
        Next

        If _comodFiles.SiteSettings.RotatingRosters.WeekCount < 7 Then
            grpRotate.Width = EXIT_BUTTON_WIDTH
            ' For example, WeekCount 4 gives a height of 248 - 30*2 = 188.
            grpRotate.Height = 248 - 30 * (6 - _comodFiles.SiteSettings.RotatingRosters.WeekCount)
        Else
            grpRotate.Width = 185
            grpRotate.Height = 248
        End If

        ' Keeps the group right-aligned, 5 pixels inside the control's edge.
        grpRotate.Left = Me.Width - grpRotate.Width - 5
    End Sub
#End Region

    Private Sub btnTpl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTpl_6.Click
        RaiseEvent Template_Clicked(CType(sender, Button).Text)
    End Sub

    Private Sub btnRot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRot_1.Click, btnRot_11.Click
        ' Each button's Tag must hold an integer, or CInt throws.
        RaiseEvent RotatingRoster_Clicked(CInt(CType(sender, Button).Tag))
    End Sub

    Private Sub btnSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The setup denial applies only to non-administrators.
        If IsUserPermitted(_comodFiles.Access, enumUserPerm.DENY_ROSTER_SETUP) AndAlso Not IsAdministrator(_comodFiles.Access) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, CStr(GetResourceString(211308)), MsgBoxStyle.OkOnly, Nothing)
            Return
        End If
        RaiseEvent Setup_Clicked()
        ' The control is reloaded only when no skin is active.
        If Not Helpers2.SkinModule.IsSkinReady Then Reload()
    End Sub
    Private Sub btnAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent Admin_Clicked()
    End Sub
    Private Sub btnAlerts_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Alert_Clicked()
    End Sub
    Private Sub lnkEmail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEmail.LinkClicked
        Try
            ' Failures to open the link are ignored silently.
            Process.Start(CStr(GetResourceString(41256)))
        Catch
        End Try
    End Sub

    Private Sub lnkWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            Process.Start(CStr(GetResourceString(41200)))
        Catch
        End Try
    End Sub

    Private Sub uctWelcome_DockChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub uctWelcome_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With a skin active, the background picture and all background images are cleared so the
        ' skin shows through.
        If Helpers2.SkinModule.IsSkinReady Then
            Dim pic As PictureBox = CType(GetBackgroundPicture(Me), PictureBox)
            pic.Image = Nothing
            pic.BackgroundImage = Nothing
            pic.BackColor = Color.Red
            pic.Visible = False
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.BackgroundImage = Nothing
            Me.BackgroundImage = Nothing
            Me.BackColor = Color.Transparent
        End If
    End Sub

    Private Sub uctWelcome_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveRosterButtonsAndScrollbar()
        ' Brought to front after every resize so the control stays above its siblings.
        Me.BringToFront()
    End Sub

    Private Sub MoveRosterButtonsAndScrollbar()
        If Helpers2.SkinModule.IsSkinReady Then Exit Sub

        ' For example, Width 800 gives MidWidth 400, so prefixed buttons move to Left 320 and the
        ' named control moves to 500.
        Dim MidWidth As Integer = CInt(Me.Width / 2)

        Dim In_ As Integer = CInt(MidWidth - 80.0)
        ' Every child control is checked, not only buttons.
        Dim LastBtn_ As Integer = Me.Controls.Count - 1

        Dim i As Integer
        For i = 0 To LastBtn_
            If Me.Controls(i).Name.StartsWith(CStr(GetResourceString(1012208))) Then
                Me.Controls(i).Left = In_
            ElseIf Me.Controls(i).Name = CStr(GetResourceString(1012554)) Then
                Me.Controls(i).Left = CInt(MidWidth + 80.0 + 20.0)
            End If
        Next
    End Sub

    Private Sub LoadAlerts()
        ' get alert data
        Dim alerts As List(Of modAlert.clsAlertDetail) = modAlert.Alert(True, Nothing, modEnums.enumRosterType.NORMAL_ROSTER, Nothing, Nothing, Nothing)
        ' check alerts
        If alerts.Count > 0 Then
            'show num alerts on btn
            btnAlerts.Text = CStr(GetResourceString(777944)) & alerts.Count & CStr(GetResourceString(16844))
            ' align
            btnAlerts.TextAlign = ContentAlignment.BottomCenter
            'bold text
            btnAlerts.Font = New Font(CStr(GetResourceString(213860)), 8.75!, System.Drawing.FontStyle.Bold)
            ' exclamation icon
            btnAlerts.Image = AppResources.ImageResources.ExclamationTransparentSmall
            ' image alignment
            btnAlerts.ImageAlign = ContentAlignment.TopLeft
        End If
    End Sub

    Private Sub uctWelcome_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
End Namespace
