' A clickable user control shows a start and end date (or free text), a detail line and
' published/locked status icons. Property setters write straight through to the child labels and
' icon visibility, so no refresh call is needed. Clicks on any of the labels or the arrow panel
' are re-raised as the control's own Click event. Paint handlers recolour each icon from the
' enabled state and the ENABLE_REBRAND flag.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class NewRosterDatePicker

    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Private _text As String
    ''' <summary>
    ''' Puts free text into the start label and blanks the end label; a later StartDate or EndDate
    ''' assignment overwrites the labels but leaves _text unchanged.
    ''' </summary>
    Public Property Text1() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            nlbStartDate.Text = _text
            nlbEndDate.Text = ""
        End Set
    End Property

    Private _UseTextInsteadOfDates As Boolean

    Public Property UseTextInsteadOfDates() As Boolean
        Get
            Return _UseTextInsteadOfDates
        End Get
        Set(ByVal value As Boolean)
            ' Setting true only blanks the end label; setting false does not restore the end date
            ' text.
            _UseTextInsteadOfDates = value
            If _UseTextInsteadOfDates = True Then
                nlbEndDate.Text = ""
            End If
        End Set
    End Property
    Public Property Detail() As String
        Get
            Return nlbDetail.Text
        End Get
        Set(ByVal value As String)
            nlbDetail.Text = value
        End Set
    End Property

    Private _startDate As Date
    Public Property StartDate() As Date
        Get
            Return _startDate
        End Get
        Set(ByVal value As Date)
            _startDate = value
            ' Day and month are zero-padded, and the "/" is a literal separator in the fixed
            ' "dd/MM/yyyy" pattern.
            nlbStartDate.Text = Format(_startDate, "dd/MM/yyyy")
        End Set
    End Property

    Private _endDate As Date
    Public Property EndDate() As Date
        Get
            Return _endDate
        End Get
        Set(ByVal value As Date)
            _endDate = value
            nlbEndDate.Text = Format(_endDate, "dd/MM/yyyy")
        End Set
    End Property

    Private _publised As Boolean
    Public Property Published() As Boolean
        Get
            Return _publised
        End Get
        Set(ByVal value As Boolean)
            _publised = value
            ' The published icon's visibility follows the flag directly.
            pbPublished.Visible = value
        End Set
    End Property

    Private _finalised As Boolean
    Public Property Finalised() As Boolean
        Get
            Return _finalised
        End Get
        Set(ByVal value As Boolean)
            _finalised = value
            ' The lock icon's visibility follows the flag directly.
            pbLocked.Visible = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pnlImage.Cursor = Cursors.Hand
        ' A hand cursor on every forwarded child makes the whole control read as one button,
        ' matching the Click handlers below.
        nlbStartDate.Cursor = Cursors.Hand
        nlbEndDate.Cursor = Cursors.Hand
        nlbDetail.Cursor = Cursors.Hand
        nlbView.Cursor = Cursors.Hand

        ' REBRAND
        If ENABLE_REBRAND Then
            ' Repaints the whole control on resize, so the left border drawn in the Paint handler
            ' is redrawn at the new height.
            Me.ResizeRedraw = True
            nlbView.ForeColor = REBRAND_MAGENTA
        End If
    End Sub

    'Need to fire off the parent click event
    Private Sub nlbStartDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlbStartDate.Click
        ' Re-raised with Me as sender, so subscribers see the picker rather than the inner label,
        ' with the original event args passed through.
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub nlbEndDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlbEndDate.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub nlbView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlbView.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub nlbDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlbDetail.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub pnlImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlImage.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub pnlImage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlImage.Paint
        Dim background As Color
        ' Disabled controls draw every icon in ControlDark whatever the rebrand setting.
        If Me.Enabled Then
            background = BUTTON_BLUE_HOVER
        Else
            background = SystemColors.ControlDark
        End If
        Dim pnl As Panel = pnlImage
        ' The arrow is stretched to the panel's full size, with the chosen background passed as
        ' the replacement colour.
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Forward_Arrow_Black, New Rectangle(0, 0, pnl.Width, pnl.Height), background)
        pnl = Nothing
    End Sub

    Private Sub pbPublished_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbPublished.Paint
        Dim background As Color
        Dim pb_Tick As Image
        If Me.Enabled Then
            ' Both the tick colour and the tick image depend on the rebrand flag.
            If ENABLE_REBRAND Then
                background = REBRAND_MAGENTA
            Else
                background = ADD_BUTTON
            End If
        Else
            background = SystemColors.ControlDark
        End If
        If ENABLE_REBRAND Then
            pb_Tick = AppResources.ImageResources.Tick_Rebrand
        Else
            pb_Tick = AppResources.ImageResources.Tick_Black
        End If
        Dim pnl As Panel = pnlImage
        ' The drawing rectangle takes its size from pnlImage.
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, pb_Tick, New Rectangle(0, 0, pnl.Width, pnl.Height), background)
        pnl = Nothing
    End Sub

    Private Sub pbLocked_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbLocked.Paint
        Dim background As Color
        Dim pb_LockIcon As Image
        If Me.Enabled Then
            ' The lock keeps the ADD_BUTTON colour whether or not the rebrand is enabled.
            background = ADD_BUTTON
        Else
            background = SystemColors.ControlDark
        End If
        ' There is one lock image, for the rebrand too.
        pb_LockIcon = AppResources.ImageResources.Lock_Black
        Dim pnl As Panel = pnlImage
        ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, pb_LockIcon, New Rectangle(0, 0, pnl.Width, pnl.Height), background)
        pnl = Nothing
    End Sub

    ' REBRAND
    Private Sub NewRosterDatePicker_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If ENABLE_REBRAND Then
            ' Using disposes the pen after each paint, so no pen outlives the paint call.
            Using borderPen As New Pen(REBRAND_ALT_ROW, 1)
                ' Draws a one-pixel vertical line at x = 0 from the top to the full height,
                ' forming a left border.
                e.Graphics.DrawLine(borderPen, 0, 0, 0, Height)
            End Using
        End If
    End Sub

End Class
End Namespace
