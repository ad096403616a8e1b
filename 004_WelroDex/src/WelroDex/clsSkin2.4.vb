' Draws a border around top-level skinned forms, handles repaint on resize either at once or in a
' batch, swaps tool strip item text color on hover, and puts a themed title panel into a form. The
' resize handler and doSkinnedForm_Resize share bufferFormRefresh and _formRegistry. While
' buffering is on, resized forms are collected by handle, and doSkinnedForm_Resize later refreshes
' each one once. Mouse enter saves a button's ForeColor in its owning strip's Tag, and mouse leave
' restores it from there, so the two calls must pair up on the same strip.
Namespace WelroDex
Partial Public Class clsSkin2

    ''' <summary>
    ''' Child forms that are not top level are skipped. Material uses a 4-pixel pen in the title
    ''' back color. Other styles use a 1-pixel pen in that color passed through AdjustColor with
    ''' 0.65. Any exception while painting is caught and ignored.
    ''' </summary>
    Public Sub SkinnedForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Dim bMaterial As Boolean = DisplayStyle = clsSkin2.eThemeDisplayStyle.Material
        If TypeOf sender Is Form Then
            If Not DirectCast(sender, Form).TopLevel Then Exit Sub
        End If

        Dim bs As Pen = Nothing
        Try
            Dim backbrush As Nullable(Of Color)

            backbrush = If(bMaterial, CurrentTheme.FormTitle.BackColor, CurrentTheme.FormTitle.BackColor)
            Dim bordercolor As Color = backbrush

            If Not bMaterial Then
                bordercolor = AdjustColor(backbrush, 0.65)
                bs = New Pen(bordercolor, 1)
            Else
                bs = New Pen(bordercolor, 4)
            End If

            ' The rectangle is one pixel short in width and height so that a 1-pixel right and
            ' bottom edge still falls inside the drawable area. Width and Height are read from an
            ' Object through late binding.
            e.Graphics.DrawRectangle(bs, New Rectangle(0, 0, sender.Width - 1, sender.Height - 1))
            bs.Dispose()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' With buffering on, the form is only recorded. The ContainsKey check means a form resized
    ''' many times before the flush is stored once.
    ''' </summary>
    Public Sub SkinnedForm_Resize(sender As Object, e As System.EventArgs)
        If bufferFormRefresh Then
            If Not _formRegistry.ContainsKey(DirectCast(sender, Form).Handle.ToInt64) Then
                _formRegistry.Add(DirectCast(sender, Form).Handle.ToInt64, DirectCast(sender, Form))
            End If
        Else
            sender.Refresh()
        End If

    End Sub


    ''' <summary>
    ''' After this call buffering is off, so later resizes refresh at once until something sets
    ''' bufferFormRefresh again.
    ''' </summary>
    Public Sub doSkinnedForm_Resize()
        bufferFormRefresh = False
        For Each F As Form In _formRegistry.Values
            F.Refresh()
        Next
        _formRegistry.Clear()

    End Sub

    ''' <summary>
    ''' Only a ToolStripButton gets its color back. The saved color sits on the owner, so all
    ''' buttons on one strip share a single slot.
    ''' </summary>
    Public Sub HandleToolStripButtonMouseLeave(Sender As Object, E As EventArgs)
        Dim c As Drawing.Color

        If TypeOf Sender Is ToolStripButton Then
            c = CType(Sender.ForeColor, Drawing.Color)

            Dim f As Color = CType(Sender.ImageTransparentColor, Color)

            Dim A As ToolStripButton = CType(Sender, ToolStripButton)
            Sender.ForeColor = A.Owner.Tag
            A = Nothing
        End If
    End Sub

    Public Sub HandleToolStripButtonMouseEnter(Sender As Object, E As EventArgs)
        Dim c As Color

        ' Buttons keep their old color on the owner strip, while text boxes and other items keep
        ' it in their own Tag. Each then turns black. A text box also copies its old color into
        ' ImageTransparentColor.
        If TypeOf Sender Is ToolStripButton Or TypeOf Sender Is ToolStripDropDownButton Then
            Dim fg As Color = CType(Sender.ForeColor, Color)
            Dim FF As Color = CType(Sender.ImageTransparentColor, Color)
            CType(Sender, ToolStripItem).Owner.Tag = Sender.ForeColor
            Sender.ForeColor = Color.Black
        ElseIf TypeOf Sender Is ToolStripTextBox Then
            c = CType(Sender.ForeColor, Color)
            Dim FF As Color = CType(Sender.ImageTransparentColor, Color)
            Sender.Tag = Sender.ForeColor
            Sender.ForeColor = Color.Black
            Sender.ImageTransparentColor = c
        Else
            ' Other item types are handled through late binding, and a member that is missing
            ' raises an error that is ignored here.
            Try
                Dim fg As Color = CType(Sender.ForeColor, Color)
                Dim FF As Color = CType(Sender.ImageTransparentColor, Color)
                Sender.Tag = Sender.ForeColor
                Sender.ForeColor = Color.Black
            Catch ex As Exception
            End Try
        End If

    End Sub

    Public Sub DoformBorder(Item As Form, AddResize As Boolean)

        ' The title panel takes its colors from the theme, or red where _borderEnabled is set.
        Dim tabPnl As ucTopPanel2 = New ucTopPanel2(Item, DisplayStyle = clsSkin2.eThemeDisplayStyle.Material)

        If DisplayStyle = clsSkin2.eThemeDisplayStyle.Material Then
            Item.Padding = New Padding(2, 2, 2, 2)
            tabPnl.Padding = New Padding(0)
        End If

        tabPnl.Dock = DockStyle.Top
        tabPnl.pnlctl.Font = CurrentTheme.FormTitle.ItemFont
        tabPnl.pnlctl.Padding = New Padding(3, 3, 3, 5)

        tabPnl.lblcaption.Text = Item.Text

        If _borderEnabled Then
            tabPnl.lblcaption.BackColor = Color.Red
        Else
            tabPnl.lblcaption.BackColor = CurrentTheme.FormTitle.BackColor
        End If

        tabPnl.ForeColor = CurrentTheme.FormTitle.ForeColor
        tabPnl.picClose.ForeColor = CurrentTheme.FormTitle.ForeColor
        tabPnl.pnlctl.ForeColor = CurrentTheme.FormTitle.ForeColor
        tabPnl.lblcaption.ForeColor = CurrentTheme.FormTitle.ForeColor

        If _borderEnabled Then
            tabPnl.pnlctl.BackColor = Color.Red
        Else
            tabPnl.pnlctl.BackColor = CurrentTheme.FormBody.BackColor
        End If
        tabPnl.pnlctl.ForeColor = CurrentTheme.FormTitle.ForeColor

        If _borderEnabled Then
            tabPnl.picClose.BackColor = Color.Red
        Else
            tabPnl.picClose.BackColor = CurrentTheme.FormBody.BackColor
        End If

        ' Every existing control moves down by the panel height plus 3 so that it clears the title
        ' bar. For example, with a 30-pixel panel nwh is 33, so a control at Top 10 moves to 43
        ' and one at Top -5 lands at 33.
        Dim nwh As Integer = tabPnl.Height + 3
        For Each ctl As Control In Item.Controls
            If ctl.Top >= 0 Then
                ctl.Top += nwh
            Else
                ctl.Top = nwh
            End If
        Next

        ' The form grows by the same offset so that its content keeps its original room.
        Dim i As Integer = Item.Height
        i += nwh
        If i > Item.MinimumSize.Height And Not Item.MaximumSize.Height = 0 Then
            Item.Height = i
        Else
            Item.Height = i
        End If

        ' The caption follows later changes to Item.Text through the panel's TitleChanged handler.
        RemoveHandler Item.TextChanged, AddressOf tabPnl.TitleChanged
        AddHandler Item.TextChanged, AddressOf tabPnl.TitleChanged

        ' The panel is added after the shift loop so that it is not pushed down along with the
        ' other controls.
        Item.Controls.Add(tabPnl)
        Item.Height = Item.Height + 5
        Item.Width = Item.Width + 5

        Dim c As clsSkin2.ethemeColors = GetDefaultColors()

        If c.ToString.StartsWith("") Then
            Item.Padding = New Padding(2, 2, 2, 2)
            tabPnl.Padding = New Padding(0)
            If tabPnl.picClose.Visible Then
                tabPnl.picClose.Height = 20
            End If
        End If

        ' Resize handlers are attached only when the caller asks for them.
        If AddResize Then
            AddResizeHandlers(Item)
        End If

    End Sub

End Class
End Namespace
