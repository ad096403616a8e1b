' Builds one button per entry in _comodFiles.GarviDex.Areas; clicking one opens
' frmNewLookSettingsPublicHolidays modally with that button's name, then closes this form.
Namespace WelroDex
Public Class frmNewLookPubHolsArea

    Private Sub AreaButton_Click(sender As Object, e As EventArgs)

        ' The settings form is given the button's name, "Button_" plus the area index (e.g.
        ' "Button_0"), not the area text.
        Dim frmProps As New frmNewLookSettingsPublicHolidays(sender.Name)
        frmProps.ShowDialog(Me)
        frmProps.Dispose()
        Me.Close()

    End Sub

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click

        Me.Close()

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For i As Integer = 0 To _comodFiles.GarviDex.Areas.Count - 1

            Dim Button As New NewButton
            Button.Text = _comodFiles.GarviDex.Areas(i)
            Button.Name = "Button_" & i.ToString
            Button.Parent = Me
            ' Buttons step down 39 pixels each, so index 0 sits at y = 39 and index 2 at y = 117.
            Button.SetBounds(16, (39 * (i + 1)), 397, 33)
            nlpSites.Controls.Add(Button)
            AddHandler Button.Click, AddressOf Me.AreaButton_Click

        Next


    End Sub

End Class
End Namespace
