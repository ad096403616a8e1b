' Applies the current theme to buttons found by walking a control tree recursively, and picks the
' next panel color scheme index. FlattenButtons styles only controls without children, since any
' control that has children is descended into instead. NextPanelColor reads the shared
' ActiveColors, ColorSchemes, ColorRanges and _activeColorScheme values.
Namespace WelroDex
Partial Public Class clsSkin2

#Region "Member Variables"
#End Region


    Public Sub FlattenButtons(ByRef Item As Object)
        ' A control with children is recursed into, so a Button that has child controls is never
        ' styled itself.
        If Item.Controls.Count > 0 Then
            For Each Control As Control In Item.Controls
                FlattenButtons(Control)
            Next
        ElseIf TypeOf (Item) Is Button Then
            With CurrentTheme
                ' Colors are cleared first, then set from the theme once the flat style and font
                ' are in place.
                Item.BackColor = Nothing
                Item.ForeColor = Nothing
                CType(Item, Button).FlatStyle = FlatStyle.Flat
                CType(Item, Button).FlatStyle = FlatStyle.Flat
                ' The font size is read late-bound through CallByName, using a property name from
                ' the string table, and the font is rebuilt as regular.
                CType(Item, Button).Font = MakeFont(CDbl(CallByName(Item.Font, Global.StringTable.StringTable.GetMessageText(30228), CallType.Get)), FontStyle.Regular, FontStyle.Regular, "")
                CType(Item, Button).UseVisualStyleBackColor = True
                Item.BackColor = CurrentTheme.Button.BackColor
                Item.ForeColor = CurrentTheme.Button.ForeColor
                CType(Item, Button).FlatAppearance.BorderColor = CurrentTheme.Button.ForeColor
                CType(Item, Button).FlatAppearance.MouseOverBackColor = CurrentTheme.Button.HoverBackColor
                ' Material style underlines the font and removes the border and hover color,
                ' overriding the values set just above.
                If Helpers2.SkinModule.DisplayStyle = eThemeDisplayStyle.Material Then
                    If CType(Item, Button).Font.Size < 9 Then
                        Dim sFactor As Single = 9.0! / CType(Item, Button).Font.Size
                    End If
                    Dim fLabel As Font = Item.Font
                    Item.Font = New Font(fLabel.FontFamily, fLabel.Size, fLabel.Style Or FontStyle.Underline)
                    CType(Item, Button).FlatAppearance.BorderColor = .FormTitle.BackColor
                    CType(Item, Button).FlatAppearance.BorderSize = 0
                    CType(Item, Button).FlatAppearance.MouseOverBackColor = Color.Transparent
                    AddMaterialHandlers(Item)
                End If
            End With
        End If
    End Sub


    Public Function NextPanelColor(ByVal LastPanelColor As Int32) As ethemeColors
        ' Steps forward and skips the active scheme's index, so with ActiveColors 3 and input 2,
        ' index 3 is skipped and 4 is used.
        LastPanelColor += 1
        If LastPanelColor = Helpers2.SkinModule.ActiveColors Then LastPanelColor += 1
        'make sure we are in range
        If LastPanelColor > ColorSchemes.Count - 1 Then
            LastPanelColor = 0
        ElseIf ColorRanges(_activeColorScheme).IsDarkTheme Then
            If Not ColorRanges(CType(LastPanelColor, ethemeColors)).IsDarkTheme Then LastPanelColor = 0
        End If
        Dim panelRange As clThemeColorRanges = ColorRanges(CType(LastPanelColor, ethemeColors))
        Return CType(LastPanelColor, ethemeColors)
    End Function

End Class
End Namespace
