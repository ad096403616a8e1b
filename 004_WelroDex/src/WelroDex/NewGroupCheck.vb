' Builds a check-box-headed group whose child controls are disabled on Load while ncbMain is
' unchecked, recording their handles in miDisabledControls and then setting mbInitialised. The
' VisibleChanged handler acts only after that flag is set, setting child Enabled from chkMain and
' sending pnlNewLook to the back. The constructor swaps chkMain for ncbMain, and ContainerControl
' exposes pnlNewLook as the content area.
Namespace WelroDex
Partial Public Class NewGroupCheck
    Public Overrides Property HideContainer As Boolean
    Public Overrides ReadOnly Property IsNewLook As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub EnableNewLook(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Created here, so the VisibleChanged handler must not touch the list before Load has run.
        miDisabledControls = New List(Of IntPtr)
        For i As Integer = 0 To Me.Controls.Count - 1
            If Me.Controls(i).Equals(Me.ncbMain) Then
                Continue For
            ElseIf Me.Controls(i).Equals(Me.pnlNewLook) Then
                Continue For
            End If
            If Not Me.Controls(i).Enabled Then Continue For
            ' When ncbMain is checked, every child is skipped, so nothing is disabled or recorded.
            If Me.ncbMain.Checked Then Continue For
            miDisabledControls.Add(Me.Controls(i).Handle)
            Me.Controls(i).Enabled = False
        Next
        mbInitialised = True
    End Sub
    Private Sub DisableNewLook(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' Guards against VisibleChanged firing before Load has created miDisabledControls.
        If Not mbInitialised Then Exit Sub
        For i As Integer = 0 To Me.Controls.Count - 1
            If Me.Controls(i).Equals(Me.ncbMain) Then Continue For
            If Me.Controls(i).Equals(Me.pnlNewLook) Then Continue For
            If Not Me.Controls(i).Enabled Then Continue For
            If Me.ncbMain.Checked Then Continue For
            miDisabledControls.Add(Me.Controls(i).Handle)
            Me.Controls(i).Enabled = Me.chkMain.Checked
        Next
        Me.pnlNewLook.SendToBack()
    End Sub

    Private Sub NewGroupCheck_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FontChanged
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        ' The static flag persists across calls, so setting Me.Font below re-raises FontChanged,
        ' and the nested call sees True and exits instead of recursing.
        Static mbRunning As Boolean = False
        If mbRunning Then
            mbRunning = False
            Exit Sub
        End If
        mbRunning = True
        Dim f As System.Drawing.Font = Me.Font
        AppSettings.ControlHelpers.EnsureMontserratFont(f)
        Me.Font = f
        mbRunning = False
        ' Copied after the flag is cleared, so ncbMain takes the adjusted font.
        Me.ncbMain.Font = Me.Font
    End Sub
    Private Sub NewGroupCheck_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged
        Me.ncbMain.Enabled = Me.Enabled
        Me.pnlNewLook.Enabled = Me.Enabled
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim original As Control = Me.chkMain
        Dim replacement As Control = Me.ncbMain
        ' Both fields are read back from the locals after the helper call, so they hold whatever
        ' references the locals end up with.
        AppSettings.ControlHelpers.ReplaceControl(original, replacement)
        Me.ncbMain = CType(replacement, NewCheckBox)
        Me.chkMain = CType(original, CheckBox)
        ' The fixed Segoe UI font is applied only inside the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Me.Font = New System.Drawing.Font("Segoe UI", 8.25F)
        End If
    End Sub

    Public Overrides Function ContainerControl() As System.Windows.Forms.Control
        Return Me.pnlNewLook
    End Function
End Class
End Namespace
