' Builds a group option control from a NewRadioButton, which stands in for the designer's radio
' button, and a pnlNewLook panel, which is reported as the container. While the option is
' unchecked, every other enabled child is disabled on load and again on each visibility change,
' and its window handle is recorded in miDisabledControls. The mbInitialised flag is set at the
' end of the load handler, so the visibility handler does nothing until load has run. Font and
' enabled changes are passed on to the option button and panel.
Namespace WelroDex
Public Class NewGroupOption

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim oRadio As Control = Me.radMain
        Dim oNewRadio As Control = Me.nraMain
        ' The helper receives both locals, and the fields are then reassigned from them, so
        ' nraMain and radMain hold whatever references the call leaves in those variables.
        AppSettings.ControlHelpers.ReplaceControl(oRadio, oNewRadio)

        Me.nraMain = CType(oNewRadio, NewRadioButton)
        Me.radMain = CType(oRadio, System.Windows.Forms.RadioButton)

    End Sub

    Dim _HideContainer As Boolean
    Public Overrides Property HideContainer() As Boolean
        Get
            Return _HideContainer
        End Get
        Set(ByVal value As Boolean)
            _HideContainer = value
        End Set
    End Property

    Private Sub ctlLoadHandler(ByVal a As Object, ByVal b As System.EventArgs) Handles Me.Load
        Dim iCount As Integer

        miDisabledControls = New List(Of IntPtr)

        For iCount = 0 To Me.Controls.Count - 1
            'Make an exemption for the option button and its panel
            If Me.Controls.Item(iCount).Equals(Me.nraMain) Then

            ElseIf Me.Controls.Item(iCount).Equals(Me.pnlNewLook) Then

            ElseIf Me.Controls.Item(iCount).Enabled Then
                'If they are enabled and the option is not selected, disable them
                If Not Me.nraMain.Checked Then
                    ' Reading Handle creates the child's window handle if it does not exist yet.
                    miDisabledControls.Add(Me.Controls.Item(iCount).Handle)
                    Me.Controls.Item(iCount).Enabled = False
                End If
            End If
        Next

        mbInitialised = True

    End Sub

    Private Sub ctlVisibleChangedHandler(ByVal a As Object, ByVal b As System.EventArgs) Handles Me.VisibleChanged

        If mbInitialised Then

            For x As Integer = 0 To Me.Controls.Count - 1

                If Me.Controls.Item(x).Equals(Me.nraMain) Then

                ElseIf Me.Controls.Item(x).Equals(Me.pnlNewLook) Then

                ElseIf Me.Controls.Item(x).Enabled Then

                    If Not Me.nraMain.Checked Then
                        miDisabledControls.Add(Me.Controls.Item(x).Handle)
                        Me.Controls.Item(x).Enabled = False
                    End If

                End If

            Next

            Me.pnlNewLook.SendToBack()

        End If

    End Sub

    Private Sub ctlFontChangedHandler(ByVal a As Object, ByVal b As System.EventArgs) Handles Me.FontChanged
        Static mbfontchanged As Boolean = False

        ' Setting Me.Font below raises FontChanged again, and this flag makes that nested call
        ' clear itself and return instead of recursing.
        If mbfontchanged Then
            mbfontchanged = False
            Exit Sub
        End If

        mbfontchanged = True
        Dim newFont As Font = Me.Font
        AppSettings.ControlHelpers.EnsureMontserratFont(newFont)
        Me.Font = newFont
        mbfontchanged = False
        Me.nraMain.Font = Me.Font

    End Sub

    Private Sub doVisibilityChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged

        ' The disabling loops skip the option button and panel, so they follow the control's own
        ' enabled state here.
        Me.nraMain.Enabled = (CType(Me, Control)).Enabled
        Me.pnlNewLook.Enabled = CType(Me, Control).Enabled

    End Sub

    Public Overrides Function ContainerControl() As System.Windows.Forms.Control
        Return Me.pnlNewLook

    End Function

End Class
End Namespace
