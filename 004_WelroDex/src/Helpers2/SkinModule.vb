Imports WelroDex

Namespace Helpers2
''' <summary>
''' The colour theme and display style in force for this session, and the skinning of forms with
''' them through clsSkin2. No theme (NoTheme) leaves forms as designed.
''' </summary>
Public Module SkinModule

    Public Enum MenuStyle
        [Default] = 0
    End Enum

    Public ActiveColors As clsSkin2.ethemeColors = clsSkin2.ethemeColors.NoTheme
    Public DisplayStyle As clsSkin2.eThemeDisplayStyle = clsSkin2.eThemeDisplayStyle.Metro

    Private _lockedControl As Control

    ''' <summary>
    ''' True once a colour theme is chosen, so forms are to be skinned.
    ''' </summary>
    Public ReadOnly Property IsSkinReady As Boolean
        Get
            Return ActiveColors <> clsSkin2.ethemeColors.NoTheme
        End Get
    End Property

    Public Function ReadActiveColors() As clsSkin2.ethemeColors
        Return ActiveColors
    End Function

    ''' <summary>
    ''' The theme to use from here on: the one chosen in this session.
    ''' </summary>
    Public Function ResolveColorScheme() As clsSkin2.ethemeColors
        Return ActiveColors
    End Function

    Private Function CurrentSkin() As clsSkin2
        Return New clsSkin2(ActiveColors, DisplayStyle, False)
    End Function

    ''' <summary>
    ''' Skins the form with the active theme and, with FitScreen, keeps it within the working area
    ''' of its screen.
    ''' </summary>
    Public Sub SkinFormAndFitScreen(ByVal frm As Form, ByVal FitScreen As Boolean)
        If frm Is Nothing Then Exit Sub
        If IsSkinReady Then
            CurrentSkin().SkinFormPlain(frm, True)
        End If
        If FitScreen Then
            Dim area As Rectangle = Screen.FromControl(frm).WorkingArea
            If frm.Width > area.Width Then frm.Width = area.Width
            If frm.Height > area.Height Then frm.Height = area.Height
            If frm.StartPosition = FormStartPosition.Manual Then
                frm.Left = Math.Max(area.Left, Math.Min(frm.Left, area.Right - frm.Width))
                frm.Top = Math.Max(area.Top, Math.Min(frm.Top, area.Bottom - frm.Height))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The colours of the active theme.
    ''' </summary>
    Public Function CreateTheme() As clsSkin2.clTheme
        Return CurrentSkin().CurrentTheme
    End Function

    Public Sub SkinReportsForm(ByVal frm As Form)
        If IsSkinReady Then CurrentSkin().SkinReports(frm)
    End Sub

    Public Sub SkinMenuForm(ByVal frm As Form, ByVal Style As MenuStyle)
        If IsSkinReady Then CurrentSkin().SkinMenuForm(frm, False, CInt(Style))
    End Sub

    ''' <summary>
    ''' Shows the theme chooser; on OK the chosen theme and style become active and the owner's form
    ''' is skinned again. Returns True when a theme was chosen.
    ''' </summary>
    Public Function ShowSkinPreview(ByVal Owner As Control) As Boolean
        Using preview As New SkinPreview
            Dim ownerForm As Form = If(Owner Is Nothing, Nothing, Owner.FindForm())
            If preview.ShowDialog(ownerForm) <> DialogResult.OK Then Return False
            ActiveColors = preview.ReturnTheme
            DisplayStyle = preview.ReturnDisplayStyle
            If ownerForm IsNot Nothing AndAlso Not ownerForm.IsDisposed Then SkinFormAndFitScreen(ownerForm, False)
            Return True
        End Using
    End Function

    Public Function PromptInput(ByVal Prompt As String, ByVal Title As String, ByVal DefaultResponse As String) As String
        Return Interaction.InputBox(Prompt, Title, DefaultResponse)
    End Function

    ''' <summary>
    ''' Holds the layout of the window with this handle while it is restyled; 0 releases the one
    ''' held.
    ''' </summary>
    Public Sub LockWindowUpdate(ByVal hWnd As Integer)
        If _lockedControl IsNot Nothing Then
            _lockedControl.ResumeLayout(True)
            _lockedControl = Nothing
        End If
        If hWnd <> 0 Then
            _lockedControl = Control.FromHandle(New IntPtr(hWnd))
            If _lockedControl IsNot Nothing Then _lockedControl.SuspendLayout()
        End If
    End Sub

End Module
End Namespace
