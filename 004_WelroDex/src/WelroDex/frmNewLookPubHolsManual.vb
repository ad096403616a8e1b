' Lets the user mark public holidays across fourteen days from a start date, pre-ticking days
' whose timesheet entry already has PHParts, and returns the ticked flags in retPubHols, clearing
' retCancelled only when Done is pressed.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmNewLookPubHolsManual

    Public retCancelled As Boolean
    Public retPubHols() As Boolean

    Public Sub New(ByVal StartDate As Date, ByVal Timesheet As Timesheet)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        retCancelled = True
        ' An upper bound of 13 gives fourteen flags, indices 0 to 13, one per checkbox.
        ReDim retPubHols(13)

        'populate checkboxes
        Dim nck As NewCheckBox
        For i As Integer = 0 To 13
            nck = Me.Controls("nckDay_" & i.ToString())
            nck.Text = Format(StartDate.AddDays(i), "dddd" & vbLf & "dd MMMM")
            nck.Checked = Timesheet.Days.Item(StartDate.AddDays(i)).PHParts.Count > 0
            ' The second week is shown only for fortnightly timesheets, but Done still reads the
            ' hidden boxes.
            nck.Visible = i < 7 OrElse _comodFiles.GarviDex.FortnightlyTimesheet
        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtCancel.Click
        Me.Close()
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtDone.Click

        For i As Integer = 0 To 13
            retPubHols(i) = CType(Me.Controls("nckDay_" & i.ToString()), NewCheckBox).Checked
        Next

        retCancelled = False
        Me.Close()
    End Sub

End Class
End Namespace
