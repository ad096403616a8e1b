' Shows a dialog that lets the user pick one of a list of text/key items, with at most eight
' buttons on screen and a vertical scrollbar that shifts which items those buttons show. The
' constructor copies and optionally sorts the items, builds the buttons and adds the scrollbar
' only when there are more than eight items. A click records the chosen text and key in the public
' return fields and closes the form; the caller reads them afterwards.
Namespace WelroDex
Public Class frmPickWithScroll
    Dim iLeft As Integer = 50, iWidth As Integer = 181, iTop As Integer = 20, iHeight As Integer = 23, iGap As Integer = 225
    Dim FullChoices As List(Of clsItem)
    Public retChoice As String
    ''' <summary>
    ''' retCancelled starts True and only a data-button click clears it, so closing by any other
    ''' path reports a cancel.
    ''' </summary>
    Public retChoiceKey As String, retCancelled As Boolean = True

    <Serializable()> _
    Public Class clsItem
        Public Text As String, Key As String
        Public Sub New(ByVal Text As String, ByVal Key As String)
            Me.Text = Text : Me.Key = Key
        End Sub
    End Class

    ''' <summary>
    ''' Must run before the buttons are built, because it changes iTop, iWidth and iHeight, which
    ''' the constructor uses for their layout.
    ''' </summary>
    Public Sub ChangeToNewLookSizes()
        iLeft = 50
        iWidth = 217
        iTop = 24
        iHeight = 28
        Me.MaximumSize = New Size(1024, 768)
        ' Size is set twice around MinimumSize: with width 300, Size becomes 330, MinimumSize 363
        ' forces the form up to 363, and the second Size gives 399, capped by MaximumSize.
        Me.Size = New Size(CInt(Me.Width * 1.1), CInt(Me.Height * 1.2))
        Me.MinimumSize = New Size(CInt(Me.Width * 1.1), CInt(Me.Height * 1.2))
        Me.Size = New Size(CInt(Me.Width * 1.1), CInt(Me.Height * 1.2))
        AppSettings.ControlHelpers.ReplaceTitleBar(Me)

        For Each ctl As Object In Me.Controls
            If TypeOf ctl Is NewTitleBar Then
                ' The title bar's value read here plus 5 pushes the first button row below the
                ' replacement title bar.
                iTop += CallByName(ctl, StringTable.StringTable.GetMessageText(29988), CallType.Get) + 5
                CallByName(ctl, StringTable.StringTable.GetMessageText(223876), CallType.Method)
            End If
            If ctl Is btnCancel Then
                Dim NewCancel As NewButton = New NewButton
                Me.Controls.Add(NewCancel)
                btnCancel.Visible = False
                NewCancel.Name = StringTable.StringTable.GetMessageText(223900)
                NewCancel.Text = StringTable.StringTable.GetMessageText(35348)
                NewCancel.Style = NewButton.NewButtonStyle.CANCEL
                ' The replacement Cancel button sits 100 pixels above the form's bottom and 10
                ' pixels in from its right edge.
                NewCancel.Top = Me.Height - 100
                NewCancel.Left = Me.Width - 10 - NewCancel.Width
                AppSettings.ControlHelpers.ReplaceControl(btnCancel, NewCancel)
            End If
        Next
    End Sub

    Public Sub New(ByVal Title As String, ByVal Choices As List(Of clsItem), ByVal SortChoicesByText As String)
        InitializeComponent()
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ChangeToNewLookSizes()
        End If

        Me.Text = Title

        FullChoices = Clone(Choices)

        If SortChoicesByText Then FullChoices.Sort(New ChoiceTextComparer)

        For i = 0 To FullChoices.Count - 1           'create new buttons to display
            ' Only buttons 0 to 7 are created, so longer lists rely on the scrollbar to reach the
            ' rest.
            If i > 7 Then Exit For
            Dim NewTextBox As Button = New Button
            If AppSettings.ControlHelpers.CaptureInProgress Then
                NewTextBox = New NewButton

            End If
            ' Rows are 29 pixels apart whatever iHeight is.
            NewTextBox.SetBounds(iLeft, iTop + i * 29, iWidth, iHeight)
            NewTextBox.Text = FullChoices(i).Text
            NewTextBox.Visible = True
            NewTextBox.Name = "BtnData" & i
            NewTextBox.Tag = FullChoices(i).Key
            Me.Controls.Add(NewTextBox)
            AddHandler NewTextBox.Click, AddressOf btnData_Click
        Next

        If FullChoices.Count > 8 Then                                               'create a scroller control
            Dim ScrollBar1 As VScrollBar = New VScrollBar()
            ScrollBar1.Left = iLeft + iWidth + 9
            Me.Controls.Add(ScrollBar1)
            AddHandler ScrollBar1.ValueChanged, AddressOf ScrollBar1_ValueChanged
            ScrollBar1.Top = iTop
            ScrollBar1.Height = iGap
            ScrollBar1.Minimum = 1
            ScrollBar1.SmallChange = 1
            ScrollBar1.LargeChange = 8
            ' With LargeChange 8, the highest reachable Value is Count minus 7; for 12 items that
            ' is 5, which shows items 4 to 11.
            ScrollBar1.Maximum = FullChoices.Count
        End If
    End Sub
    

    ''' <summary>
    ''' Value v puts item v-1 on the button named from the string table, then items v to v+6 on
    ''' BtnData1 to BtnData7, so eight consecutive items are always shown.
    ''' </summary>
    Private Sub ScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VScrollBar1 As VScrollBar = sender
        Dim x As Integer = 0
        Dim ctr As Button = Me.Controls(StringTable.StringTable.GetMessageText(223936))
        ctr.Text = FullChoices(VScrollBar1.Value - 1).Text
        ctr.Tag = FullChoices(VScrollBar1.Value - 1).Key
        For iValue As Integer = VScrollBar1.Value To FullChoices.Count - 1
            x += 1
            If x > 7 Then Exit For
            Dim ctrNext As Button = Me.Controls("BtnData" & x)
            ctrNext.Text = FullChoices(iValue).Text
            ctrNext.Tag = FullChoices(iValue).Key
        Next
    End Sub

    'events
    Private Sub btnData_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Text and Tag were filled from the item's Text and Key, so the returned pair always
        ' belongs to one item.
        retChoice = sender.Text
        retChoiceKey = sender.Tag
        retCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPickWithScroll_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Class ChoiceTextComparer : Implements IComparer(Of frmPickWithScroll.clsItem)

        Public Function Compare(ByVal x As frmPickWithScroll.clsItem, ByVal y As frmPickWithScroll.clsItem) As Integer Implements IComparer(Of frmPickWithScroll.clsItem).Compare
            ' Sorting uses String.CompareTo, so the order follows the current culture's string
            ' comparison.
            Return (x.Text).CompareTo(y.Text)
        End Function
    End Class

End Class
End Namespace
