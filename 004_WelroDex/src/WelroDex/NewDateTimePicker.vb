' Shows a date or a time in a bordered panel that paints its own calendar or clock icon and
' drop-down arrow, hosting C1TextBox1 for the DATE style and C1DateEdit1 for the TIME style. The
' inherited Value is the one source of truth. The ValueChanged handler rewrites both inputs' text
' while UpdatingValue is set. Typing, the Enter key, losing focus and picks on MonthCalendar1 all
' parse back into Value. In DATE style a panel click opens MonthCalendar1 in a
' ControlHostDropDown, and ClosedByClick and SettingSelection keep the popup's open, close and
' selection steps from feeding back into each other. Width follows measured text when AutoSize is
' on, or SetWidth otherwise.
Imports System.ComponentModel
Imports WelroDex.NewLook.Colours.modNewLookColours

Namespace WelroDex
    ''' <summary>
    ''' Fix a bug in the .Net monthflow control, and use the C1DateEdit
    ''' </summary>
    <Designer(GetType(SnapLineDesigners.SnapLineDesigner)), DefaultEvent("ValueChanged")> _
    Public Class NewDateTimePicker

        ''' <summary>
        ''' Shared size of the left icon and the arrow, recomputed from the panel height on every
        ''' panel paint.
        ''' </summary>
        Private downArrow As New Size(18, 18)
        Private FocusActivated As Boolean = False
        ''' <summary>
        ''' Non-Nothing only while a drop-down is open; declared WithEvents so its Closing event is
        ''' handled.
        ''' </summary>
        Private WithEvents mPopup As ColorImaging.UiHelpers.ControlHostDropDown = Nothing
        Private _AutoSize As Boolean = True
        Private _Style As PickerStyle = PickerStyle.DATE
        Private _AllowBlank As Boolean = False
        Private _UseExtendedDateFormat As Boolean = False
        Private _SetWidth As Integer = 130
        ''' <summary>
        ''' Kept apart from the inherited font, because the base control receives this font enlarged
        ''' by 6 points.
        ''' </summary>
        Private _Font As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        Public Event DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs)
        Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        ''' <summary>
        ''' Set when the popup closed because of a click on this control outside the text box, so
        ''' the panel click that follows only clears the flag instead of reopening the popup.
        ''' </summary>
        Private ClosedByClick As Boolean = False
        ''' <summary>
        ''' True while pnlMain_Click pushes the current value into the calendar, so
        ''' MonthCalendar1_DateSelected ignores that selection.
        ''' </summary>
        Private SettingSelection As Boolean = False
        ''' <summary>
        ''' True while ValueChanged writes formatted text into the inputs, so their own ValueChanged
        ''' handlers do not parse that text back into Value.
        ''' </summary>
        Private UpdatingValue As Boolean = False

        Public Enum PickerStyle As Integer
            [DATE] = 0
            TIME = 1
        End Enum

        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            modNewControls.DoubleBuffered(Me.pnlMain).Set()

            AppSettings.ControlHelpers.EnsureMontserratFont(Me._Font)

            ' Formats the initial Value into both inputs before any change event has fired.
            Me.NewDateTimePicker_ValueChanged(Me, New EventArgs())

        End Sub

        <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), EditorBrowsable(EditorBrowsableState.Always)> _
        Public Overrides Property AutoSize() As Boolean
            Get
                Return Me._AutoSize
            End Get
            Set(ByVal value As Boolean)
                Me._AutoSize = value
                MyBase.AutoSize = value
                Me.Refresh()
            End Set
        End Property

        Public Property SetWidth() As Integer
            Get
                Return Me._SetWidth
            End Get
            Set(ByVal value As Integer)
                Me._SetWidth = value
                ' When AutoSize is off, the panel paint handler also reapplies _SetWidth on every
                ' paint.
                Me.UpdateWidth(value)
                Me.Refresh()
            End Set
        End Property

        Public Property UseExtendedDateFormat() As Boolean
            Get
                Return Me._UseExtendedDateFormat
            End Get
            Set(ByVal value As Boolean)
                ' Setting this does not reformat the text; the new format shows at the next value
                ' change or failed validation.
                Me._UseExtendedDateFormat = value
            End Set
        End Property

        Public Property Style() As PickerStyle
            Get
                Return Me._Style
            End Get
            Set(ByVal value As PickerStyle)
                Me._Style = value
                ' Only one input is visible at a time; Text, Enter and the panel click branch on
                ' the same field, and the reformat makes the newly shown input current.
                Me.C1TextBox1.Visible = Me._Style = PickerStyle.DATE
                Me.C1DateEdit1.Visible = Me._Style = PickerStyle.TIME
                Me.NewDateTimePicker_ValueChanged(Me, New EventArgs())
                Me.Refresh()
            End Set
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True), EditorBrowsable(EditorBrowsableState.Always)> _
        Public Property AllowBlank As Boolean
            Get
                Return Me._AllowBlank
            End Get
            Set(ByVal value As Boolean)
                ' When this is true and the input is empty, the value handlers and validators
                ' return early, so Value keeps its last date.
                Me._AllowBlank = value
            End Set
        End Property

        Public Shadows Property Font() As Font
            Get
                Return Me._Font
            End Get
            Set(ByVal value As Font)
                AppSettings.ControlHelpers.EnsureMontserratFont(value)
                Me._Font = value
                ' Set the font for the parent but add 6
                MyBase.Font = New Font(Me._Font.FontFamily, Me._Font.Size + 6, Me._Font.Style)
                Me.C1TextBox1.Font = Me._Font
                Me.C1DateEdit1.Font = Me._Font
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Acts as a toggle. A pending ClosedByClick means this click closed the popup, so the flag
        ''' is consumed and nothing reopens; otherwise a popup opens only if none is showing.
        ''' </summary>
        Private Sub pnlMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlMain.Click
            If Me._Style = PickerStyle.DATE Then
                If Me.ClosedByClick Then
                    Me.ClosedByClick = False
                    Me.mPopup = Nothing
                ElseIf Me.mPopup Is Nothing Then
                    Me.SettingSelection = True
                    ' Fails when the text is not a date (for example blank), leaving the
                    ' calendar's previous selection.
                    Try
                        Me.MonthCalendar1.SelectionStart = CDate(Me.C1TextBox1.Value)
                    Catch ex As Exception
                    End Try
                    Me.SettingSelection = False
                    Me.mPopup = New ColorImaging.UiHelpers.ControlHostDropDown(Me.MonthCalendar1)
                    Me.mPopup.Show(Me.pnlMain, New Point(0, Me.pnlMain.Height))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Pins both minimum and maximum width to the requested width at the current height so
        ''' layout cannot stretch the control. Both are rewritten unless both already equal the
        ''' width; for example min 130, max 130 and width 150 become 150 and 150.
        ''' </summary>
        Private Sub UpdateWidth(ByVal width As Integer)

            Dim currSize As Size
            currSize = Me.MinimumSize()
            If currSize.Width() = width Then
                currSize = Me.MaximumSize()
            End If
            If currSize.Width() <> width Then
                Me.MaximumSize = New Size(width, Me.Height())
                Me.MinimumSize = New Size(width, Me.Height())
            End If

            Me.Width = width

        End Sub

        Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlMain.Paint
            ' Icon size is the panel height minus 12, capped at 25; a height of 30 gives 18, and a
            ' height of 40 gives 28, capped to 25.
            Dim iconSize As Integer = Me.pnlMain.Height - 12
            If iconSize > 25 Then
                iconSize = 25
            End If
            Me.downArrow = New Size(iconSize, iconSize)

            If Me._AutoSize Then
                Dim textSize As SizeF = e.Graphics.MeasureString(StringTable.StringTable.GetMessageText(444420), Me._Font)
                Dim textWidth As Integer = CInt(textSize.Width + 10.0F)
                Dim requiredWidth As Integer
                If Me._Style = PickerStyle.DATE Then
                    ' Adds 10-pixel margins, the icon(s), 2-pixel gaps and the measured sample
                    ' text plus 10. With 18-pixel icons and 80-pixel text, DATE needs
                    ' 10+18+2+90+2+18+10 = 150 and TIME needs 10+18+2+90+8 = 128.
                    requiredWidth = 10 + Me.downArrow.Width + 2 + textWidth + 2 + Me.downArrow.Width + 10
                Else
                    requiredWidth = 10 + Me.downArrow.Width + 2 + textWidth + 8
                End If
                If Me.Width <> requiredWidth Then
                    Me.UpdateWidth(requiredWidth)
                    Me.Refresh()
                    ' Leaves this paint after resizing; the Refresh repaints at the new width,
                    ' which then passes the check.
                    Exit Sub
                End If
                ' The width already matches, so this only keeps the min/max pins in step with it.
                Me.UpdateWidth(Me.Size.Width)
            Else
                Me.UpdateWidth(Me._SetWidth)
            End If

            ' The text box fills the gap between the two icons; with 18-pixel icons textLeft is
            ' 32, and a 150-pixel panel gives 150-10-18-4-18-10 = 90.
            Dim textBoxWidth As Integer = Me.pnlMain.Width - 10 - Me.downArrow.Width - 2 - 2 - Me.downArrow.Width - 10
            Dim iconLeft As Integer = 10
            Dim textLeft As Integer = iconLeft + Me.downArrow.Width + 2 + 2
            Me.C1TextBox1.SetBounds(textLeft, 1, textBoxWidth, Me.pnlMain.Height - 2)
            ' The time input runs to one pixel short of the control's right edge, since TIME style
            ' draws no arrow there.
            Me.C1DateEdit1.SetBounds(textLeft, 1, Me.Width - textLeft - 1, Me.pnlMain.Height - 2)
            Dim arrowLeft As Integer = Me.pnlMain.Width - 10 - Me.downArrow.Width

            Dim iconColour As Color = If(Me.Enabled, GREY, Color.DarkGray)
            Me.pnlMain.BackColor = If(Me.Enabled, Color.White, Color.FromArgb(240, 240, 240))

            If Me._Style = PickerStyle.DATE Then
                ' Icons are centred vertically and tinted grey, or dark grey when disabled.
                ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Calendar_Black, New Rectangle(iconLeft, CInt((Me.pnlMain.Height - Me.downArrow.Height) / 2), Me.downArrow.Width, Me.downArrow.Height), iconColour)
                ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Expand_Arrow_Black, New Rectangle(arrowLeft, CInt((Me.pnlMain.Height - Me.downArrow.Height) / 2), Me.downArrow.Width, Me.downArrow.Height), iconColour)
            Else
                ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.Clock_Black, New Rectangle(iconLeft, CInt((Me.pnlMain.Height - Me.downArrow.Height) / 2), Me.downArrow.Width, Me.downArrow.Height), iconColour)
            End If

            Dim bounds As Rectangle = Me.ClientRectangle
            Using borderPen As New Pen(GRID_LINE)
                ' Border is drawn one pixel inside the control's client size so the right and
                ' bottom edges are visible.
                e.Graphics.DrawRectangle(borderPen, 0, 0, bounds.Width - 1, bounds.Height - 1)
            End Using
        End Sub

        Public Overrides Property Text() As String
            Get
                If Me._Style = PickerStyle.DATE Then
                    Return Me.C1TextBox1.Text
                Else
                    Return Me.C1DateEdit1.Text
                End If
            End Get
            Set(ByVal value As String)
                ' An empty string clears both inputs' text but leaves the inherited Value
                ' unchanged.
                If value = "" Then
                    Me.C1TextBox1.Value = ""
                    CType(Me.C1DateEdit1, C1.Win.C1Input.C1TextBox).Value = ""
                Else
                    ' CDate throws on text that is not a date; nothing here catches it. A date
                    ' before MinDate is rebuilt from MinDate formatted with one string-table
                    ' format plus the given value formatted with another.
                    Dim dtValue As String = CStr(CDate(value))
                    If CDate(dtValue) < Me.MinDate Then
                        MyBase.Value = CDate(Strings.Format(Me.MinDate, StringTable.StringTable.GetMessageText(12760)) & " " & Strings.Format(dtValue, StringTable.StringTable.GetMessageText(131660)))
                    Else
                        MyBase.Value = CDate(value)
                    End If
                End If
                Me.Refresh()
            End Set
        End Property

        Public Property FirstDayOfWeek() As Integer
            Get
                Return CInt(Me.MonthCalendar1.FirstDayOfWeek)
            End Get
            Set(ByVal value As Integer)
                ' The integer is cast straight to Day with no range check.
                Me.MonthCalendar1.FirstDayOfWeek = CType(value, Day)
            End Set
        End Property

        Private Sub mPopup_Closing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles mPopup.Closing
            Dim area As Rectangle = Me.ClientRectangle
            ' A mouse inside the control but outside the text box means the closing click will
            ' land on the panel, so the flag stops pnlMain_Click from reopening the popup.
            If area.Contains(Me.PointToClient(MousePosition)) Then
                area = Me.C1TextBox1.ClientRectangle
                If Not area.Contains(Me.C1TextBox1.PointToClient(MousePosition)) Then
                    Me.ClosedByClick = True
                End If
            End If
            ' Always cleared so the next open creates a fresh drop-down.
            Me.mPopup = Nothing
        End Sub

        Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles MonthCalendar1.DateSelected
            If Me.SettingSelection Then Exit Sub
            ' Read before the popup closes, since closing runs mPopup_Closing.
            Dim selected As Date = Me.MonthCalendar1.SelectionStart
            If Me.mPopup IsNot Nothing Then
                Me.mPopup.Close()
            End If
            ' Assigning Value raises ValueChanged, which reformats both inputs before DateSelected
            ' is forwarded with the calendar's event arguments.
            Me.Value = selected
            RaiseEvent DateSelected(Me, e)
        End Sub

        Private Sub NewDateTimePicker_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged
            ' The inputs become read-only instead of disabled.
            Me.C1TextBox1.ReadOnly = Not Me.Enabled
            Me.C1DateEdit1.ReadOnly = Not Me.Enabled
        End Sub

        Private Sub NewDateTimePicker_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
            ' Keeps the panel above the base control's own drawing on every paint.
            Me.pnlMain.BringToFront()
        End Sub

        Private Sub NewDateTimePicker_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
            ' Moves focus to whichever input the current style shows.
            If Me._Style = PickerStyle.DATE Then
                Me.C1TextBox1.Focus()
            Else
                Me.C1DateEdit1.Focus()
            End If

        End Sub

        Private Sub NewDateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ValueChanged
            Me.UpdatingValue = True
            If Me._UseExtendedDateFormat Then
                Me.C1TextBox1.Value = Strings.Format(Me.Value, StringTable.StringTable.GetMessageText(131112))
            Else
                Me.C1TextBox1.Value = Strings.Format(Me.Value, StringTable.StringTable.GetMessageText(217818))
            End If
            ' The time input is refreshed in both styles, so switching Style shows current text.
            CType(Me.C1DateEdit1, C1.Win.C1Input.C1TextBox).Value = Strings.Format(Me.Value, StringTable.StringTable.GetMessageText(137286))
            Me.UpdatingValue = False
        End Sub

        Private Sub C1DateEdit1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles C1DateEdit1.GotFocus
            ' The shadowing focus events are raised from the inner inputs, so listeners see focus
            ' changes of the whole control.
            RaiseEvent GotFocus(Me, e)
        End Sub

        Private Sub C1TextBox1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles C1TextBox1.GotFocus
            RaiseEvent GotFocus(Me, e)
        End Sub

        Private Sub C1TextBox1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles C1TextBox1.LostFocus
            ' Validation runs first, so LostFocus listeners see the committed value.
            Me.ValidateTextBox()
            RaiseEvent LostFocus(Me, e)
        End Sub

        Private Sub C1DateEdit1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles C1DateEdit1.LostFocus
            Me.ValidateDateEdit()
            RaiseEvent LostFocus(Me, e)
        End Sub

        Private Sub C1TextBox1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles C1TextBox1.ValueChanged
            If Me.UpdatingValue Then Exit Sub
            If Me._AllowBlank AndAlso Me.C1TextBox1.Text = "" Then Exit Sub
            ' Parse failures while typing are swallowed, so Value keeps its last good date until
            ' validation.
            Try
                Me.Value = CDate(Me.C1TextBox1.Value)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub C1DateEdit1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles C1DateEdit1.ValueChanged
            If Me.UpdatingValue Then Exit Sub
            If Me._AllowBlank AndAlso Me.C1TextBox1.Text = "" Then Exit Sub
            Try
                Me.Value = CDate(CType(Me.C1DateEdit1, C1.Win.C1Input.C1TextBox).Value)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub C1DateEdit1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles C1DateEdit1.KeyPress
            Select Case e.KeyChar
                ' Enter commits the text and is marked handled so the key goes no further.
                Case Chr(Keys.Return)
                    Me.ValidateDateEdit()
                    e.Handled = True
            End Select
        End Sub

        Private Sub C1TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles C1TextBox1.KeyPress
            Select Case e.KeyChar
                Case Chr(Keys.Return)
                    Me.ValidateTextBox()
                    e.Handled = True
            End Select
        End Sub

        Private Sub ValidateTextBox()
            If Me._AllowBlank AndAlso Me.C1TextBox1.Text = "" Then Exit Sub
            Dim VarDate As Date
            ' Parses with the current culture; on failure the text is restored from Value in the
            ' same format ValueChanged uses.
            If Date.TryParse(Me.C1TextBox1.Text, VarDate) Then
                Me.Value = VarDate
            ElseIf Me._UseExtendedDateFormat Then
                Me.C1TextBox1.Text = Strings.Format(Me.Value, StringTable.StringTable.GetMessageText(131112))
            Else
                Me.C1TextBox1.Text = Strings.Format(Me.Value, StringTable.StringTable.GetMessageText(217818))
            End If
        End Sub

        Private Sub ValidateDateEdit()
            If Me._AllowBlank AndAlso Me.C1DateEdit1.Text = "" Then Exit Sub
            Dim VarDate As Date
            If Date.TryParse(Me.C1DateEdit1.Text, VarDate) Then
                Me.Value = VarDate
            Else
                ' On a parse failure both inputs are reformatted from the unchanged Value.
                Me.NewDateTimePicker_ValueChanged(Me, New EventArgs())
            End If
        End Sub

    End Class
End Namespace
