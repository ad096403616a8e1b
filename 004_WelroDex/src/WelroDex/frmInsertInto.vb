Imports System.Windows.Forms
Namespace WelroDex
Public Class frmInsertInto
    Inherits System.Windows.Forms.Form

    Public Class clRoleInfo
        Public ForeColour As Drawing.Color
        Public BackColour As Drawing.Color
        Public Name As String
    End Class
    ''' <summary>
    ''' Starting time of the newly created shift
    ''' </summary>
    Public RetStartTime As clTime
    ''' <summary>
    ''' Length of the newly created shift in Minutes
    ''' </summary>
    Public RetMinutes As Integer
    ''' <summary>
    ''' Name of role shift has been assigned to
    ''' </summary>
    Public RetRoleName As String = ""

    ''' <summary>
    ''' True if operation cancelled, ignore other properties if this is so.
    ''' </summary>
    Public RetCancelled As Boolean = True
    Private CurrentSpan As clPeriod
    Private MinSplitLength As Integer


    Public Sub New(ByVal RoleInfo As List(Of clRoleInfo), ByVal CurrentSpan As clPeriod, ByVal LastInsertIntoShiftMinutes As Integer, ByVal MinSplitLength As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CurrentSpan = New clPeriod(CurrentSpan)
        Me.MinSplitLength = MinSplitLength
        ' 0 means no earlier choice, so the first item, 60, is used.
        If LastInsertIntoShiftMinutes = 0 Then
            cboMinutes.SelectedIndex = 0
        Else
            Try
                cboMinutes.Text = LastInsertIntoShiftMinutes.ToString
            Catch
                cboMinutes.SelectedIndex = 0
            End Try
        End If
        Me.pnlscrolling.Controls.Clear()
        Me.pnlscrolling.AutoScroll = True
        Me.pnlscrolling.Width = Me.Width
        Me.pnlscrolling.Anchor = AnchorStyles.Top Or AnchorStyles.Left

        Dim i As Integer = 0
        For i = 0 To RoleInfo.Count - 1
            Dim btnNew As New System.Windows.Forms.Button
            btnNew.Parent = Me.pnlscrolling
            btnNew.TabIndex = i + 3
            btnNew.Location = New Point(4, 0 + i * 29)
            btnNew.ForeColor = RoleInfo.Item(i).ForeColour
            btnNew.BackColor = RoleInfo.Item(i).BackColour
            btnNew.Text = RoleInfo.Item(i).Name
            btnNew.Size = New Size(154, 23)
            AddHandler btnNew.Click, AddressOf NewRoleButtonClicked
        Next
        ' After the loop i equals RoleInfo.Count (0 when empty), so this leaves one spare 29-pixel
        ' row, capped at 600, and AutoScroll covers the rest.
        Me.pnlscrolling.Height = Math.Min((i + 1) * 29, 600)


        ' The panel height varies with the role count, so Cancel is moved to sit below it.
        Me.btnCancel.Location = New Point(6, Me.pnlscrolling.Top + Me.pnlscrolling.Height + 5)
        Me.btnCancel.TabIndex = RoleInfo.Count + 3
        Dim LengthNew As Integer = CInt(Me.cboMinutes.Text)

        '-- set the default start time
        Me.dtpStart.Value = (Me.CurrentSpan.StartTime + CInt((Me.CurrentSpan.Minutes - CInt(Me.cboMinutes.Text)) / 2)).ToDate(Now, False)
    End Sub

    ''' <summary>
    ''' Clicked on create new shift button
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub NewRoleButtonClicked(ByVal a As Object, ByVal b As System.EventArgs)
        '-- get start time required
        Me.RetStartTime = New clTime(Me.dtpStart.Value.Hour, Me.dtpStart.Value.Minute)

        '-- if the original shift runs overnight, move an early start time into the next day
        If Me.CurrentSpan.EndTime.MinutesSinceMidnight > 1440 Then
            ' Picker times are 0 to 1439 minutes. For an overnight shift, say 22:00 to 06:00 with
            ' an end of 1800, a pick of 02:00 (120) is before 360 and becomes 1560, the next day.
            If Me.RetStartTime < Me.CurrentSpan.EndTime - 1440 Then
                Me.RetStartTime += 1440
            End If
        End If

        '-- save the minutes chosen
        Me.RetMinutes = CInt(Me.cboMinutes.Text)

        If CheckIfInsertionSuccessful() Then
            '-- return cancelled=false, rolename=button text, and close
            Me.RetRoleName = CStr(a.text)
            Me.RetCancelled = False
            ' On a failed check the dialog stays open for another try.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' RetCancelled keeps its default True, so callers see a cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles btnCancel.Click
        '-- this is so easy
        Me.Close()
    End Sub

    Private Sub btnUnpaidBreak_Click(ByVal a As System.Object, ByVal e As System.EventArgs) Handles btnUnpaidBreak.Click
        Me.RetStartTime = New clTime(dtpStart.Value.Hour, Me.dtpStart.Value.Minute)

        '-- if the original shift runs overnight, move an early start time into the next day
        If Me.CurrentSpan.EndTime.MinutesSinceMidnight > 1440 Then
            ' Same next-day shift as for role buttons, so both kinds of insertion are checked
            ' alike.
            If Me.RetStartTime < Me.CurrentSpan.EndTime - 1440 Then
                Me.RetStartTime += 1440
            End If
        End If

        Me.RetMinutes = CInt(Me.cboMinutes.Text)

        ' An unpaid break leaves RetRoleName empty.
        If Me.CheckIfInsertionSuccessful Then
            '-- return cancelled=false
            Me.RetCancelled = False
            Me.Close()
        End If
    End Sub

    Private Sub cboMinutes_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles cboMinutes.SelectedIndexChanged
        Dim LengthNew As Integer = CInt(Me.cboMinutes.Text)
        ' Centres the insertion in the span: 480 minutes with 60 chosen starts 210 after the
        ' start. CInt rounds halves to even.
        Me.dtpStart.Value = (Me.CurrentSpan.StartTime + CInt((Me.CurrentSpan.Minutes - CInt(Me.cboMinutes.Text)) / 2)).ToDate(Now, False)
    End Sub

    Private Function CheckIfInsertionSuccessful() As Boolean
        ' Order matters: starting exactly at the shift start needs no leading part. Ending exactly
        ' at the shift end is refused. Otherwise both leftover parts must be at least
        ' MinSplitLength. With 09:00 to 17:00 and 60, a start of 09:30 fails.
        If Me.RetStartTime = CurrentSpan.StartTime AndAlso Not (Me.RetStartTime + Me.RetMinutes > Me.CurrentSpan.EndTime - Me.MinSplitLength) Then
            '-- inserting at the very start, ending at least MinSplitLength before the original shift ends
            Return True
        ElseIf Me.RetStartTime + Me.RetMinutes = Me.CurrentSpan.EndTime Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Can not insert into to the first item in the Roster.", MsgBoxStyle.OkOnly, Nothing)
            Return False
        ElseIf Me.RetStartTime < Me.CurrentSpan.StartTime + Me.MinSplitLength Then
            '-- start time is too early
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "With this starting time and length, shift will be to short to be inserted to the original shift.", MsgBoxStyle.OkOnly, Nothing)
            Return False
        ElseIf Me.RetStartTime + Me.RetMinutes > Me.CurrentSpan.EndTime - Me.MinSplitLength Then
            '-- end time is too late
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "With this starting time and length, shift will be to short to be inserted to the original shift.", MsgBoxStyle.OkOnly, Nothing)
            Return False
        Else
            Return True
        End If
    End Function


    Private Sub frmInsertInto_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
