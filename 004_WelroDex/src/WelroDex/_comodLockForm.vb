' Runs a caller-supplied routine on a background delegate thread while the UI thread keeps pumping
' messages, locks the owning form for the run and restores it afterwards. DoProcess serializes
' form-bound runs on a shared lock and hands off to DoProcessLocked. That method calls LockForm,
' polls for completion or cancellation, and retries after a sign-in dialog or when the user asks
' to after an error. It then unhooks the cancel handler, zeroes the progress bar and calls
' ForceReEnableControls. The worker reports progress through UpdatePercentage, which marshals to
' the UI thread. LockedForms and CancelProcess are module-wide state shared by every run, and
' locked forms are matched by window handle.
Imports WelroDex.MessageBox.modMessageBox

Namespace WelroDex
Public Module _comodLockForm
    ''' <summary>
    ''' One FormState per locked form, found again by window handle; entries leave the list only
    ''' through ForceReEnableControls.
    ''' </summary>
    Private LockedForms As New List(Of FormState)
    ''' <summary>
    ''' Polled by the wait loop in DoProcessLocked; each run resets it to False before starting.
    ''' </summary>
    Private CancelProcess As Boolean = False
    ''' <summary>
    ''' Instance used only as the SyncLock target in DoProcess; SyncLock is reentrant on the same
    ''' thread, so a nested DoProcess reached through Application.DoEvents does not block on it.
    ''' </summary>
    Private NoSleep As New InitGuard

    ''' <summary>
    ''' Same signature as SetProgressBarThreadSafe so that method can re-invoke itself on the form's
    ''' UI thread.
    ''' </summary>
    Public Delegate Sub SetProgressBarCallback(ByVal Form As Form, ByVal Value As Integer)
    ''' <summary>
    ''' Work routine started with BeginInvoke, so it runs off the UI thread; it receives
    ''' UpdatePercentage as its progress callback plus the caller's Parameters, and its return value
    ''' becomes DoProcess's result.
    ''' </summary>
    Public Delegate Function delRoutineToCall(UpdatePercentage As delUpdatePercentage, Parameters As Object) As Object
    Public Delegate Sub delUpdatePercentage(Form As Form, Percentage As Integer)

    ''' <summary>
    ''' Only runs with a form take the shared lock, so form-bound runs on different threads never
    ''' overlap, while form-less runs are not serialized. Cancelled becomes True only when
    ''' CancelProcess is found set during the wait.
    ''' </summary>
    Public Function DoProcess(ByVal Form As Form, _
                              ByVal FunctionToCall As delRoutineToCall, _
                              ByVal Parameters As Object, _
                              ByVal NameOfProgressBarControl As String, _
                              ByVal NameOfCancelButtonControl As String, _
                              ByRef Cancelled As Boolean, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                              Optional ByVal SuppressAllErrorMessages As Boolean = False) As Object
        If Not Form Is Nothing Then
            SyncLock NoSleep
                Return DoProcessLocked(Form, _
                                       FunctionToCall, _
                                       Parameters, _
                                       NameOfProgressBarControl, _
                                       NameOfCancelButtonControl, _
                                       Cancelled, _
                                       ReEnableControlsOnSuccess, _
                                       SuppressAllErrorMessages)
            End SyncLock
        Else
            Return DoProcessLocked(Form, _
                                   FunctionToCall, _
                                   Parameters, _
                                   NameOfProgressBarControl, _
                                   NameOfCancelButtonControl, _
                                   Cancelled, _
                                   ReEnableControlsOnSuccess, _
                                   SuppressAllErrorMessages)
        End If
    End Function

    ''' <summary>
    ''' Result stays Nothing unless EndInvoke returned; a retry jumps back to the label and re-runs
    ''' the whole call with the same Parameters, while LockForm runs only once, before the label.
    ''' </summary>
    Private Function DoProcessLocked(ByVal Form As Form, _
                                     ByVal FunctionToCall As delRoutineToCall, _
                                     ByVal Parameters As Object, _
                                     ByVal NameOfProgressBarControl As String, _
                                     ByVal NameOfCancelButtonControl As String, _
                                     ByRef Cancelled As Boolean, _
                                     Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                     Optional ByVal SuppressAllErrorMessages As Boolean = False) As Object
        Dim result As Object = Nothing
        Dim IAR As System.IAsyncResult
        Dim Successful As Boolean
        Dim RetryProcess As Boolean

        ' Both flags are reset before locking so a previous run's cancellation cannot end this one
        ' immediately.
        Cancelled = False
        CancelProcess = False

        If Form IsNot Nothing Then
            ' While the overlay is shown the form is not locked, and the cleanup at the end is
            ' skipped under the same test.
            If Not AppSettings.ControlHelpers.IsOverlayShown() Then
                LockForm(Form, NameOfProgressBarControl, NameOfCancelButtonControl)
            End If
        End If
        Successful = False
        Dim TimeOutMessages As List(Of String) = StringTable.StringTable.GetMessageText(254064).Split("~"c).ToList()

StartProcess:
        Try
            ' The delegate runs on a thread-pool thread; no callback is passed, so completion is
            ' detected only by polling IsCompleted below.
            IAR = FunctionToCall.BeginInvoke(AddressOf UpdatePercentage, Parameters, Nothing, Nothing)
            Do Until IAR.IsCompleted
                ' DoEvents keeps the locked form repainting and lets the cancel button's Click run
                ' while the worker is busy; it can also dispatch other UI events, including a
                ' nested DoProcess.
                Application.DoEvents()
                If CancelProcess Then
                    Cancelled = True
                    ' Leaving through Exit Try skips EndInvoke, so result keeps its value from
                    ' before this attempt and control goes straight to the cleanup after End Try.
                    Exit Try
                End If
            Loop
            ' EndInvoke rethrows any exception the routine raised, which the handlers below turn
            ' into retry prompts.
            result = FunctionToCall.EndInvoke(IAR)
            Successful = True
            RetryProcess = False

            ' A result type with a public instance field named by the string table overrides
            ' Successful with that field's value; results without the field count as successful. A
            ' Nothing result makes GetType throw, which the general handler below catches.
            If result.GetType().GetField(StringTable.StringTable.GetMessageText(254300), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public) IsNot Nothing Then
                Successful = CBool(CallByName(result, StringTable.StringTable.GetMessageText(254300), CallType.Get))
                If Not Successful Then
                    If result.GetType().GetField(StringTable.StringTable.GetMessageText(5122), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public) IsNot Nothing Then
                        ' When a second named field equals the string-table value, the sign-in
                        ' dialog opens modally with the stored credentials; only a dialog that was
                        ' not cancelled triggers another attempt, otherwise Successful stays False
                        ' and this result is returned.
                        If CallByName(result, StringTable.StringTable.GetMessageText(5122), CallType.Get) = StringTable.StringTable.GetMessageText(254316) Then
                            Dim frmMFA As New frmNewLookMFA(_comodFiles.Access.UserName, _comodFiles.Access.Password, False)
                            frmMFA.ShowDialog(Form)
                            If Not frmMFA.retCancelled Then
                                RetryProcess = True
                            End If
                        End If
                    End If
                End If
            End If

            If RetryProcess Then
                ' Restarts from the label without locking the form again.
                GoTo StartProcess
            End If
        Catch ex As Net.WebException
            ' With SuppressAllErrorMessages set, every exception falls through silently to the
            ' cleanup and the run returns whatever result holds.
            Select Case ex.Status
                ' Name-resolution failures get extra text appended to the prompt; every other web
                ' status shows the exception message alone.
                Case Net.WebExceptionStatus.NameResolutionFailure
                    If Not SuppressAllErrorMessages Then
                        If PromptForRetry(Form, ex.Message & StringTable.StringTable.GetMessageText(254404)) Then
                            GoTo StartProcess
                        End If
                    End If

                Case Else
                    If Not SuppressAllErrorMessages Then
                        If PromptForRetry(Form, ex.Message) Then
                            GoTo StartProcess
                        End If
                    End If

            End Select
        Catch ex As Exception
            If Not SuppressAllErrorMessages Then
                ' Non-web exceptions show the full ToString, including the stack trace.
                If PromptForRetry(Form, ex.ToString) Then
                    GoTo StartProcess
                End If
            End If
        End Try

        ' Cleanup runs once, after all retries; removing the cancel handler lets the next LockForm
        ' of this form hook it again without doubling it.
        If Form IsNot Nothing Then
            If Not AppSettings.ControlHelpers.IsOverlayShown() Then
                RemoveCancelHandler(Form, NameOfCancelButtonControl)
                SetProgressBarThreadSafe(Form, 0)
                ' A failed run always restores controls, a successful one only when the caller did
                ' not ask to keep them locked. ForceReEnableControls gets no form here, so it
                ' restores every locked form, not only this one.
                If ReEnableControlsOnSuccess OrElse Not Successful Then
                    ForceReEnableControls()
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True when the user picks Retry; otherwise a yes/no follow-up is asked, where Yes
    ''' ends the application through End and No shows the retry prompt again, so it never returns
    ''' False.
    ''' </summary>
    Public Function PromptForRetry(ByVal Form As Form, ByVal Message As String) As Boolean
        ' A missing or disposed form goes through the compatibility helper instead of the module's
        ' Show; the follow-up here uses the Information icon where the other branch uses
        ' Exclamation.
        If Form Is Nothing OrElse Form.IsDisposed Then
            Do
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, StringTable.StringTable.GetMessageText(254532)) = DialogResult.Retry Then
                    Return True
                End If
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(254578), MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, My.Application.Info.AssemblyName) = DialogResult.Yes Then
                    End
                End If
            Loop
        Else
            Do
                If Show(Form, Message, StringTable.StringTable.GetMessageText(254532), MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Retry Then
                    Return True
                End If
                If Show(Form, StringTable.StringTable.GetMessageText(254578), My.Application.Info.AssemblyName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    End
                End If
            Loop
        End If
    End Function

#Region "Progress Bar Callbacks"
    ''' <summary>
    ''' Runs on the worker thread when the routine reports progress. LastPercentage is a Static
    ''' local shared by all forms and runs, so a repeated value is dropped before any cross-thread
    ''' call.
    ''' </summary>
    Public Sub UpdatePercentage(ByVal Form As Form, ByVal Percentage As Integer)
        Static LastPercentage As Integer = -1
        ' Values above 100 are clamped: 130 becomes 100, and a following 100 is then skipped as a
        ' duplicate. Negative values pass through unchanged.
        If Percentage > 100 Then Percentage = 100
        If Percentage = LastPercentage Then Exit Sub
        SetProgressBarThreadSafe(Form, Percentage)
        LastPercentage = Percentage
    End Sub
#End Region

#Region "Private Routines"
    Private Sub SetProgressBarThreadSafe(ByVal Form As Form,
                                         ByVal Value As Integer)
        'InvokeRequired required compares the thread ID of the 
        'calling thread to the thread ID of the creating thread. 
        'If these threads are different, it returns true. 
        If Form Is Nothing Then
            Exit Sub
        End If

        ' Invoke is synchronous, so the worker waits until the UI thread, looping in DoEvents,
        ' applies the value through this same method.
        If Form.InvokeRequired Then
            Dim d As New SetProgressBarCallback(AddressOf SetProgressBarThreadSafe)
            Form.Invoke(d, New Object() {Form, Value})
        Else
            UpdateLockContols(Form, Value)
        End If
    End Sub

    ''' <summary>
    ''' Finds the form in LockedForms by handle; a form that was never locked, such as one run while
    ''' the overlay is shown, gets no progress update.
    ''' </summary>
    Private Sub UpdateLockContols(Form As Form, Percentage As Integer)
        If Form Is Nothing Then
            Exit Sub
        End If
        If Form.IsDisposed Then
            Exit Sub
        End If

        Dim index As Integer = -1
        For n = 0 To LockedForms.Count - 1
            If LockedForms(n).Handle = Form.Handle Then
                index = n
                Exit For
            End If
        Next

        If index = -1 Then
            Exit Sub
        End If

        With LockedForms(index)
            If Not .ProgressBarName = "" Then
                For i = 0 To .Controls.Count - 1
                    If .Controls(i).ControlName = .ProgressBarName Then
                        ' Controls are driven through late-bound names from the string table, so
                        ' only entries named like the progress bar whose type has the required
                        ' method are updated.
                        If .Controls(i).Control.GetType().GetMethod(StringTable.StringTable.GetMessageText(254756)) IsNot Nothing Then
                            ' Zero is written once; any other value is written three times, for 40
                            ' that is 40, 39, then 40, so the final value equals Percentage. For
                            ' zero the middle write would be -1.
                            If Percentage = 0 Then
                                CallByName(.Controls(i).Control, StringTable.StringTable.GetMessageText(32212), CallType.Let, 0)
                            Else
                                CallByName(.Controls(i).Control, StringTable.StringTable.GetMessageText(32212), CallType.Let, Percentage)
                                CallByName(.Controls(i).Control, StringTable.StringTable.GetMessageText(32212), CallType.Let, Percentage - 1)
                                CallByName(.Controls(i).Control, StringTable.StringTable.GetMessageText(32212), CallType.Let, Percentage)
                            End If
                        End If
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Depth-first walk that appends the component before its descendants, so every parent entry
    ''' precedes its children in lockFormControls; counter grows with depth but is only passed
    ''' along.
    ''' </summary>
    Private Sub AddControls(ByVal lockContainer As ComponentModel.IComponent,
                            ByVal counter As Integer,
                            ByRef lockFormControls As List(Of ControlEntry))
        AddControl(lockContainer, counter, lockFormControls)

        Dim container As Control = TryCast(lockContainer, Control)
        If container Is Nothing Then
            Exit Sub
        End If

        For Each child As Control In container.Controls
            AddControls(child, counter + 1, lockFormControls)
        Next

        ' ToolStrip items are not Controls and are missed by the Controls walk, so they are added
        ' one level down with AddControl; nested drop-down items are not walked.
        If TypeOf (container) Is ToolStrip Then
            For Each item As ToolStripItem In DirectCast(container, ToolStrip).Items
                AddControl(item, counter + 1, lockFormControls)
            Next
        ElseIf TypeOf (container) Is MenuStrip Then
            For Each item As ToolStripItem In DirectCast(container, MenuStrip).Items
                AddControl(item, counter + 1, lockFormControls)
            Next
        ElseIf TypeOf (container) Is StatusStrip Then
            For Each item As ToolStripItem In DirectCast(container, StatusStrip).Items
                AddControl(item, counter + 1, lockFormControls)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one ControlEntry whose Tag holds the parent's name, which LockForm follows to climb
    ''' from the cancel button to the form.
    ''' </summary>
    Private Sub AddControl(ByVal lockContainer As ComponentModel.IComponent,
                           ByVal counter As Integer,
                           ByRef lockFormControls As List(Of ControlEntry))
        Dim ControlName As String = ""
        Dim ParentName As String = ""
        Dim control As Object = lockContainer

        Try
            ' Components without the named property, or whose getter throws, keep an empty name.
            ControlName = CStr(CallByName(control, StringTable.StringTable.GetMessageText(29224), CallType.Get))
        Catch
        End Try

        If control IsNot Nothing Then
            ' The parent's name is read from a late-bound property only when both the component's
            ' type and the parent's type expose the methods named in the string table.
            If control.GetType().GetMethod(StringTable.StringTable.GetMessageText(254778)) IsNot Nothing Then
                If CallByName(control, StringTable.StringTable.GetMessageText(29424), CallType.Get) IsNot Nothing Then
                    If CallByName(control, StringTable.StringTable.GetMessageText(29424), CallType.Get).GetType().GetMethod(StringTable.StringTable.GetMessageText(254802)) IsNot Nothing Then
                        ParentName = CStr(CallByName(CallByName(control, StringTable.StringTable.GetMessageText(29424), CallType.Get), StringTable.StringTable.GetMessageText(29224), CallType.Get))
                    End If
                End If
            End If
        End If

        ' Falls back to a second late-bound owner property; a failure there leaves ParentName
        ' empty.
        If ParentName = "" Then
            Try
                ParentName = CStr(CallByName(CallByName(lockContainer, StringTable.StringTable.GetMessageText(254822), CallType.Get), StringTable.StringTable.GetMessageText(29224), CallType.Get))
            Catch ex As Exception
            End Try
        End If

        lockFormControls.Add(New ControlEntry(control, ControlName, ParentName))
    End Sub
#End Region

    ''' <summary>
    ''' Lock state is keyed by window handle, so a form whose handle is recreated is treated as a
    ''' new form.
    ''' </summary>
    Private Sub LockForm(ByVal Form As Form, ByVal NameOfProgressBarControl As String, ByVal NameOfCancelButtonControl As String)
        If Form Is Nothing Then
            Exit Sub
        End If
        If Form.IsDisposed Then
            Exit Sub
        End If
        If AppSettings.ControlHelpers.IsOverlayShown() Then
            Exit Sub
        End If

        ' a form is only locked once
        For i = 0 To LockedForms.Count - 1
            If LockedForms(i).Handle = Form.Handle Then
                ' The cancel handler is hooked again for this run, since each run unhooks it at the end.
                If Not NameOfCancelButtonControl = "" Then
                    With LockedForms(i)
                        For n = 0 To .Controls.Count - 1
                            If .Controls(n).ControlName = NameOfCancelButtonControl Then
                                .Controls(n).Control.GetType().GetEvent(StringTable.StringTable.GetMessageText(254854)).AddEventHandler(.Controls(n).Control, New EventHandler(AddressOf CancelButton_Click))
                            End If
                        Next
                    End With
                End If
                Exit Sub
            End If
        Next

        ' The handle captured now is what UpdateLockContols, RemoveCancelHandler and this method
        ' compare on later runs.
        Dim curr As New FormState(Form.Handle, Form, NameOfProgressBarControl, NameOfCancelButtonControl)
        Dim ParentName As String = NameOfCancelButtonControl

        ' The whole control tree is enumerated while layout is suspended.
        Form.SuspendLayout()
        AddControls(Form, 0, curr.Controls)
        Form.ResumeLayout()

        ' walk up from the cancel button to the form, collecting its containers
        Do Until ParentName = Form.Name
            ' Each pass replaces ParentName with the matched entry's Tag; since parents precede
            ' children in the list, one container is usually climbed per pass. Example: btnCancel
            ' inside pnlBottom on frmMain gives ControlNames pnlBottom, then frmMain, and the loop
            ' ends.
            If Not NameOfCancelButtonControl = "" Then
                For i = 0 To curr.Controls.Count - 1
                    If curr.Controls(i).ControlName = ParentName Then
                        ParentName = curr.Controls(i).Tag
                        curr.ControlNames.Add(ParentName)
                    End If
                Next
            End If

            ' An empty cancel button name, or one that matches no entry, leaves ControlNames empty
            ' after the first pass.
            If curr.ControlNames.Count = 0 Then
                ' no cancel button, so the whole form is disabled
                curr.Form.Enabled = False
                ' The wait cursor is not set while a capture is running.
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    curr.Form.UseWaitCursor = True
                End If
                curr.Form.ResumeLayout()
                LockedForms.Add(curr)
                Exit Sub
            End If
        Loop

        ' now disable anything we would like off
        For i = 0 To curr.Controls.Count - 1
            ' The cancel button is forced on and hooked, and the containers on its parent chain
            ' are left untouched so it stays clickable.
            If curr.Controls(i).ControlName = NameOfCancelButtonControl Then
                CallByName(curr.Controls(i).Control, StringTable.StringTable.GetMessageText(254836), CallType.Let, True)
                curr.Controls(i).Control.GetType().GetEvent(StringTable.StringTable.GetMessageText(254854)).AddEventHandler(curr.Controls(i).Control, New EventHandler(AddressOf CancelButton_Click))
            ElseIf Not curr.ControlNames.Contains(curr.Controls(i).ControlName) Then
                Try
                    ' Only controls that were on are switched off and flagged, so
                    ' ForceReEnableControls never turns on something that was already off before
                    ' the run; components without the property are skipped by the empty Catch.
                    If CBool(CallByName(curr.Controls(i).Control, StringTable.StringTable.GetMessageText(254836), CallType.Get)) Then
                        CallByName(curr.Controls(i).Control, StringTable.StringTable.GetMessageText(254836), CallType.Let, False)
                        curr.Controls(i).ReEnableNeeded = True
                    End If
                Catch
                End Try
            End If
        Next

        LockedForms.Add(curr)
    End Sub

    ''' <summary>
    ''' Uses the same guards as LockForm, so handlers are only removed from forms that could have
    ''' been locked.
    ''' </summary>
    Private Sub RemoveCancelHandler(ByVal Form As Form, ByVal NameOfCancelButtonControl As String)
        If Form Is Nothing Then
            Exit Sub
        End If
        If Form.IsDisposed Then
            Exit Sub
        End If
        If AppSettings.ControlHelpers.IsOverlayShown() Then
            Exit Sub
        End If

        Dim index As Integer = -1

        ' run through the list, looking for the form..
        For i = 0 To LockedForms.Count - 1
            If LockedForms(i).Handle = Form.Handle Then
                index = i
                Exit For
            End If
        Next

        If index = -1 Then
            Exit Sub
        End If

        With LockedForms(index)
            For columnLocation = 0 To .Controls.Count - 1
                If .Controls(columnLocation).ControlName = NameOfCancelButtonControl Then
                    ' A new delegate for the same method and target compares equal, so
                    ' RemoveEventHandler detaches the handler LockForm added.
                    .Controls(columnLocation).Control.GetType().GetEvent(StringTable.StringTable.GetMessageText(254854)).RemoveEventHandler(.Controls(columnLocation).Control, New EventHandler(AddressOf CancelButton_Click))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Climbs from the clicked component through one of two late-bound parent properties,
    ''' preferring the first when the type has it, until a Form is reached. Answering Yes ends the
    ''' application through End; No leaves the run going.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim parent As Object

        If sender.GetType().GetMethod(StringTable.StringTable.GetMessageText(254868), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public) IsNot Nothing Then
            parent = CallByName(sender, StringTable.StringTable.GetMessageText(254868), CallType.Get)
        Else
            parent = CallByName(sender, StringTable.StringTable.GetMessageText(29424), CallType.Get)
        End If

        Do Until TypeOf (parent) Is Form
            If parent.GetType().GetMethod(StringTable.StringTable.GetMessageText(254868), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public) IsNot Nothing Then
                parent = CallByName(parent, StringTable.StringTable.GetMessageText(254868), CallType.Get)
            Else
                parent = CallByName(parent, StringTable.StringTable.GetMessageText(29424), CallType.Get)
            End If
        Loop

        If TypeOf (parent) Is Form Then
            If Show(DirectCast(parent, IWin32Window),
                    StringTable.StringTable.GetMessageText(254904),
                    My.Application.Info.AssemblyName,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question,
                    MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                End
                CancelProcess = True
            End If
        Else
            If Show(Nothing,
                    StringTable.StringTable.GetMessageText(254904),
                    My.Application.Info.AssemblyName,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question,
                    MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                End
                CancelProcess = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores locked forms and drops their entries; an entry is removed only when its final
    ''' enable step did not throw, so a failed restore can be tried again later. Any other exception
    ''' is swallowed by the outer Catch.
    ''' </summary>
    Public Sub ForceReEnableControls(Optional ByVal ForThisForm As Form = Nothing)
        If AppSettings.ControlHelpers.IsOverlayShown() Then
            Exit Sub
        End If

        Try
            Dim SomethingNotEnabled As Boolean = True

            ' The entry is matched by form reference rather than handle; if none matches,
            ' execution falls through and every locked form is restored.
            If ForThisForm IsNot Nothing Then
                Dim Form As Object = Nothing
                Dim i As Integer = LockedForms.Count - 1
                For current = 0 To LockedForms.Count - 1
                    If LockedForms(current).Form IsNot ForThisForm Then
                        Continue For
                    End If
                    Form = LockedForms(current)
                    i = current
                    Exit For
                Next

                If Form IsNot Nothing Then
                    ' The found entry is held as Object, so its control list, each control and
                    ' their members are reached by late binding through string-table names. Per
                    ' item, one property is cleared, a name match switches the control off and
                    ' skips it, and a set flag switches it on and is cleared.
                    For current_index As Integer = 0 To CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get), StringTable.StringTable.GetMessageText(29330), CallType.Get) - 1
                        Try
                            CallByName(CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(254996), CallType.Get), StringTable.StringTable.GetMessageText(255018), CallType.Let, False)
                        Catch
                        End Try

                        If CallByName(Form, StringTable.StringTable.GetMessageText(255048), CallType.Get) <> "" Then
                            If CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(29224), CallType.Get) = CallByName(Form, StringTable.StringTable.GetMessageText(255100), CallType.Get) Then
                                CallByName(CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(254996), CallType.Get), StringTable.StringTable.GetMessageText(254836), CallType.Let, False)
                                Continue For
                            End If
                        End If

                        If CBool(CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(255154), CallType.Get)) Then
                            CallByName(CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(254996), CallType.Get), StringTable.StringTable.GetMessageText(254836), CallType.Let, True)
                            CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(254972), CallType.Get, current_index), StringTable.StringTable.GetMessageText(255154), CallType.Let, False)
                        End If
                    Next

                    ' When the named list on the entry is empty, the stored form is switched back
                    ' on; a failure there keeps the entry in LockedForms.
                    If CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(255174), CallType.Get), StringTable.StringTable.GetMessageText(29330), CallType.Get) = 0 Then
                        CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(255192), CallType.Get), StringTable.StringTable.GetMessageText(255018), CallType.Let, False)
                        Try
                            CallByName(CallByName(Form, StringTable.StringTable.GetMessageText(255192), CallType.Get), StringTable.StringTable.GetMessageText(254836), CallType.Let, True)
                        Catch
                            SomethingNotEnabled = False
                        End Try
                    End If

                    If SomethingNotEnabled Then
                        LockedForms.RemoveAt(i)
                    End If
                    ' Only the matching form is handled; other locked forms stay as they are.
                    Exit Sub
                End If
            End If

            ' Walks backwards so RemoveAt does not shift entries not yet visited.
            For current As Integer = LockedForms.Count - 1 To 0 Step -1
                SomethingNotEnabled = True
                With LockedForms(current)
                    For current_index = 0 To .Controls.Count - 1
                        Try
                            ' Failures are ignored for components that lack this property.
                            CallByName(.Controls(current_index).Control, StringTable.StringTable.GetMessageText(255018), CallType.Let, False)
                        Catch
                        End Try

                        ' When the run had a progress bar, the cancel button is switched off and
                        ' left unflagged, since LockForm turned it on rather than off.
                        If Not .ProgressBarName = "" Then
                            If .Controls(current_index).ControlName = .CancelButtonName Then
                                CallByName(.Controls(current_index).Control, StringTable.StringTable.GetMessageText(254836), CallType.Let, False)
                                Continue For
                            End If
                        End If

                        ' Only controls LockForm switched off are switched back on, and clearing
                        ' the flag makes a repeated call leave them alone.
                        If .Controls(current_index).ReEnableNeeded Then
                            CallByName(.Controls(current_index).Control, StringTable.StringTable.GetMessageText(254836), CallType.Let, True)
                            .Controls(current_index).ReEnableNeeded = False
                        End If
                    Next

                    ' An empty ControlNames marks a whole-form lock, undone by clearing the wait
                    ' cursor and enabling the form.
                    If .ControlNames.Count = 0 Then
                        .Form.UseWaitCursor = False
                        Try
                            .Form.Enabled = True
                        Catch
                            SomethingNotEnabled = False
                        End Try
                    End If
                End With

                If SomethingNotEnabled Then
                    LockedForms.RemoveAt(current)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Empty type whose single instance serves only as a lock target.
    ''' </summary>
    Private Class InitGuard
    End Class

    ''' <summary>
    ''' Per-form lock record: the handle used for lookup, the form, the names passed to LockForm,
    ''' every collected component, and ControlNames, the cancel button's container chain left
    ''' enabled; an empty chain means the whole form was disabled.
    ''' </summary>
    Private Class FormState
        Public Handle As IntPtr
        Public Form As Form
        Public ProgressBarName As String
        Public CancelButtonName As String
        Public Controls As New List(Of ControlEntry)
        Public ControlNames As New List(Of String)

        Public Sub New(ByVal Handle As IntPtr, ByRef Form As Form, ByVal ProgressBarName As String, ByVal CancelButtonName As String)
            Me.Handle = Handle
            Me.Form = Form
            Me.ProgressBarName = ProgressBarName
            Me.CancelButtonName = CancelButtonName
        End Sub
    End Class

    ''' <summary>
    ''' One collected component; Tag holds its parent's name from AddControl, and ReEnableNeeded is
    ''' set only when LockForm switched it off.
    ''' </summary>
    Private Class ControlEntry
        Public Control As Object
        Public ControlName As String
        Public Tag As String
        Public ReEnableNeeded As Boolean

        Public Sub New(ByVal Control As Object, ByVal ControlName As String, ByVal Tag As String)
            Me.Control = Control
            Me.ControlName = ControlName
            Me.Tag = Tag
        End Sub

        ''' <summary>
        ''' Returns the collected name, which is empty for components that had none.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ControlName
        End Function
    End Class
End Module
End Namespace
