' Shows a dialog for picking a colour theme and display style, and returns the choice to the
' caller through public fields. Load fills the list view with one swatch per theme and then skins
' the form. Choosing a theme rebuilds the form's skin right away as a live preview. OK and
' double-click store the selected item's Tag in ReturnTheme and set DialogResult to OK. Close
' instead reloads the active colours.
Imports Helpers2
Imports MessageDialogs

Namespace WelroDex
Public Class SkinPreview

    ''' <summary>
    ''' Holds the selected item's Tag after OK or double-click, or the result of
    ''' SkinModule.ReadActiveColors after Close.
    ''' </summary>
    Public ReturnTheme As clsSkin2.ethemeColors
    ''' <summary>
    ''' Starts with the module's style at construction, so it keeps that style unless OK replaces
    ''' it.
    ''' </summary>
    Public ReturnDisplayStyle As clsSkin2.eThemeDisplayStyle = SkinModule.DisplayStyle
    ''' <summary>
    ''' Set only when the user agrees to switch to the new look, which takes effect only after the
    ''' program restarts.
    ''' </summary>
    Public Closeapp As Boolean = False

    ''' <summary>
    ''' Makes a 64x64 swatch filled with the first colour, with a 34x34 square of the second colour
    ''' placed at 15,15. Because 15+34=49, that leaves a 15-pixel border of the first colour on
    ''' every side. Characters 0-1, 2-3 and 4-5 of each string are used as red, green and blue.
    ''' </summary>
    Public Function getBitmap(ByVal colour1 As String, ByVal colour2 As String) As System.Drawing.Bitmap
        colour1 = colour1.Replace("", "")
        colour2 = colour2.Replace("", "")
        Dim red1 As Integer = CInt("" & colour1.Substring(0, 2))
        Dim green1 As Integer = CInt("" & colour1.Substring(2, 2))
        Dim blue1 As Integer = CInt("" & colour1.Substring(4, 2))
        Dim red2 As Integer = CInt("" & colour2.Substring(0, 2))
        Dim green2 As Integer = CInt("" & colour2.Substring(2, 2))
        Dim blue2 As Integer = CInt("" & colour2.Substring(4, 2))
        Dim bmp As New System.Drawing.Bitmap(64, 64)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        Using br1 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(red1, green1, blue1))
            g.FillRectangle(br1, New System.Drawing.Rectangle(New System.Drawing.Point(0, 0), New System.Drawing.Size(New System.Drawing.Point(64, 64))))
        End Using
        Using br2 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(red2, green2, blue2))
            g.FillRectangle(br2, New System.Drawing.Rectangle(New System.Drawing.Point(15, 15), New System.Drawing.Size(New System.Drawing.Point(34, 34))))
        End Using
        g.Dispose()
        Return bmp
    End Function

#Region "Form load etc"

    Public Sub LoadColorSchemes()
        Dim testskin As New clsSkin2(clsSkin2.ethemeColors.NoTheme, SkinModule.DisplayStyle, False)

        Dim il As New ImageList
        ' The ImageList scales the 64x64 swatches up to 100x100 icons.
        il.ImageSize = New Size(100, 100)
        _lvColors.LargeImageList = il
        _lvColors.View = View.LargeIcon
        Dim t As clsSkin2 = testskin
        ' Any exception silently stops more items from being added, but the radio buttons and the
        ' selection below are still set.
        Try
            Dim s As String = clsSkin2.ethemeColors.Grey.ToString
            Dim s1 As String = System.Drawing.ColorTranslator.ToHtml(t.ColorRanges(clsSkin2.ethemeColors.Grey).FormTitleBackColor)
            Dim s2 As String = System.Drawing.ColorTranslator.ToHtml(t.ColorRanges(clsSkin2.ethemeColors.Grey).FormBackColor)

            il.Images.Add(s, getBitmap(s1, s2))
            ' This first entry is labelled Grey but tagged NoTheme, so choosing it returns
            ' NoTheme.
            _lvColors.Items.Add(New ListViewItem(s, s))
            _lvColors.Items(_lvColors.Items.Count - 1).Tag = clsSkin2.ethemeColors.NoTheme
            ' Adds one entry for each enum value found in ColorRanges. Grey can therefore appear a
            ' second time, this time tagged Grey.
            For Each i As clsSkin2.ethemeColors In [Enum].GetValues(GetType(clsSkin2.ethemeColors))
                If t.ColorRanges.ContainsKey(i) Then
                    s = i.ToString
                    Dim S1a As String = System.Drawing.ColorTranslator.ToHtml(t.ColorRanges(i).FormTitleBackColor)
                    Dim S2a As String = System.Drawing.ColorTranslator.ToHtml(t.ColorRanges(i).FormBackColor)

                    il.Images.Add(s, getBitmap(S1a, S2a))
                    _lvColors.Items.Add(New ListViewItem(s, s))
                    _lvColors.Items(_lvColors.Items.Count - 1).Tag = i
                End If
            Next
        Catch ex As Exception
        End Try

        Select Case SkinModule.DisplayStyle
            Case clsSkin2.eThemeDisplayStyle.Metro
                rdMetro.Checked = True
            Case clsSkin2.eThemeDisplayStyle.Material
                rdAndroid.Checked = True
            Case Else
                radNewLook.Checked = True
        End Select

        ' Selects only the first item whose Tag matches the active colours. If the active colours
        ' are NoTheme, that is the leading Grey-labelled entry.
        For Each itm As ListViewItem In _lvColors.Items
            If itm.Tag = SkinModule.ActiveColors Then
                itm.Selected = True
                Exit For
            End If
        Next

        t = Nothing
    End Sub

    Private Sub SkinPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        radNewLook.Visible = True
        ' The list must be filled before the form is skinned and fitted to the screen.
        LoadColorSchemes()
        Dim frm As System.Windows.Forms.Form = Me
        SkinModule.SkinFormAndFitScreen(frm, True)

    End Sub

#End Region
   

    Private Sub _lvColors_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _lvColors.DoubleClick
        ' Assumes an item is selected.
        Me.ReturnTheme = _lvColors.SelectedItems(0).Tag
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _lvColors_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _lvColors.SelectedIndexChanged

        Dim col As String = clsSkin2.ethemeColors.Grey.ToString
        If _lvColors.SelectedItems.Count = 0 Then Exit Sub
        col = _lvColors.SelectedItems(0).Text
        Dim tg As Object = _lvColors.SelectedItems(0).Tag

        ' Moves the form 20000 pixels off screen during the re-skin and moves it back at the end,
        ' so the rebuild is not seen.
        Me.Top = Me.Top + -20000
        Dim t As New clsSkin2(CType(tg, clsSkin2.ethemeColors), SkinModule.DisplayStyle, False)
        SkinModule.ReadActiveColors()
        Dim c1 As ucTopPanel2
        Dim a As Integer
        Dim H As Integer = 0
        Dim lvHeight As Integer = _lvColors.Height
        ' Removes and disposes the first title panel found, then moves every remaining control up
        ' by its height and shrinks the form by the same amount. This keeps the layout from
        ' growing when SkinFormPlain skins the form again.
        For a = 0 To Me.Controls.Count - 1
            If TypeOf (Me.Controls.Item(a)) Is ucTopPanel2 Then
                H = CType(Me.Controls, System.Windows.Forms.Control.ControlCollection).Item(a).Height
                Dim oldPanel As System.Windows.Forms.Control = Me.Controls.Item(a)
                Me.Controls.RemoveAt(a)
                oldPanel.Dispose()
                Exit For
            End If
        Next
        For x As Integer = 0 To Me.Controls.Count - 1
            Me.Controls.Item(x).Top -= H
        Next
        Me.Height = Me.Height - H
        ' Resets the list height after the shifts, then puts the buttons 10 pixels below the list.
        ' For example, a list with Top 40 and Height 300 gives buttons at 350.
        _lvColors.Height = lvHeight
        butClose.Top = (_lvColors.Top + _lvColors.Height + 10)
        butOk.Top = butClose.Top
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
        t.SkinFormPlain(Me, True, False, False)

        ' Items labelled Grey keep the skin's default colours. For other themes, the last control
        ' is treated as the new title panel and recoloured, and its icons take their parent's
        ' colour so they blend in.
        If col <> clsSkin2.ethemeColors.Grey.ToString Then
            If Me.Controls.Count > 4 Then
                c1 = CType(Me.Controls.Item(Me.Controls.Count - 1), ucTopPanel2)
                c1.pnlctl.BackColor = t.ColorSchemes(CType(tg, clsSkin2.ethemeColors)).FormBody.BackColor
                c1._pnltop.BackColor = t.ColorSchemes(CType(tg, clsSkin2.ethemeColors)).FormTitle.BackColor
                c1.picClose.BackColor = c1.picClose.Parent.BackColor
                c1.picMinimize.BackColor = c1.picMinimize.Parent.BackColor
                c1.picMaximise.BackColor = c1.picMaximise.Parent.BackColor
                c1.picTheme.BackColor = c1.picTheme.Parent.BackColor
                c1 = Nothing
            End If
        End If

        Me.Top = Me.Top + 20000
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        If _lvColors.SelectedItems.Count = 0 Then Exit Sub
        ' Metro is the default. ReturnDisplayStyle stays Metro when the new-look option is chosen.
        ReturnDisplayStyle = clsSkin2.eThemeDisplayStyle.Metro
        If rdAndroid.Checked = True Then
            ReturnDisplayStyle = clsSkin2.eThemeDisplayStyle.Material
        Else
            If radNewLook.Checked = True Then
                ' Cancel is the default button. Settings are read before they are written, so only
                ' UseNewLook changes.
                If MessageBoxCompat.ShowMessage(Me, "Colors wont apply until you close the program. Do you wish to continue?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.OK Then
                    _comodSerialise.ReadMachineSettings()
                    _comodFiles.Machine.UseNewLook = True
                    _comodSerialise.WriteMachineSettings()
                    Me.Close()
                    Closeapp = True
                End If
            End If
        End If
        ' Every path that passes the selection check returns the theme with DialogResult OK, even
        ' after a cancelled new-look prompt.
        Me.ReturnTheme = _lvColors.SelectedItems(0).Tag
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        ' Leaves DialogResult unset, so callers can tell this path apart from OK.
        ReturnTheme = SkinModule.ReadActiveColors()
        Me.Close()
    End Sub

End Class
End Namespace
