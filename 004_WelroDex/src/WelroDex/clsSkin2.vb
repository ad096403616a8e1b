' Builds and holds the colour themes used to skin the application's forms. LoadColorRanges fills
' ColorRanges with base colours for each theme, and BuildColorSchemes turns each range into a
' clTheme through BuildTheme. The constructor then selects the active theme through
' CurrentThemeEnum, so the themes must exist before one is selected. BuildTheme derives each
' control's attributes by cloning ones built earlier, which fixes the order it builds them in.
' Shared helpers make fonts, lighten colours, and cast loosely typed objects to reach theme ranges
' and parts of a card control.
Imports WelroDex.Cloud.Session

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices


Namespace WelroDex
<Serializable()> _
Partial Public Class clsSkin2
#Region "Variables"
    Private _borderWidth As Integer = 8
    ''' <summary>
    ''' Initialised from _borderWidth, so it starts at 8, because field initialisers run in
    ''' declaration order.
    ''' </summary>
    Private _activeBorderWidth As Integer = _borderWidth
    Private _hitTestOffset As Integer = -3
    Private _borderEnabled As Boolean = False
    ''' <summary>
    ''' Set together with _activeColorScheme by the CurrentThemeEnum setter; CurrentTheme does not
    ''' read this cached value but looks the theme up again.
    ''' </summary>
    Private _currentThemeData As clTheme
    Private _activeColorScheme As ethemeColors
#End Region
    Public DisplayStyle As eThemeDisplayStyle = eThemeDisplayStyle.Metro
    Public ThisForm As Form
    ''' <summary>
    ''' Stays Nothing until BuildColorSchemes runs; once it is set, later calls to BuildColorSchemes
    ''' leave the themes as they are.
    ''' </summary>
    Public ColorSchemes As clUnSortedList(Of ethemeColors, clTheme) = Nothing
    ''' <summary>
    ''' Filled by LoadColorRanges and read by BuildTheme; its keys decide which themes ColorSchemes
    ''' will hold.
    ''' </summary>
    Friend ColorRanges As New clUnSortedList(Of ethemeColors, clThemeColorRanges)

    Public bufferFormRefresh As Boolean = True

    Private _formRegistry As New SortedList(Of Long, Form)
    Private _resizeDirection As ResizeDirection = ResizeDirection.None
    Friend Shared Instance As clsSkin2

    ''' <summary>
    ''' Win32 call that releases the mouse capture held by a window of the calling thread.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="ReleaseCapture")> _
    Public Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' Win32 SendMessage, declared with integer wParam and lParam; it returns only after the target
    ''' window has handled the message.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    Public ReadOnly Property CurrentTheme() As clTheme
        Get
            ' Looked up in ColorSchemes on every read rather than taken from _currentThemeData.
            Return ColorSchemes(_activeColorScheme)
        End Get
    End Property

    Public Property CurrentThemeEnum() As ethemeColors
        Get
            Return _activeColorScheme
        End Get
        Set(ByVal value As ethemeColors)
            _activeColorScheme = value
            ' Indexes ColorSchemes, so this setter needs BuildColorSchemes to have run first.
            _currentThemeData = ColorSchemes(_activeColorScheme)
        End Set
    End Property

    Public Shared Function AdjustColor(ByVal FromColor As Color, Optional ByVal PercentageAdjustment As Double = 0.3) As Color
        Dim mModifier As Double, tHLS As HlsColor
        tHLS = New HlsColor() : tHLS.Color = FromColor
        mModifier = PercentageAdjustment
        ' Each channel is scaled by 1 + PercentageAdjustment and capped at 255. With the default
        ' 0.3, a channel of 100 becomes 130, while 200 would reach 260 and is set to 255.
        If tHLS.Blue + tHLS.Blue * mModifier > 255 Then tHLS.Blue = 255.0 Else tHLS.Blue += tHLS.Blue * mModifier
        If tHLS.Red + tHLS.Red * mModifier > 255 Then tHLS.Red = 255.0 Else tHLS.Red += tHLS.Red * mModifier
        If tHLS.Green + tHLS.Green * mModifier > 255 Then tHLS.Green = 255.0 Else tHLS.Green += tHLS.Green * mModifier
        Return tHLS.Color
    End Function

    Private Sub LoadColorRanges()
        With Me.ColorRanges
            ' Cleared first so that a repeated call starts from an empty list and does not add the
            ' same keys again.
            .Clear()
            .Add(ethemeColors.Teal, New clThemeColorRanges(ethemeColors.Teal, "#544FE4", "#6D7CE6"))
            .Add(ethemeColors.DarkPurple, New clThemeColorRanges(ethemeColors.DarkPurple, "#5023A8", "#681CBD"))
            .Add(ethemeColors.SkyBlue, New clThemeColorRanges(ethemeColors.SkyBlue, "#11759c", ""))
            .Add(ethemeColors.DarkGreen, New clThemeColorRanges(ethemeColors.DarkGreen, "#106E46", ""))
            .Add(ethemeColors.Darken, New clThemeColorRanges(ethemeColors.Darken, "#2D2D2D", ""))
            .Add(ethemeColors.DarkBlue, New clThemeColorRanges(ethemeColors.DarkBlue, "#13518D", ""))
            .Add(ethemeColors.Grey, New clThemeColorRanges(ethemeColors.Grey, "#6D6D6D", ""))
            .Add(ethemeColors.DarkGrey, New clThemeColorRanges(ethemeColors.DarkGrey, "#313131", ""))

            ' The eight ranges above are always added. These four, which take five colours each,
            ' are added only when a debugger is attached, when the session user name matches, or
            ' when the session's active colour value compares above 8.
            If (Debugger.IsAttached OrElse (Not modSession.Username Is Nothing AndAlso _
                modSession.Username = "Mike")) Or GetDefaultColors() > 8 Then
                .Add(ethemeColors.LightBlue, New clThemeColorRanges(ethemeColors.LightBlue, "#6599FF", "#6599FF", ColorTranslator.ToHtml(Color.White), "#80AEFF", "#6599FF"))
                .Add(ethemeColors.LightGreen, New clThemeColorRanges(ethemeColors.LightGreen, "#2fba86", "#2fba86", ColorTranslator.ToHtml(Color.White), "#256E50", "#6599FF"))
                .Add(ethemeColors.LightPurple, New clThemeColorRanges(ethemeColors.LightPurple, "#CD4AF7", "#CD4AF7", "#681CBD", "#D979FF", "#6599FF"))
                .Add(ethemeColors.LightRed, New clThemeColorRanges(ethemeColors.LightRed, "#E34234", "#E34234", "#681CBD", "#F55851", "#6599FF"))
            End If
        End With
    End Sub

    Public Shared Function MakeFont( _
        ByVal Size As Double, _
        ByVal Bold As FontStyle, _
        ByVal Italic As FontStyle, _
        Optional ByVal FontName As String = "") As Font
        Dim mFontName As String
        mFontName = FontName
        ' An empty or omitted font name falls back to Segoe UI.
        If mFontName = "" Then mFontName = "Segoe UI"
        ' Bold and Italic are FontStyle flags added together, so Bold plus Italic gives 1 + 2 = 3,
        ' a bold italic font, and Regular (0) adds nothing.
        Return New Font(mFontName, Size, Bold + Italic, GraphicsUnit.Point)
    End Function
    Public Function CloneClThemeAttributes( _
    ByVal FromObject As clThemeAttributes
    ) As clThemeAttributes
        Dim mTo As New clThemeAttributes()
        With mTo
            .BackColor = FromObject.BackColor
            .DisabledForeColor = FromObject.DisabledForeColor
            .FocusBackColor = FromObject.FocusBackColor
            .FocusForeColor = FromObject.FocusForeColor
            .ForeColor = FromObject.ForeColor
            .HoverBackColor = FromObject.HoverBackColor
            .HoverForeColor = FromObject.HoverForeColor
            .SelectionBackColor = FromObject.SelectionBackColor
            .SelectionForeColor = FromObject.SelectionForeColor
            ' A missing source font leaves ItemFont unassigned. Otherwise a new Font is made with
            ' the same family, size and style, so the clone does not share the source's Font
            ' instance.
            If FromObject.ItemFont Is Nothing Then

            Else
                .ItemFont = New Font(FromObject.ItemFont, FromObject.ItemFont.Style)
            End If
        End With
        Return mTo
    End Function

    Private Function BuildTheme(ByVal ThemeColor As ethemeColors) As clTheme
        Dim mResult As clTheme
        ' NoTheme has no colour range, so no theme object is built for it.
        If ThemeColor = ethemeColors.NoTheme Then
            mResult = Nothing
        Else
            Dim mTheme As New clTheme(ThemeColor)
            Dim mRanges As clThemeColorRanges = ColorRanges(ThemeColor)
            Dim isMaterial As Boolean = DisplayStyle = eThemeDisplayStyle.Material
            With mTheme
                ' FormBody is built first because most of the later attributes are cloned from it.
                .FormBody = New clThemeAttributes(mRanges)
                .FormBody.ForeColor = GetFormForeColor(mRanges)
                .FormBody.ItemFont = MakeFont(8.5, FontStyle.Regular, FontStyle.Regular)
                .FormTitle = CloneClThemeAttributes(.FormBody)
                .FormTitle.BackColor = mRanges.FormTitleBackColor
                .FormTitle.ForeColor = GetFormTitleForeColor(mRanges)
                ' The title gets a larger 14 point font, while the body uses 8.5 point.
                .FormTitle.ItemFont = MakeFont(14, FontStyle.Regular, FontStyle.Regular)
                .AllOthers = CloneClThemeAttributes(.FormBody)
                .Label = CloneClThemeAttributes(.FormBody)
                .Label.BackColor = Color.Transparent
                .Button = CloneClThemeAttributes(.FormBody)
                With .Button
                    ' FormTitle must be complete before this, since the button's hover colours
                    ' copy the title's colours.
                    .HoverBackColor = mTheme.FormTitle.BackColor
                    .HoverForeColor = mTheme.FormTitle.ForeColor
                    ' Only the Material display style overrides the button text colour, which is
                    ' why DisplayStyle has to be set before the themes are built.
                    If isMaterial Then .ForeColor = Color.Black
                End With
                .TextBox = CloneClThemeAttributes(.FormBody)
                With .TextBox
                    .BackColor = mRanges.InputFieldColor
                    .ForeColor = mRanges.InputTextColor
                End With
                .Panel = CloneClThemeAttributes(.FormBody)
                ' Cloned from Panel, so any later change made to Panel before this line would
                ' carry over to GroupBox.
                .GroupBox = CloneClThemeAttributes(.Panel)
                ' The toolstrip takes the title colours but the body's 8.5 point font, not the
                ' title's 14 point font.
                .Toolstrip = CloneClThemeAttributes(.FormTitle)
                .Toolstrip.ItemFont = mTheme.FormBody.ItemFont
                .CheckBox = CloneClThemeAttributes(.FormBody)
                ' Cloned from Label, so the link label inherits its transparent background.
                .LinkLabel = CloneClThemeAttributes(.Label)
                ' Cloned from TextBox for the input field colours; selection then takes the title
                ' colours. TreeView clones this result and inherits both.
                .ListBox = CloneClThemeAttributes(.TextBox)
                With .ListBox
                    .SelectionBackColor = mTheme.FormTitle.BackColor
                    .SelectionForeColor = mTheme.FormTitle.ForeColor
                End With
                .TreeView = CloneClThemeAttributes(.ListBox)
            End With
            mResult = mTheme
        End If
        Return mResult
    End Function

    Private Sub BuildColorSchemes()
        LoadColorRanges()
        ' LoadColorRanges runs on every call, but the themes are built only when ColorSchemes is
        ' still Nothing.
        If ColorSchemes Is Nothing Then
            ColorSchemes = New clUnSortedList(Of ethemeColors, clTheme)()
            For Each mColor As ethemeColors In ColorRanges.Keys
                ColorSchemes.Add(mColor, BuildTheme(mColor))
            Next
        End If
    End Sub

    ''' <summary>
    ''' DisplayStyle is assigned before the themes are built, so BuildTheme sees the argument.
    ''' </summary>
    Public Sub New(ByVal ThisTheme As ethemeColors, ByVal DisplayStyle As eThemeDisplayStyle, Optional ByVal isModifying As Boolean = False)
        Me.DisplayStyle = DisplayStyle
        BuildColorSchemes()
        ' Runs after BuildColorSchemes because the setter indexes ColorSchemes.
        CurrentThemeEnum = ThisTheme
        ThisForm = Nothing
        _borderEnabled = isModifying
    End Sub

    Public Sub SkinFormPlain()
    End Sub

    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetFormForeColor(ByVal target As Object) As Color
        ' DirectCast throws InvalidCastException when target is not a clThemeColorRanges.
        ' GetFormTitleForeColor below follows the same rule.
        Return DirectCast(target, clThemeColorRanges).FormForeColor
    End Function

    Friend Shared Function GetFormTitleForeColor(ByVal target As Object) As Color
        Return DirectCast(target, clThemeColorRanges).FormTitleForeColor
    End Function

    Friend Shared Function GetHeaderLabel(ByVal target As Object) As Object
        ' DirectCast requires an ImageCardControl, and the card helpers further down cast in the
        ' same way.
        Return DirectCast(target, ImageCardControl).lblHeader
    End Function

    Friend Shared Function GetHolderPanel(ByVal target As Object) As Object
        Return DirectCast(target, ImageCardControl).pnlholder
    End Function

    Friend Shared Function GetMemberName(ByVal target As Object) As Object
        ' Gives the member's name for any MemberInfo, such as a property, method or field.
        Return DirectCast(target, Reflection.MemberInfo).Name
    End Function

    ' Helpers for the skinning code.

    ''' <summary>The colour theme active in this session (NoTheme when none is chosen).</summary>
    Private Shared Function GetDefaultColors() As ethemeColors
        Return Helpers2.SkinModule.ReadActiveColors()
    End Function

    Friend Shared Function GetLeftPanel(ByVal card As Object) As Object
        Return DirectCast(card, ImageCardControl).lhspanel
    End Function

    Friend Shared Function GetLeftHeader(ByVal card As Object) As Object
        Return DirectCast(card, ImageCardControl).lhsHEader
    End Function

    Friend Shared Function GetRightPanel(ByVal card As Object) As Object
        Return DirectCast(card, ImageCardControl).rhsPanel
    End Function

    ''' <summary>Where the pointer is, which is on the screen the menu form is opened from.</summary>
    Private Shared Function GetHostValue() As Point
        Return Cursor.Position
    End Function

    Private Shared Function GetScreen(ByVal location As Point) As Screen
        ' Given GetHostValue, this yields the display that contains the mouse pointer.
        Return Screen.FromPoint(location)
    End Function

    ''' <summary>The pointer shown over a hovered material button (MouseLeave puts back the default).</summary>
    Private Shared Function GetCurrentState() As Cursor
        Return Cursors.Hand
    End Function
End Class

End Namespace
