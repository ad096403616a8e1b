' Offers a choice between two settings buttons and Cancel, reports the pick through DialogResult
' as Yes, No or Cancel, and then closes itself; both constructors attach the Load handler that
' skins the form.
Namespace WelroDex
Partial Public Class frmParallelSettingsDBSelector

    Sub New()

        MyBase.New()
        
        InitializeComponent()
        ' Load is attached by hand rather than through Handles, so each constructor must add it or
        ' the skin is never applied.
        AddHandler MyBase.Load, AddressOf Me.frmParallelSettingsDBSelector_Load

    End Sub

    Sub New(ByVal PayrollFormatName As String, ByVal ParallelPayrollFormatName As String)

        MyBase.New()
        
        InitializeComponent()

        ' The captions come from the caller and replace the designer's button labels.
        btnMYOBSettings.Text = PayrollFormatName
        btnParallelMYOBSettings.Text = ParallelPayrollFormatName
        AddHandler MyBase.Load, AddressOf Me.frmParallelSettingsDBSelector_Load

    End Sub

    ''' <summary>
    ''' Skins the dialog as the program's other forms are on load.
    ''' </summary>
    Private Sub frmParallelSettingsDBSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub SettingsDBSelector_MultiAction(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMYOBSettings.Click

        ' Yes stands for the first button, and it is set before Close so that it remains the
        ' dialog's result.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub btnParallelMYOBSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParallelMYOBSettings.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.No
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
End Namespace
