' Pairs a checkbox (chkMain) with a group container (grpMain) and ties the enabled state of the
' other child controls to the tick. While unticked, each enabled child is disabled and its handle
' is recorded in miDisabledControls. Ticking re-enables only those recorded children. Load,
' VisibleChanged and ControlAdded apply the same rule to existing and newly added children, once
' Load has set mbInitialised. The Checked setter can change the tick without raising the public
' CheckedChanged event.
Imports System.ComponentModel

Namespace WelroDex

<DefaultEvent("CheckedChanged")> _
<Designer(GetType(Global.SnapLineDesign.SnapLineDesigner))> _
Public Class uctGroupCheck

    Protected mbHideContainer As Boolean
    ''' <summary>
    ''' Set only for the length of the Checked setter, so chkMain_CheckedChanged still toggles the
    ''' children but skips raising the public event.
    ''' </summary>
    Protected mbIgnoreEvents As Boolean
    ''' <summary>
    ''' Set at the end of Load; VisibleChanged and ControlAdded do nothing until then. When Load
    ''' exits early under IsNewLook, it stays False.
    ''' </summary>
    Protected mbInitialised As Boolean
    ''' <summary>
    ''' Only controls whose handles are listed here are re-enabled on ticking, so a child that was
    ''' already disabled stays disabled.
    ''' </summary>
    Protected miDisabledControls As New List(Of IntPtr)

    Public Event CheckedChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' The base returns False; an override returning True makes Load, VisibleChanged and Resize
    ''' return early unless the parent form is a report generator.
    ''' </summary>
    Public Overridable ReadOnly Property IsNewLook As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Function ContainerControl() As Control
        Return grpMain
    End Function

    ''' <summary>
    ''' True when the parent form's type name contains "GENERATE" in any case, e.g. a type named
    ''' ReportGenerator.
    ''' </summary>
    Private IsReportGenForm As Boolean

    Private Sub uctGroupCheck_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim miChildCtrl As Integer
        Dim miLastControl As Integer

        ' Only do this for actual runtime
        If Not Global.ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Try
                ' ParentForm can be Nothing; the swallowed exception then leaves IsReportGenForm
                ' False.
                If Me.ParentForm.GetType.Name.ToUpper.Contains("GENERATE") Then
                    IsReportGenForm = True
                End If
            Catch ex As Exception
            End Try
        End If

        If Me.IsNewLook Then
            If Not IsReportGenForm Then Exit Sub
        End If

        miDisabledControls = New List(Of IntPtr)
        miLastControl = Me.Controls.Count - 1

        ' Only children that are enabled while the box is unticked are disabled and recorded;
        ' chkMain itself is skipped.
        For miChildCtrl = 0 To miLastControl
            If Me.Controls(miChildCtrl).Equals(chkMain) Then
            Else
                If Me.Controls.Item(miChildCtrl).Enabled Then
                    'MUST NOT use the name property as more than one control could have the same name, e.g.textboxes & labels & cbo 
                    '10/11/2008 - Change Key from Name to Handle
                    If Not chkMain.Checked Then
                        miDisabledControls.Add(Me.Controls(miChildCtrl).Handle)
                        Me.Controls(miChildCtrl).Enabled = False
                    End If
                End If
            End If
        Next

        mbInitialised = True
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Browsable(True)> _
    Public Overrides Property Text As String
        Get
            Return chkMain.Text
        End Get
        Set(value As String)
            chkMain.Text = value
        End Set
    End Property

    Public Overridable Property HideContainer As Boolean
        Get
            Return mbHideContainer
        End Get
        Set(ByVal value As Boolean)
            mbHideContainer = value
            ' Hides grpMain when HideContainer is True.
            grpMain.Visible = Not Me.HideContainer
        End Set
    End Property

    ''' <summary>
    ''' The box's tick, as Checked(DoNotFireEvent): box(False) reads or sets it.
    ''' </summary>
    Default Public Property Item(ByVal DoNotFireEvent As Boolean) As Boolean
        Get
            Return Checked(DoNotFireEvent)
        End Get
        Set(value As Boolean)
            Checked(DoNotFireEvent) = value
        End Set
    End Property

    ''' <summary>
    ''' DoNotFireEvent affects only the setter. It is cleared right after the assignment, and
    ''' assigning the current value changes nothing.
    ''' </summary>
    Public Property Checked(Optional DoNotFireEvent As Boolean = False) As Boolean
        Get
            Return chkMain.Checked
        End Get
        Set(ByVal value As Boolean)
            mbIgnoreEvents = DoNotFireEvent
            chkMain.Checked = value
            mbIgnoreEvents = False
        End Set
    End Property

    Private Sub uctGroupCheck_VisibleChanged(sender As Object, e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim miChildCtrl As Integer
        Dim miLastControl As Integer

        If Me.IsNewLook Then
            If Not IsReportGenForm Then Exit Sub
        End If

        If Not mbInitialised Then Exit Sub

        ' Adds to the list kept since Load rather than starting a new one.
        miLastControl = Me.Controls.Count - 1

        For miChildCtrl = 0 To miLastControl
            If Me.Controls(miChildCtrl).Equals(chkMain) Then
                'do nothing
            Else
                If Me.Controls(miChildCtrl).Enabled Then
                    If Not chkMain.Checked Then
                        miDisabledControls.Add(Me.Controls(miChildCtrl).Handle)
                        Me.Controls(miChildCtrl).Enabled = chkMain.Checked
                    End If
                End If
            End If
        Next

        ' Sending the checkbox and then the container to the back leaves the container last and
        ' the checkbox just above it, so the other children draw over both.
        chkMain.SendToBack()
        ContainerControl.SendToBack()
    End Sub

    Private Sub uctGroupCheck_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        If Not mbInitialised Then Exit Sub

        ' The first true case wins, so chkMain is excluded before its Enabled state is looked at.
        Select Case True
            Case e.Control.Equals(chkMain)
                'nothing
            Case e.Control.Enabled
                If chkMain.Checked Then
                    'nothing
                Else
                    '10/11/2008 - Change Key from Name to Handle
                    miDisabledControls.Add(e.Control.Handle)
                    e.Control.Enabled = False
                End If
        End Select

        chkMain.SendToBack()
        ContainerControl.SendToBack()
    End Sub

    Private Sub uctGroupCheck_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        If Me.IsNewLook Then
            If Not IsReportGenForm Then Exit Sub
        End If

        ' One pixel shorter than the control.
        grpMain.Size = New System.Drawing.Size(Me.Width, Me.Height - 1)

        chkMain.SendToBack()
        grpMain.SendToBack()
    End Sub

    Private Sub chkMain_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkMain.CheckedChanged
        Dim mvCtrl As Control

        ' Unticking starts a fresh list, so only children disabled by this pass are recorded.
        If Not chkMain.Checked Then
            miDisabledControls = New List(Of IntPtr)
        End If

        For Each mvCtrl In Me.Controls
            If mvCtrl.Equals(chkMain) Then
                'do nothing
            ElseIf Not IsReportGenForm AndAlso IsNewLook AndAlso mvCtrl.Equals(ContainerControl) Then
                'do nothing
            ElseIf chkMain.Checked Then
                ' Re-enables just the recorded handles; the list is kept until the next untick.
                If miDisabledControls.Contains(mvCtrl.Handle) Then
                    mvCtrl.Enabled = True
                End If
            ElseIf mvCtrl.Enabled Then
                'MUST NOT use the name property as more than one control could have the same name, e.g.textboxes & labels & cbo 
                '10/11/2008  Change Key from Name to Handle
                mvCtrl.Enabled = False

                miDisabledControls.Add(mvCtrl.Handle)
            End If
        Next

        ' The children are toggled either way; only the public event is suppressed.
        If mbIgnoreEvents Then Exit Sub

        RaiseEvent CheckedChanged(Me, New EventArgs)
    End Sub

End Class
End Namespace
