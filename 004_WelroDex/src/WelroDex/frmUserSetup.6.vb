' Handlers for the user setup form. One skins the form, caps its height at the screen's working
' area, then fills the publishing-option drop-down; the choices depend on whether the session
' user's site uses the portal. Others enable shift consolidation for one include choice only, and
' edit footer texts through a notes dialog.
Namespace WelroDex
Partial Public Class frmUserSetup
    Inherits System.Windows.Forms.Form

#Region " Events "

    Private Sub CenterFormOnWorkingArea(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim formBelow As Form
        Dim workArea As Rectangle
        Dim areaHeight As Integer
        formBelow = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(formBelow, True)
        workArea = Screen.FromControl(Me).WorkingArea
        areaHeight = workArea.Height
        ' Height only shrinks: with a 900-pixel working area, a 1000-pixel form becomes 900, while
        ' a 700-pixel form stays 700.
        If areaHeight < Me.Height Then Me.Height = areaHeight

        LoadDropDowns()
    End Sub

    Public Sub LoadDropDowns()
        Dim dd As ComboBox
        If Not modSportal.SiteUsingPortal(Cloud.Session.modSession.Username) Then
            uctRosterchangeemail.Text = StringTable.StringTable.GetMessageText(813776)
        End If
        ' Clearing first lets this public method run again without duplicating items.
        cmbPublishingOption.Items.Clear()
        dd = cmbPublishingOption
        If Not modSportal.SiteUsingPortal(Cloud.Session.modSession.Username) Then
            ' Non-portal sites get two options; portal sites get three.
            dd.Items.AddRange(New Object() {LoadResource(813830), StringTable.StringTable.GetMessageText(813754)})
        Else
            dd.Items.AddRange(New Object() {LoadResource(813856), LoadResource(813736), LoadResource(813724)})
        End If
        dd = Nothing
    End Sub

    Private Sub RefreshIncludeOptions(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cbCompactRosterIncludes.SelectedItem = LoadResource(808828) Then
            chkConsolidateShifts.Enabled = True
        Else
            chkConsolidateShifts.Enabled = False
            ' Unchecking as well keeps a disabled box from staying checked.
            chkConsolidateShifts.Checked = False
        End If
    End Sub

    Private Sub EditBottomText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmUserSetupNotes(txtTextAtBottom.Text)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            ' Text changes only on OK, so cancelling keeps the old text.
            txtTextAtBottom.Text = frm.retText
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        frm.Dispose()
    End Sub

    Private Sub EditCustomHeaderText(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmUserSetupNotes(txtRosterByEmployeeFooter.Text)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            txtRosterByEmployeeFooter.Text = frm.retText
        End If
        frm.Dispose()
    End Sub

#End Region

End Class
End Namespace
