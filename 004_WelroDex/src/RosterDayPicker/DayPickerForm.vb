' Shows a dialog for choosing a roster day to copy from, and passes that choice to a caller that
' implements IDayCopyTarget. The constructor labels fourteen radio buttons, radDay_0 to radDay_13,
' as two weeks of weekday names. It hides the base day, and hides the second week unless the
' roster is fortnightly. On OK, the first checked button gives the day index. When staff are
' shown, the user must confirm first. The form then calls ExtCopyDay once and closes.
Imports WelroDex

Namespace RosterDayPicker
Friend Class DayPickerForm

    ''' <summary>
    ''' Callback contract: ExtCopyDay receives the picked index (0–13) and the staff checkbox state.
    ''' </summary>
    Public Interface IDayCopyTarget
        Sub ExtCopyDay(ByVal wkSrc As Integer, ByVal Staff As Boolean)
    End Interface

    Dim sBaseDate As String
    Dim iBaseDay As Short

    ''' <summary>
    ''' Block names are read only when bShowStaff is set; an empty list triggers the wipe warning
    ''' instead of a list of blocks.
    ''' </summary>
    Dim lstBlocks As List(Of String)
    Dim ctlTarget As IDayCopyTarget
    Private bShowStaff As Boolean = False
    Sub New(ByVal ctl As IDayCopyTarget, ByVal BaseDay As Integer, ByVal Blocks As List(Of String), ByVal showstaff As Boolean)
        MyBase.New()
        InitializeComponent()
        bShowStaff = showstaff
        chkStaff.Text = "Staff name                  Role"
        ctlTarget = ctl
        ' For example, BaseDay 9 formats RosterDate plus nine days and appends " Next Week"
        ' because 9 is above 6.
        sBaseDate = Format(App.RosterHelpers.RosterDate.AddDays(BaseDay), "dd-MMM-yyyy") & IIf(BaseDay > 6, " Next Week", "")
        lstBlocks = Blocks
        Text = "Copy Week starting: " & sBaseDate & " to:"
        Dim sDayName As String
        ' Index k maps to the control named radDay_k, and k Mod 7 gives the weekday; for example,
        ' k = 10 gives weekday 3 plus " Next Week".
        For k As Integer = 0 To 13 Step 1
            sDayName = _comodMain.GetWeekdayNameFromIndex(k Mod 7, GarviDex.StartingWeekDayIndex, False) & IIf(k > 6, " Next Week", "")
            Dim rCTL As RadioButton = Controls("radDay_" & k)
            rCTL.Text = sDayName
            ' Hiding the base day stops it being offered as its own source.
            If k = BaseDay Then
                rCTL.Visible = False
            End If

            If GarviDex.FortnightlyRoster = False AndAlso k > 6 Then
                rCTL.Visible = False
            End If
        Next
        iBaseDay = BaseDay

    End Sub
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
    Private Sub DayPickerForm_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case Keys.F1
                eventArgs.Handled = True
                StartVideoAssist()
        End Select
    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim sSelectedDay As String = ""
        Dim iSelectedDay As Integer = -1
        ' The first checked button wins, so later ones are ignored.
        For k As Integer = 0 To 13 Step 1
            Dim rCTL As RadioButton = Controls("radDay_" & k)

            If rCTL.Checked Then
                sSelectedDay = rCTL.Text
                iSelectedDay = k
                Exit For
            End If
        Next


        ' An empty label here means no button was checked.
        If sSelectedDay = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Select the day that you wish to copy from.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Confirmation is only asked when staff are shown; otherwise the copy runs at once.
        If bShowStaff Then
            If lstBlocks.Count = 0 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sure you want to copy " & sSelectedDay & " from the Week starting: " & sBaseDate & " to the Week starting: " & sBaseDate & "?" & vbCrLf & vbCrLf & _
                                        "This will wipe out ALL content on that day." & vbCrLf & vbCrLf & _
                                        "This action CANNOT be undone.", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, Nothing) = DialogResult.Cancel Then
                    Exit Sub
                End If
            Else
                Dim sText As String = ""

                Dim iEnd As Integer = lstBlocks.Count - 1

                ' Joins the blocks with commas, so A, B and C become "A, B, C".
                For k As Integer = 0 To iEnd Step 1
                    If sText <> "" Then
                        sText = sText & ", "
                    End If
                    sText = sText & lstBlocks(k)
                Next

                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sure you want to copy " & sSelectedDay & " from the Week starting: " & sBaseDate & " to the Week starting: " & sBaseDate & "?" & vbCrLf & vbCrLf & _
                                        "This will copy: " & sText & vbCrLf & vbCrLf & _
                                        "This action CANNOT be undone.", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, Nothing) = DialogResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If

        ' The staff checkbox state is converted and passed with the index; the form then closes
        ' whatever the target does.
        ctlTarget.ExtCopyDay(iSelectedDay, CUInt(chkStaff.CheckState))

        Close()

    End Sub
    Private Sub DayPickerForm_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load

    End Sub
    Private Sub DayPickerForm_Shown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Shown
        Dim f As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(f, True)
    End Sub
End Class
End Namespace
