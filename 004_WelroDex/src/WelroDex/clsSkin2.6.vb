' Part of clsSkin2. It works out which edge or corner of a form the mouse is over for resizing,
' and re-skins a roster form by moving its welcome panel, or the report viewer itself, into a new
' panel that fills the form, using theme colours. DetermineResizeEdge stores the sender in
' ThisForm and sets resizeDir; ResetResizeEdge clears resizeDir again. SkinRosterMain reads
' ThisForm, so ThisForm must already hold a form when it is called.
Imports System.Drawing.Drawing2D
Imports MemCompressor.Compressor
Imports System.Runtime.InteropServices
Namespace WelroDex
Partial Public Class clsSkin2


    Private Sub DetermineResizeEdge(ByVal sender As Object, ByVal e As MouseEventArgs)


        ' The sender is kept in ThisForm, which SkinRosterMain later reads for its name, size and
        ' handle.
        ThisForm = sender

        ' Corners are tested before sides, so a point inside both bands counts as a corner.
        ' Example: with _borderWidth 5 and a 300x200 form, the point (2,198) fails the two top
        ' tests and becomes BottomLeft, because 198 > 195 and 2 < 5.
        If e.Location.X < _borderWidth And e.Location.Y < _borderWidth Then
            resizeDir = ResizeDirection.TopLeft

        ElseIf e.Location.Y < _borderWidth And e.Location.X > sender.Width - _borderWidth Then
            resizeDir = ResizeDirection.TopRight

        ElseIf e.Location.Y > sender.Height - _borderWidth And e.Location.X < _borderWidth Then
            resizeDir = ResizeDirection.BottomLeft

        ElseIf e.Location.Y > sender.Height - _borderWidth And e.Location.X > sender.Width - _borderWidth Then
            resizeDir = ResizeDirection.BottomRight

        ElseIf e.Location.X < _borderWidth Then
            resizeDir = ResizeDirection.Left

        ElseIf e.Location.X > sender.Width - _borderWidth Then
            resizeDir = ResizeDirection.Right

        ElseIf e.Location.Y < _borderWidth Then
            resizeDir = ResizeDirection.Top

        ElseIf e.Location.Y > sender.Height - _borderWidth Then
            resizeDir = ResizeDirection.Bottom

        Else
            ' Points inside the border bands on no side leave the direction at None.
            resizeDir = ResizeDirection.None
        End If

    End Sub

    Private Sub ResetResizeEdge(ByVal sender As Object, ByVal e As EventArgs)
        resizeDir = ResizeDirection.None
    End Sub


    Public Sub SaveFormLocation(ByVal FormItem As Form)
    End Sub

    Public Sub SetFormLocation(ByVal FormItem As Form)
    End Sub

    ''' <summary>
    ''' Skins the Roster controls in roster screen
    ''' </summary>
    ''' <param name="Item">The current form to skin</param>
    ''' <param name="AlternatePanelColors">true means odd time rows get different back color than even</param>
    ''' <remarks>This sub and any sub calling this sub must be called in form_shown event otherwise control colors do not work correctly</remarks>
    Public Sub SkinRosterMain(ByRef Item As Form, Optional ByVal AlternatePanelColors As Boolean = False)


        Dim Theme As clsSkin2.clTheme

        If Item Is Nothing Then Exit Sub
        Dim test As String
        test = Item.GetType().ToString.ToUpper

        ' Nothing is changed when there is no item or no theme is chosen.
        If GetDefaultColors() = ethemeColors.NoTheme Then Exit Sub
        Theme = CurrentTheme

        Dim ss As New SortedList

        Dim pnlMain2 As New Panel


        pnlMain2.BackColor = Color.Transparent
        pnlMain2.Name = "pnlMain2" & ThisForm.Name
        pnlMain2.Dock = DockStyle.Fill
        pnlMain2.BorderStyle = BorderStyle.None
        pnlMain2.Padding = New Padding(0)
        pnlMain2.Margin = New Padding(0)

        Dim flw As New FlowLayoutPanel
        flw.Margin = New Padding(0)
        flw.Padding = New Padding(10)
        flw.BorderStyle = BorderStyle.None
        flw.AutoScroll = True
        flw.AutoScrollMargin = New Size(10, 10)
        flw.WrapContents = True
        flw.FlowDirection = FlowDirection.LeftToRight
        flw.Width = ThisForm.Width
        flw.Height = ThisForm.Height

        flw.BackColor = AdjustColor(Theme.FormBody.BackColor, 0.7)

        flw.Dock = DockStyle.Fill
        flw.Name = "flwRosterDisplay"

        Dim tmpCtrl As Object
        ' The upper-cased type name chooses what gets hosted. A C1ReportViewer is hosted itself;
        ' any other item is reached late-bound through its pnlWelcome member.
        Select Case test.ToUpper
            Case "C1.WIN.C1REPORT.C1REPORTVIEWER"
                tmpCtrl = Item
            Case Else
                tmpCtrl = CObj(Item).pnlWelcome
        End Select

        ThisForm.FormBorderStyle = FormBorderStyle.None
        ' The matching call with 0 sits in the Finally block, so it runs even if a skinning step
        ' throws.
        Helpers2.SkinModule.LockWindowUpdate(CInt(ThisForm.Handle))
        Try

        Dim pnlMain As New Panel


        pnlMain.Dock = DockStyle.Fill
        pnlMain.BackColor = Color.Red
        Item.Controls.Add(pnlMain)
        pnlMain.BringToFront()

        ' The cast needs Item to be a RosterForm; any other form type makes it throw.
        With CType(Item, RosterForms.RosterForm)
            .BackgroundImage = Nothing
            .BackColor = Theme.FormBody.BackColor
        End With

        pnlMain.Controls.Add(tmpCtrl)
        ' Removing the handler before adding it leaves only one subscription when the form is
        ' skinned more than once.
        RemoveHandler CType(tmpCtrl, Control).VisibleChanged, AddressOf SkinRosterMain_WelcomeVisChange
        AddHandler CType(tmpCtrl, Control).VisibleChanged, AddressOf SkinRosterMain_WelcomeVisChange

        With tmpCtrl.pnlMain
            .BackColor = Theme.FormBody.BackColor
            .ForeColor = Theme.FormBody.ForeColor
        End With

        Dim pnlCard As New ImageCardControl

        ' The height is the primary screen height less 80, e.g. 1080 gives 1000.
        Item.Height = Screen.PrimaryScreen.Bounds.Height - 80
        Finally
            Helpers2.SkinModule.LockWindowUpdate(0)
        End Try

    End Sub


    Public Sub SkinRosterMain_WelcomeVisChange(ByVal Sender As Object, ByVal e As EventArgs)
        ' The parent (pnlMain, which starts out red) takes the hosted control's back colour
        ' whenever that control's visibility changes.
        Sender.Parent.BackColor = Sender.BackColor
        Sender.Refresh()
    End Sub


End Class
End Namespace
