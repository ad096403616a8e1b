' Runs a caller-supplied ThreadStart routine on a background thread while showing a progress
' dialog, and closes itself once that thread finishes. Load starts the thread and a UI timer. Each
' timer tick advances the bar and polls the thread state, closing the form when the thread has
' stopped. Cancel, after confirmation, aborts the thread, clears DataResult and records Cancel.
' FormClosed copies the stored FormResult into DialogResult, so FormResult must be set before the
' form closes.
Namespace WelroDex
Public Class ProgressDlg
    Dim WithEvents MyThread As Threading.Thread
    Dim m_strContent As String
    Public DataResult As Object
    Dim ProcAddOfRoutine As Threading.ThreadStart
    Dim FormResult As DialogResult

    Public Event SetData(ByVal sender As Object, ByVal e As EventArgs)
    Dim _internet As Boolean

    ''' <summary>
    ''' An empty title keeps the designer text. Cancelbut decides whether the user is offered a
    ''' cancel button at all.
    ''' </summary>
    Sub New(ByVal ReportTitle As String, ByRef AddOfRoutine As Threading.ThreadStart, Optional ByVal Cancelbut As Boolean = True)
        InitializeComponent()
        If ReportTitle <> "" Then
            Me.Text = ReportTitle
            Me.lblReportDesc.Text = ReportTitle
        End If
        ProcAddOfRoutine = AddOfRoutine
        Me.butCancel.Visible = Cancelbut

        Me._internet = True
        If Me._internet = False Then
            Throw New Exception("No Internet Connection!")
        End If

        AppSettings.ControlHelpers.ReplaceTitleBar(Me)
        ' Enlarges the form by ten percent each way after the title bar is replaced; e.g. 300 by
        ' 120 becomes 330 by 132.
        Size = New System.Drawing.Size(Me.Width * 1.1, Me.Height * 1.1)

        Me.lblReportDesc.Visible = False
    End Sub

    Private Sub ProgressDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tmrUI.Enabled = True
        Me.Cursor = Cursors.WaitCursor
        Dim proc = Me.ProcAddOfRoutine
        If proc IsNot Nothing Then
            ' The lock is taken on the delegate and the field is rechecked inside it. FormResult
            ' becomes OK only if Start returns; any exception from creating or starting the thread
            ' is swallowed.
            SyncLock (proc)
                If Me.ProcAddOfRoutine IsNot Nothing Then
                    Try
                        Me.MyThread = New Threading.Thread(Me.ProcAddOfRoutine)
                        Me.MyThread.Name = "LISTPROGWIT"
                        Me.MyThread.Start()
                        Me.FormResult = Windows.Forms.DialogResult.OK
                    Catch
                    End Try
                End If
            End SyncLock
        End If
    End Sub

    Public Sub ImDone()
    End Sub

    Public Sub KillThread()
        If Not IsNothing(Me.MyThread) = True Then
            ' Fills the bar, then aborts the thread and pumps messages until it is no longer alive
            ' so the UI stays responsive. FormResult becomes Cancel even when no thread is held.
            Me.Pbar.Value = Me.Pbar.Maximum
            Application.DoEvents()
            Me.Cursor = Cursors.Default
            Me.tmrUI.Enabled = False
            Me.MyThread.Abort()
            Do While Me.MyThread.IsAlive = True
                Application.DoEvents()
            Loop
            Me.MyThread = Nothing ''Release it
        End If
        Me.FormResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub ErrHandler(ByVal sender As System.Object, ByVal e As Object)
    End Sub

    Private Sub tmrUI_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUI.Tick
        ' Maximum and Value both grow by one per tick, so the bar creeps forward without reaching
        ' the end, e.g. 0 of 100, then 1 of 101, then 2 of 102. Completion comes only from the
        ' thread state.
        Me.Pbar.Maximum = Me.Pbar.Maximum + 1
        Me.Pbar.Value = Me.Pbar.Value + 1

        If Me.MyThread Is Nothing Then
            Me.Pbar.Style = ProgressBarStyle.Marquee
        Else
            ' A thread that has run to the end closes the form here, and FormResult keeps the OK
            ' set in Load.
            If Not Me.MyThread.IsAlive And Me.MyThread.ThreadState = System.Threading.ThreadState.Stopped Then
                ''Thread has completed it AddofRoutine, so shut down
                Me.tmrUI.Enabled = False
                Me.MyThread = Nothing
                Me.Pbar.Value = Me.Pbar.Maximum
                Me.Cursor = Cursors.Default
                Close()
            End If
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.tmrUI.Enabled = False
        Me.Cursor = Cursors.Default
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure to cancel ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text & "?") = DialogResult.Yes Then
            Me.butCancel.Enabled = False
            Me.butCancel.Text = "Wait..."
            Application.DoEvents()
            Me.DataResult = Nothing ''anything --> a valid value --> the operation is complete & successful.
            ''nothing --> the operation should be abort (App exits)
            Me.MyThread.Abort()
            ' Waits, pumping messages, until the aborted thread reports Aborted or Stopped before
            ' KillThread does the rest.
            Do While Not (Me.MyThread.ThreadState = Threading.ThreadState.Aborted) And Not (Me.MyThread.ThreadState = Threading.ThreadState.Stopped)
                Application.DoEvents()
            Loop
            KillThread()
            Me.FormResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Else
            ' Declining restores the wait cursor and resumes polling, since the timer was stopped
            ' before asking.
            Me.Cursor = Cursors.WaitCursor
            Me.tmrUI.Enabled = True
        End If
    End Sub

    Private Sub ProgressDlg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A thread still held at close, e.g. when closed from the title bar, is aborted and waited
        ' for before the field is cleared.
        If Me.MyThread IsNot Nothing Then
            Me.MyThread.Abort()
            Do While Me.MyThread.IsAlive
                Application.DoEvents()
            Loop
        End If
        Me.MyThread = Nothing
    End Sub

    Private Sub ProgressDlg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.DialogResult = Me.FormResult
    End Sub
End Class
End Namespace
