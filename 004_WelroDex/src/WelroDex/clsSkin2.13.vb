' Holds the per-item colors and font that a skin applies, and classifies a theme as dark or light.
' Each color is kept as a nullable value, so an unset color can be told apart from a chosen one.
' Each color also has a paired string property that converts to and from HTML color text through
' ColorTranslator, so the values can round-trip through text. Instances start empty, take only the
' form fore and back colors from a color range, or take all eight colors and the font at once. The
' dark-theme check reads only the name of the theme enum value.
Option Explicit On
Imports WelroDex.Win32
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Windows.Forms.Design
Imports Microsoft.VisualBasic.Devices
Imports System.ServiceModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection.Assembly
Namespace WelroDex
Partial Public Class clsSkin2

        ''' <summary>
        ''' Marked serializable so that instances, including their font and nullable colors, can
        ''' pass through binary serialization field by field.
        ''' </summary>
        <Serializable()> _
        Public Class clThemeAttributes

            ''' <summary>
            ''' No font is created here, so this stays Nothing until a constructor or the setter
            ''' supplies one.
            ''' </summary>
            Private _itemFont As Font
            ''' <summary>
            ''' An empty nullable (Nothing) marks a color the theme leaves unset; the same holds for
            ''' the seven color fields that follow.
            ''' </summary>
            Private _backColor As Nullable(Of Color)
            Private _foreColor As Nullable(Of Color)
            Private _focusBackColor As Nullable(Of Color)
            Private _focusForeColor As Nullable(Of Color)
            Private _hoverBackColor As Nullable(Of Color)
            Private _hoverForeColor As Nullable(Of Color)
            Private _selectionBackColor As Nullable(Of Color)
            Private _selectionForeColor As Nullable(Of Color)

            ''' <summary>
            ''' Unlike the other colors, this is a public non-nullable field that always has a value
            ''' and starts as gray; no constructor here changes it.
            ''' </summary>
            Public DisabledForeColor As Color = Color.Gray


#Region "properties"


            Public Property BackColor As Nullable(Of Color)
                Get
                    Return _backColor
                End Get
                Set(value As Nullable(Of Color))
                    _backColor = value
                End Set
            End Property
            ''' <summary>
            ''' Text view of BackColor; each of the other Str properties follows the same pattern
            ''' for its own color.
            ''' </summary>
            Public Property BackColorStr As String
                Get
                    ' Reading needs BackColor to hold a value, because Value on an empty nullable
                    ' throws InvalidOperationException. Only red, green and blue reach the text,
                    ' so alpha is dropped: a color built from 255, 0, 0 reads back as "#FF0000",
                    ' while a known named color reads back as its name.
                    Return ColorTranslator.ToHtml(BackColor.Value)
                End Get
                Set(value As String)
                    ' The VB = comparison treats Nothing as equal to "", so both a null and an
                    ' empty string clear the color instead of reaching FromHtml.
                    If value = "" Then
                        BackColor = Nothing
                    Else
                        ' FromHtml accepts forms such as "#FF0000" or a color name. Text it cannot
                        ' parse raises an exception before the assignment, so the previous color
                        ' is kept.
                        BackColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property

            Public Property ForeColor As Nullable(Of Color)
                Get
                    Return _foreColor
                End Get
                Set(value As Nullable(Of Color))
                    _foreColor = value
                End Set
            End Property
            ''' <summary>
            ''' Same text conversion as BackColorStr, applied to ForeColor; reading it throws while
            ''' ForeColor is unset.
            ''' </summary>
            Public Property ForeColorStr As String
                Get
                    Return ColorTranslator.ToHtml(ForeColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        ForeColor = Nothing
                    Else
                        ForeColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' The selection, focus and hover colors are independent of one another and of
            ''' BackColor and ForeColor; nothing here derives one from another or falls back to a
            ''' default.
            ''' </summary>
            Public Property SelectionBackColor As Nullable(Of Color)
                Get
                    Return _selectionBackColor
                End Get
                Set(value As Nullable(Of Color))
                    _selectionBackColor = value
                End Set
            End Property
            Public Property SelectionBackColorStr As String
                Get
                    Return ColorTranslator.ToHtml(SelectionBackColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        SelectionBackColor = Nothing
                    Else
                        SelectionBackColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            Public Property SelectionForeColor As Nullable(Of Color)
                Get
                    Return _selectionForeColor
                End Get
                Set(value As Nullable(Of Color))
                    _selectionForeColor = value
                End Set
            End Property
            Public Property SelectionForeColorStr() As String
                Get
                    Return ColorTranslator.ToHtml(SelectionForeColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        SelectionForeColor = Nothing
                    Else
                        SelectionForeColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            Public Property FocusBackColor As Nullable(Of Color)
                Get
                    Return _focusBackColor
                End Get
                Set(value As Nullable(Of Color))
                    _focusBackColor = value
                End Set
            End Property
            Public Property FocusBackColorStr As String
                Get
                    Return ColorTranslator.ToHtml(FocusBackColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        FocusBackColor = Nothing
                    Else
                        FocusBackColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            Public Property FocusForeColor As Nullable(Of Color)
                Get
                    Return _focusForeColor
                End Get
                Set(value As Nullable(Of Color))
                    _focusForeColor = value
                End Set
            End Property
            Public Property FocusForeColorStr() As String
                Get
                    Return ColorTranslator.ToHtml(FocusForeColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        FocusForeColor = Nothing
                    Else
                        FocusForeColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            Public Property HoverBackColor As Nullable(Of Color)
                Get
                    Return _hoverBackColor
                End Get
                Set(value As Nullable(Of Color))
                    _hoverBackColor = value
                End Set
            End Property
            Public Property HoverBackColorStr() As String
                Get
                    Return ColorTranslator.ToHtml(HoverBackColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        HoverBackColor = Nothing
                    Else
                        HoverBackColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            Public Property HoverForeColor As Nullable(Of Color)
                Get
                    Return _hoverForeColor
                End Get
                Set(value As Nullable(Of Color))
                    _hoverForeColor = value
                End Set
            End Property
            ''' <summary>
            ''' Last of the eight string wrappers; like the rest, it clears its color on Nothing or
            ''' empty text and needs a color to be set before it can be read.
            ''' </summary>
            Public Property HoverForeColorStr() As String
                Get
                    Return ColorTranslator.ToHtml(HoverForeColor.Value)
                End Get
                Set(value As String)
                    If value = "" Then
                        HoverForeColor = Nothing
                    Else
                        HoverForeColor = ColorTranslator.FromHtml(value)
                    End If
                End Set
            End Property
            ''' <summary>
            ''' The setter stores the Font reference it is given, and Nothing is accepted.
            ''' </summary>
            Public Property ItemFont As Font
                Get
                    Return _itemFont
                End Get
                Set(value As Font)
                    _itemFont = value
                End Set
            End Property


            ''' <summary>
            ''' Creates an empty clThemeAttributes.  
            ''' </summary>
            Public Sub New()
            End Sub


            ''' <summary>
            ''' Creates a clThemeAttributes specific to a clThemeColorRange
            ''' </summary>
            ''' <param name="BaseColorRange"></param>
            ''' <remarks></remarks>
            Public Sub New(ByVal BaseColorRange As clThemeColorRanges)

                ' BaseColorRange must not be Nothing, since its members are read directly. Only
                ' the form fore and back colors are taken from it; the focus, hover and selection
                ' colors and the font remain Nothing.
                ForeColor = BaseColorRange.FormForeColor

                BackColor = BaseColorRange.FormBackColor

            End Sub


            ''' <summary>
            ''' Every argument is assigned through its property, so passing Nothing for any color
            ''' leaves that state unset.
            ''' </summary>
            Public Sub New(ByVal ItemBackColor As Nullable(Of Color), ByVal ItemForeColor As Nullable(Of Color), ByVal ItemFocusBackColor As Nullable(Of Color), ByVal ItemFocusForeColor As Nullable(Of Color), ByVal ItemHoverBackColor As Nullable(Of Color), ByVal ItemHoverForeColor As Nullable(Of Color), ByVal ItemSelectionBackColor As Nullable(Of Color), ByVal ItemSelectionForeColor As Nullable(Of Color), ByVal ItemFont As Font)
                BackColor = ItemBackColor
                ForeColor = ItemForeColor
                FocusBackColor = ItemFocusBackColor
                FocusForeColor = ItemFocusForeColor
                HoverBackColor = ItemHoverBackColor
                HoverForeColor = ItemHoverForeColor
                SelectionBackColor = ItemSelectionBackColor
                SelectionForeColor = ItemSelectionForeColor
                ' Me is required because the parameter ItemFont shadows the property of the same
                ' name; without it the parameter would be assigned to itself and the font would
                ' stay Nothing.
                Me.ItemFont = ItemFont
            End Sub


#End Region

        End Class
        Partial Public Class clTheme

            ''' <summary>
            ''' Public field whose enum name alone decides IsDarkTheme.
            ''' </summary>
            Public ThemeEnum As ethemeColors

            Public ReadOnly Property IsDarkTheme As Boolean
                Get
                    ' Every value whose name does not begin with "Theme_light" counts as dark. For
                    ' example, a value named "Theme_light" plus any suffix gives False, while one
                    ' named "Theme_dark" gives True. StartsWith here is case-sensitive and
                    ' culture-aware. A numeric value with no enum name converts to digits and so
                    ' counts as dark.
                    Return Not ThemeEnum.ToString.StartsWith("Theme_light")
                End Get
            End Property


        End Class


End Class
End Namespace
