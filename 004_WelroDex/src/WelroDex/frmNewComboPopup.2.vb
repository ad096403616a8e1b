' Builds the drop-down popup for a NewCombo and reports the user's pick back to it. The
' constructor stores the owning combo. PositionMe sizes and places the popup and decides whether
' to switch on alphabetical grouping. It reads the combo's items when it is called, so items added
' later are not counted. nbClick maps a clicked button's text to an item index, sets ReturnIndex
' and closes with an OK result.
Option Explicit On


Namespace WelroDex
Partial Public Class frmNewComboPopup
    Inherits System.Windows.Forms.Form

#Region " Start "
    Public WithEvents mParentCombo As WelroDex.NewCombo

    ''' <summary>The drop-down list of ParentCombo.</summary>
    Public Sub New(ByVal ParentCombo As WelroDex.NewCombo)
        InitializeComponent()
        mParentCombo = ParentCombo
    End Sub

    Public Sub PositionMe()
        Dim loc As Point
        Dim oScreen As Rectangle
        Dim oButton As WelroDex.NewButton
        Dim sngListHeight As Single
        Dim dHeightDiff As Double
        Dim oLetters As SortedList(Of String, Integer)
        Dim iLetterCount As Integer
        Dim oGroups As List(Of String)
        Dim iCount As Integer
        Dim sLetter As String

        loc = Me.mParentCombo.PointToScreen(New Point(0, 0))

        oScreen = My.Computer.Screen.WorkingArea
        ' Width and height are each 60% of the working area. The position taken from the combo's
        ' screen location is then replaced by centering on the working area.
        Me.Width = CInt(oScreen.Width * 0.6)

        oScreen = My.Computer.Screen.WorkingArea
        Me.Height = CInt(oScreen.Height * 0.6)

        Me.Top = loc.Y + mParentCombo.Height + 4
        Me.Left = loc.X + mParentCombo.Width - Me.Width

        oScreen = My.Computer.Screen.WorkingArea

        Me.Top = (oScreen.Height - Me.Height) / 2

        oScreen = My.Computer.Screen.WorkingArea

        Me.Left = (oScreen.Width - Me.Width) / 2

        oScreen = My.Computer.Screen.WorkingArea
        oScreen = My.Computer.Screen.WorkingArea

        If mParentCombo.Items.Count <= 0 Then
            Exit Sub
        End If

        ' A throwaway button holding the first item's text supplies the height of one list row.
        oButton = New WelroDex.NewButton
        oButton.Text = mParentCombo.GetItemText(mParentCombo.Items(0))

        sngListHeight = fpnlList.Height - fpnlList.Padding.Top - fpnlList.Padding.Bottom
        ' Rounds the usable list height up to whole rows. With a 310 panel, 5+5 padding and
        ' 23-pixel rows, 300/23+0.5 rounds to 14, and 14*23-310 grows the form by 12.
        dHeightDiff = Math.Round(sngListHeight / oButton.Size.Height + 0.5, 0) * oButton.Size.Height - fpnlList.Height

        If dHeightDiff > 0 Then
            Me.Height = CInt(Me.Height + dHeightDiff)
        End If

        oLetters = New SortedList(Of String, Integer)
        iLetterCount = 0
        oGroups = New List(Of String)

        For iCount = 0 To mParentCombo.Items.Count - 1
            sLetter = mParentCombo.GetItemText(mParentCombo.Items(iCount))
            ' Empty item text stays an empty key, so all such items share one count.
            If Len(sLetter) > 0 Then
                sLetter = sLetter.Substring(0, 1)
            End If

            If Not oLetters.ContainsKey(sLetter) Then
                iLetterCount += 1
                oLetters.Add(sLetter, 0)
            End If

            oLetters(sLetter) += 1

            If oLetters(sLetter) > 5 Then
                If Not oGroups.Contains(sLetter) Then
                    oGroups.Add(sLetter)
                End If
            End If
        Next

        ' Grouping turns on only when letters with more than five items exceed a third of the
        ' distinct letters. With 9 letters, 3 busy ones exits and 4 enables it.
        If oGroups.Count <= iLetterCount / 3 Then
            Exit Sub
        End If

        nchkAlphaGroup.Checked = True
        _filterActive = nchkAlphaGroup.Checked

    End Sub


    Public Sub nbClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oItems As ComboBox.ObjectCollection
        Dim iItemCount As Integer

        Dim iCount As Integer

        Dim HasSearchItem As Boolean = False

        '  this returns the proper index to any
        '    control that searches by index

        If sender.Text IsNot Nothing Then

            oItems = Me.mParentCombo.Items

            iItemCount = oItems.Count - 1

            For iCount = 0 To iItemCount
                ' If several items match, the last index wins. With no match, the popup stays
                ' open.
                If oItems(iCount) = sender.Text Then
                    ReturnIndex = iCount
                    HasSearchItem = True
                End If
            Next

            oItems = Nothing
        End If

        If HasSearchItem Then
            Me.Hide()
            DialogResult = DialogResult.OK
            Application.DoEvents()
            Close()
        End If

    End Sub
#End Region

End Class
End Namespace
