' Supplies theme colour data and a tool strip renderer for skinned forms. clThemeColorRanges takes
' a base colour and an optional light colour as HTML colour strings and derives whichever one is
' missing. Its form and title colour properties return a stored override once a setter has run;
' otherwise they fall back to dark-theme or light-theme defaults. clTheme groups one attribute set
' per kind of control. SkinRenderer paints tool strips from its owner theme's FormTitle colours,
' reading them again on every paint call.
Namespace WelroDex
Partial Public Class clsSkin2

    Partial Public Class clTheme
        ''' <summary>
        ''' Each attribute set is created along with the theme, so none of these fields starts as
        ''' Nothing.
        ''' </summary>
        Public FormBody As New clThemeAttributes
        Public FormTitle As New clThemeAttributes
        Public TextBox As New clThemeAttributes
        Public Panel As New clThemeAttributes
        Public Button As New clThemeAttributes
        Public Label As New clThemeAttributes
        Public LinkLabel As New clThemeAttributes
        Public ListBox As New clThemeAttributes
        Public TreeView As New clThemeAttributes
        Public CheckBox As New clThemeAttributes
        Public GroupBox As New clThemeAttributes
        Public Toolstrip As New clThemeAttributes
        Public AllOthers As New clThemeAttributes

        ''' <summary>
        ''' With no argument the theme records NoTheme.
        ''' </summary>
        Public Sub New()
            ThemeEnum = ethemeColors.NoTheme
        End Sub

        Public Sub New(ByVal ThemeColor As ethemeColors)
            ThemeEnum = ThemeColor
        End Sub
    End Class

    <Serializable()>
    Partial Public Class clThemeColorRanges
        Partial Public Class clRangeOverRides
            ''' <summary>
            ''' IsSet decides whether UseColor replaces the theme-derived colour; when IsSet is
            ''' False, UseColor is left at its default value.
            ''' </summary>
            Public IsSet As Boolean
            Public UseColor As Color

            ''' <summary>No override.</summary>
            Public Sub New()
                Me.New(Color.Transparent)
            End Sub

            Public Sub New(ByVal WhichColor As Color)
                ' Transparent acts as the "no override" marker, so passing Color.Transparent gives
                ' an unset override rather than a transparent colour.
                If WhichColor <> Color.Transparent Then
                    IsSet = True
                    UseColor = WhichColor
                Else
                    IsSet = False
                End If
            End Sub
        End Class

        Private _titleBackShade As Color
        Private _baseColor As Color
        Private _lightColor As Color
        Private _lighterColor As Color
        Public InputFieldColor As Color
        Public InputTextColor As Color
        Private _baseColorName As String
        Private _lightColorName As String
        Public mwhite As Color
        Public ThemeEnum As ethemeColors
        ''' <summary>
        ''' Any enum name that does not begin with lowercase "light" counts as dark, so NoTheme is
        ''' treated as a dark theme. The comparison is case-sensitive.
        ''' </summary>
        Public ReadOnly Property IsDarkTheme As Boolean
            Get
                Return Not ThemeEnum.ToString.StartsWith("light")
            End Get
        End Property
        ''' <summary>
        ''' Once set, the override wins for the rest of the object's life, because nothing shown
        ''' clears IsSet. Unset, dark themes use the base colour and light themes use the title
        ''' shade derived from it.
        ''' </summary>
        Public Property FormTitleBackColor As Color
            Set(value As Color)
                FormTitleBackColorOR.IsSet = True
                FormTitleBackColorOR.UseColor = value
            End Set
            Get
                If Not FormTitleBackColorOR.IsSet Then
                    If IsDarkTheme Then
                        Return _baseColor
                    Else
                        Return _titleBackShade
                    End If
                Else
                    Return FormTitleBackColorOR.UseColor
                End If
            End Get
        End Property
        ''' <summary>
        ''' The three-argument constructor creates this holder. The setter writes into it, so it
        ''' must exist before any override is assigned.
        ''' </summary>
        Private FormTitleBackColorOR As clRangeOverRides
        ''' <summary>
        ''' Without an override, title text is White on dark themes and black on light themes.
        ''' </summary>
        Public Property FormTitleForeColor As Color
            Set(value As Color)
                FormTitleForeColorOR.IsSet = True
                FormTitleForeColorOR.UseColor = value
            End Set
            Get
                If Not FormTitleForeColorOR.IsSet Then
                    If IsDarkTheme Then
                        Return White
                    Else
                        Return Color.Black
                    End If
                Else
                    Return FormTitleForeColorOR.UseColor
                End If
            End Get
        End Property

        Private FormTitleForeColorOR As clRangeOverRides
        ''' <summary>
        ''' Dark themes put the light colour behind form content, and light themes put the base
        ''' colour there. For example, a dark theme built from a base colour alone gets a background
        ''' equal to the base adjusted by +0.3.
        ''' </summary>
        Public Property FormBackColor As Color
            Set(value As Color)
                FormBackColorOR.IsSet = True
                FormBackColorOR.UseColor = value
            End Set
            Get
                If Not FormBackColorOR.IsSet Then
                    If IsDarkTheme Then
                        Return _lightColor
                    Else
                        Return _baseColor
                    End If
                Else
                    Return FormBackColorOR.UseColor
                End If
            End Get
        End Property
        Private FormBackColorOR As clRangeOverRides
        Public Property FormForeColor As Color
            Set(value As Color)
                FormForeColorOR.IsSet = True
                FormForeColorOR.UseColor = value
            End Set
            Get
                If Not FormForeColorOR.IsSet Then
                    If IsDarkTheme Then
                        Return White
                    Else
                        Return Color.Black
                    End If
                Else
                    Return FormForeColorOR.UseColor
                End If
            End Get
        End Property
        Private FormForeColorOR As clRangeOverRides
        ''' <summary>
        ''' White comes from the public field mwhite, which the constructor sets to Color.White.
        ''' Changing that field changes the default fore colours of dark themes.
        ''' </summary>
        Public ReadOnly Property White As Color
            Get
                Return mwhite
            End Get
        End Property
        Public Sub New(ByVal ThemeEnum As ethemeColors, ByVal BaseColor As String,
            ByVal FormTitleBackColor As String, ByVal FormTitleForeColor As String,
            ByVal FormBackColor As String, ByVal FormForeColor As String)
            ' Chaining first creates the override holders and the base and light colours, so the
            ' setters below have somewhere to store overrides. An empty argument keeps the theme
            ' default, and a non-empty one is parsed by ColorTranslator.FromHtml, for example
            ' "#202020".
            Me.New(ThemeEnum, BaseColor, "")
            Me.ThemeEnum = ThemeEnum
            If FormTitleBackColor <> "" Then
                Me.FormTitleBackColor = ColorTranslator.FromHtml(FormTitleBackColor)
            End If
            If FormTitleForeColor <> "" Then
                Me.FormTitleForeColor = ColorTranslator.FromHtml(FormTitleForeColor)
            End If
            If FormBackColor <> "" Then
                Me.FormBackColor = ColorTranslator.FromHtml(FormBackColor)
            End If
            If FormForeColor <> "" Then
                Me.FormForeColor = ColorTranslator.FromHtml(FormForeColor)
            End If


        End Sub
        Public Sub New(ByVal ThemeEnum As ethemeColors, ByVal BaseColor As String, Optional ByVal BaseLightColor As String = "")
            FormTitleBackColorOR = New clRangeOverRides
            FormTitleForeColorOR = New clRangeOverRides
            FormBackColorOR = New clRangeOverRides
            FormForeColorOR = New clRangeOverRides

            Me.ThemeEnum = ThemeEnum
            ' The caller's base string is kept as given, before any fallback replaces it.
            _baseColorName = BaseColor
            ' The light colour is checked first. If it is missing, it becomes the base adjusted by
            ' +0.3. The base is derived (light adjusted by -0.3) only when the light colour was
            ' given but the base was empty.
            If BaseLightColor = "" Then
                BaseLightColor = ColorTranslator.ToHtml(AdjustColor(ColorTranslator.FromHtml(BaseColor), +0.3))
            End If
            If BaseColor = "" Then
                BaseColor = ColorTranslator.ToHtml(AdjustColor(ColorTranslator.FromHtml(BaseLightColor), -0.3))
            End If
            ' Unlike _baseColorName, this holds the derived value when the caller passed none.
            _lightColorName = BaseLightColor
            mwhite = Color.White
            _baseColor = ColorTranslator.FromHtml(BaseColor)
            ' The title shade is the base adjusted by -0.45 and serves as the title background for
            ' light themes.
            _titleBackShade = AdjustColor(_baseColor, -0.45)

            _lightColor = ColorTranslator.FromHtml(BaseLightColor)
            _lighterColor = AdjustColor(_lightColor, +0.45)

            ' Input fields follow the system window colours whatever the theme.
            InputFieldColor = SystemColors.Window
            InputTextColor = SystemColors.WindowText

        End Sub
    End Class
    Partial Private Class SkinRenderer
        Inherits Windows.Forms.ToolStripProfessionalRenderer
        ''' <summary>
        ''' Colours are read from this theme on every paint call, so changes to the theme appear at
        ''' the next repaint.
        ''' </summary>
        Private _ownerTheme As clTheme

        Public Sub New(ByVal OwnerTheme As clTheme)
            _ownerTheme = OwnerTheme
        End Sub
        ''' <summary>
        ''' Left empty so that no border is drawn around the strip.
        ''' </summary>
        Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)

        End Sub


        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
            MyBase.OnRenderMenuItemBackground(e)
        End Sub


        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            ' Drop-down buttons keep their own colours. Other items get black text on the title
            ' background while selected, and the title fore colour otherwise, before the base
            ' class draws the text.
            If Not TypeOf e.Item Is ToolStripDropDownButton Then
                If e.Item.Selected Then
                    e.Item.ForeColor = Color.Black
                    e.Item.BackColor = _ownerTheme.FormTitle.BackColor.Value
                Else
                    e.Item.ForeColor = _ownerTheme.FormTitle.ForeColor.Value
                End If
            End If

            MyBase.OnRenderItemText(e)
        End Sub

        ''' <summary>
        ''' Fills the whole strip with the title background instead of calling the base painting.
        ''' The brush is disposed straight after the fill.
        ''' </summary>
        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            Dim br As System.Drawing.SolidBrush

            Dim rect = New Rectangle(Point.Empty, e.ToolStrip.Size)
            br = New SolidBrush(_ownerTheme.FormTitle.BackColor.Value)
            e.Graphics.FillRectangle(br, rect)
            br.Dispose()

        End Sub
        Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            Dim rect = New Rectangle(Point.Empty, e.Item.Size)
            Dim b As System.Drawing.SolidBrush
            ' A selected button swaps roles and uses the title fore colour as its background,
            ' which makes it stand out against the strip.
            If e.Item.Selected Then
                b = New SolidBrush(_ownerTheme.FormTitle.ForeColor.Value)
            Else
                b = New SolidBrush(_ownerTheme.FormTitle.BackColor.Value)
            End If
            e.Graphics.FillRectangle(b, rect)
            b.Dispose()
        End Sub

    End Class
End Class
End Namespace
