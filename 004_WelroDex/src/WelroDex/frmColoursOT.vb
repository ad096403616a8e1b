' Lets the user choose which overtime groupings get a colour, and which colour, for the pay group
' in effect now. The constructor collects the distinct OT column titles from that pay group's
' groups and builds one check box with a colour button for each. It pre-checks the boxes whose
' titles already have a colour. Ticking, unticking and picking a colour edit retOTColours
' directly. After the form closes, the caller reads retOTColours, and retCancelled tells it
' whether OK was pressed.
Imports WelroDex.clColours
Imports WelroDex.clGroups

Namespace WelroDex
Public Class frmColoursOT
    Public retOTColours As List(Of clOTColour) = New List(Of clOTColour)
    ''' <summary>
    ''' Stays True on Cancel or when the window is closed; only btnOk_Click clears it.
    ''' </summary>
    Public retCancelled As Boolean = True
    Public Sub New(ByVal OTColours As List(Of clOTColour))
        MyBase.New()

        Me.InitializeComponent()

        retOTColours = _comodMain.Clone(Of List(Of clOTColour))(OTColours)

        Dim lTitleStrs As List(Of String) = New List(Of String)
        Dim lGroup As clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now())

        For l1 = 0 To lGroup.Groups.Count - 1
            Dim lGrp As clGroups.clGroup = lGroup.Groups(l1)
            Dim lOTTitles As List(Of String) = lGrp.GetAllOTColNames()
            For l2 = 0 To lOTTitles.Count - 1
                ' Titles are deduplicated across all groups and kept in first-seen order, which
                ' fixes each box's row.
                If Not lTitleStrs.Contains(lOTTitles(l2)) Then lTitleStrs.Add(lOTTitles(l2))
            Next

        Next

        For l = 0 To lTitleStrs.Count - 1
            Dim lck As New uctGroupCheck()
            lck.Name = "lck" & lTitleStrs(l)
            AddHandler lck.CheckedChanged, AddressOf lck_CheckedChanged
            _Panel1.Controls.Add(lck)
            ' Rows are 70 pixels apart, so each 62-pixel box leaves an 8-pixel gap.
            lck.SetBounds(12, 13 + 70 * l, 225, 62)
            lck.Text = "OT Grouping " & lTitleStrs(l)
            Dim txt As New Label
            lck.Controls.Add(txt)
            txt.SetBounds(29, 28, 0, 0, BoundsSpecified.Location)
            txt.Text = "Colour :"
            txt.AutoSize = True

            Dim btn As New Button
            btn.Name = "btn" & lTitleStrs(l)
            ' The default grey grows more opaque down the list: row 0 gives 0 (replaced by 50),
            ' row 1 gives 127.5 (rounded to 128), row 2 gives 170.
            Dim clr As Integer = 255 - (255 / (l + 1))
            btn.BackColor = GetRealColor(If(clr = 0, 50, clr))
            AddHandler btn.Click, AddressOf btn_Click
            lck.Controls.Add(btn)
            btn.SetBounds(75, 23, 128, 23)
            For l2 = 0 To OTColours.Count - 1
                If OTColours(l2).OTCol = lTitleStrs(l) Then
                    btn.BackColor = Color.FromArgb(OTColours(l2).Colour)
                    ' If this raises CheckedChanged, the handler finds the matching entry and
                    ' writes back the same colour.
                    lck.Checked = True
                End If
            Next

        Next

    End Sub

    Private Function GetRealColor(ByVal alpha As Integer) As Color
        Return Color.FromArgb(alpha, 128, 128, 128)
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        retCancelled = False
        Me.Close()
    End Sub


    Private Sub lck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Strips the three-letter "lck" prefix given at creation to recover the title.
        Dim lOTTitle As String = sender.Name.Substring(3)
        If sender.Checked Then
            For l = 0 To retOTColours.Count - 1
                If retOTColours(l).OTCol = lOTTitle Then
                    retOTColours(l).Colour = sender.Controls("btn" & lOTTitle).BackColor.ToArgb
                    Exit Sub
                End If
            Next
            Dim otColours2 As New clOTColour
            otColours2.OTCol = lOTTitle
            otColours2.Colour = sender.Controls("btn" & lOTTitle).BackColor.ToArgb
            retOTColours.Add(otColours2)
        Else
            ' Walks backwards so RemoveAt does not skip entries, and removes every entry with this
            ' title.
            For l = retOTColours.Count - 1 To 0 Step -1
                If retOTColours(l).OTCol = lOTTitle Then
                    retOTColours.RemoveAt(l)
                End If
            Next
        End If

    End Sub

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lOTTitle As String = sender.Name.Substring(3)
        ' The colour is stored even when the grouping's box is unticked, which adds that grouping
        ' to the result.
        If cdlMain.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            sender.BackColor = cdlMain.Color
            For l = 0 To retOTColours.Count - 1
                If retOTColours(l).OTCol = lOTTitle Then
                    retOTColours(l).Colour = sender.BackColor.ToArgb
                    Exit Sub
                End If
            Next
            Dim otColours2 As New clOTColour
            otColours2.OTCol = lOTTitle
            otColours2.Colour = sender.BackColor.ToArgb
            retOTColours.Add(otColours2)
        End If
    End Sub

    Private Sub frmColoursOT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
