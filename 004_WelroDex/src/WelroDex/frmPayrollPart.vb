' Lets the user pick which days of a pay period to process, using dated checkboxes for the final
' week and, when fortnightly timesheets are on, the week before it. The date-taking constructor
' sets the checkbox captions. OK copies the ticks into retDaysToProcess and clears retCancelled.
' Callers read these public fields after the form closes.
Namespace WelroDex
Public Class frmPayrollPart
    ''' <summary>
    ''' Holds 14 flags (indices 0 to 13). chk_1_N fills index N and chk_2_N fills index 7+N, so
    ''' index 0 is six days before the end date and index 7 is thirteen days before it.
    ''' </summary>
    Public retDaysToProcess(13) As Boolean
    Public retCancelled As Boolean = True
    Public mPayPeriodEndDate As Date

    ''' <summary>
    ''' This constructor does not call Initialise, so the checkbox captions keep their designer
    ''' text.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal PayPeriodEndDate As Date)
        ' This call is required by the designer.
        InitializeComponent()
        ' The date must be stored before Initialise runs, because every caption is counted back
        ' from it.
        Me.mPayPeriodEndDate = PayPeriodEndDate
        Initialise()
    End Sub

    Public Sub Initialise()
        Dim c As Integer
        Dim thisCtl, thisIm As Control
        Dim n, nIm, newText As String

        For c = 0 To Me.Controls.Count - 1
            thisCtl = CType(Me.Controls.Item(c), Control)
            If TypeOf thisCtl Is CheckBox Then
                If thisCtl.Name.StartsWith("chk_1_") Then
                    n = thisCtl.Name.Split("_")(2)
                    ' The name suffix counts forward from six days before the end date. For
                    ' example, chk_1_0 shows the end date minus 6 and chk_1_6 shows the end date
                    ' itself.
                    thisCtl.Text = Microsoft.VisualBasic.Format(mPayPeriodEndDate.AddDays(-6 + CDbl(n)), "dd/MM/yyyy")
                End If
            End If

            If _comodFiles.GarviDex.FortnightlyTimesheet = True Then
                thisIm = CType(Me.Controls.Item(c), Control)
                If TypeOf thisIm Is CheckBox Then
                    If thisCtl.Name.StartsWith("chk_2_") Then
                        nIm = thisIm.Name.Split("_")(2)
                        ' This covers the earlier week. chk_2_0 shows the end date minus 13 and
                        ' chk_2_6 shows the end date minus 7.
                        newText = Microsoft.VisualBasic.Format(mPayPeriodEndDate.AddDays(-13 + CDbl(nIm)), "dd/MM/yyyy") & "          Resubmit"
                        thisIm.Text = newText
                        ' While a capture is in progress, only NewCheckBox instances are made
                        ' visible. Otherwise every chk_2_ box is shown.
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            If TypeOf thisIm Is NewCheckBox Then
                                thisIm.Visible = True
                            End If
                        Else
                            thisIm.Visible = True
                        End If
                    End If
                End If
            End If

        Next c

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim thisCtl As Control
        Dim score As Boolean, bLast, n, e1 As Integer
        Dim ctlText, dayText As String
        bLast = Me.Controls.Count - 1

        '   the third segment

        For n = 0 To bLast
            thisCtl = CType(Me.Controls.Item(n), Control)
            If TypeOf thisCtl Is CheckBox Then
                If thisCtl.Name.StartsWith("chk_1_") Then
                    dayText = thisCtl.Name.Split("_")(2)
                    ' The suffix must be an integer from 0 to 13, or CInt or the array index
                    ' throws.
                    Me.retDaysToProcess(CInt(dayText)) = CType(thisCtl, CheckBox).Checked
                End If
            End If

            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                If TypeOf thisCtl Is CheckBox Then
                    If thisCtl.Name.StartsWith("chk_2_") Then
                        ctlText = thisCtl.Name.Split("_")(2)
                        Me.retDaysToProcess(CInt(7 + CDbl(ctlText))) = CType(thisCtl, CheckBox).Checked
                    End If
                End If
            End If
        Next n

        ' If no flag is set, the form stays open and retCancelled stays True. Closing any other
        ' way also leaves it True.
        score = False
        For e1 = 0 To 13
            If Me.retDaysToProcess(e1) Then
                score = True
            End If
        Next e1

        If score = False Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No days selected!", MsgBoxStyle.OkOnly, Nothing)
        Else
            Me.retCancelled = False
            Me.Close()
        End If

    End Sub

    Private Sub frmFortnightlyTimeSheet_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            ' Skinning is skipped in the designer, so only the running form is resized and styled.
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If
    End Sub

    Private Sub btnTickAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTickAll.Click
        Dim ctl As Control
        Dim n, m As Integer

        m = Me.Controls.Count - 1
        For n = 0 To m
            ctl = CType(Me.Controls.Item(n), Control)
            If TypeOf ctl Is CheckBox Then
                ' This ticks every checkbox on the form, including chk_2_ boxes that may be
                ' hidden. OK reads those only in fortnightly mode.
                CType(ctl, CheckBox).Checked = True
            End If
        Next n

    End Sub

    Private Sub btnUntickAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUntickAll.Click
        Dim ctl As Control
        Dim n As Integer

        For n = 0 To Me.Controls.Count - 1
            ctl = CType(Me.Controls.Item(n), Control)
            If TypeOf ctl Is CheckBox Then
                CType(ctl, CheckBox).Checked = False
            End If
        Next n
    End Sub
End Class
End Namespace
