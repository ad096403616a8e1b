' Supplies the colour palette for the new-look screens as module-level members. A set of public
' fields is filled once by the module's shared constructor. The read-only properties pick a colour
' on every read from ENABLE_REBRAND, UseRebrandDarkMode() and UseRebrandAAAMode(). The
' WorkplaceGoals properties return the original palette when the rebrand is off and otherwise
' delegate to the rebrand properties, which may read the grey fields in turn. A change to those
' flags shows on the next property read, while the fields keep their constructor values unless
' code assigns them.
Namespace WelroDex.NewLook.Colours
Public Module modNewLookColours

    ''' <summary>
    ''' These panel, row and header colours have no rebrand alternative, so they stay the same
    ''' whatever flags are set.
    ''' </summary>
    Public BACKGROUND As Color
    Public TOP_PANEL As Color
    Public SUB_PANEL As Color
    Public TOTAL_ROW As Color
    Public GRID_LINE_COLUMN_HEADER As Color

    Public ADD_BUTTON As Color
    Public ADD_BUTTON_HOVER As Color
    Public DELETE_BUTTON As Color

    ''' <summary>
    ''' These greys feed GRID_LINE, GRID_LINE_ALT_ROW, GREY and REBRAND_ALT_ROW under the rebrand.
    ''' Being fields, they do not change with dark mode.
    ''' </summary>
    Public REBRAND_VERY_DARK_GREY As Color
    Public REBRAND_LIGHT_GREY As Color
    Public REBRAND_DARK_GREY As Color

    ''' <summary>
    ''' A module's Sub New is its shared constructor. It runs once before any member is used, so
    ''' every property that reads these fields finds them already set.
    ''' </summary>
    Sub New()
        BACKGROUND = Color.FromArgb(92, 140, 200)
        TOP_PANEL = Color.FromArgb(41, 49, 57)
        SUB_PANEL = Color.FromArgb(52, 63, 75)
        TOTAL_ROW = Color.FromArgb(213, 239, 212)
        GRID_LINE_COLUMN_HEADER = Color.FromArgb(219, 219, 219)

        ADD_BUTTON = Color.FromArgb(53, 207, 92)
        ADD_BUTTON_HOVER = Color.FromArgb(41, 159, 71)
        DELETE_BUTTON = Color.FromArgb(208, 2, 27)

        REBRAND_VERY_DARK_GREY = Color.FromArgb(87, 88, 90)
        REBRAND_LIGHT_GREY = Color.FromArgb(239, 241, 240)
        REBRAND_DARK_GREY = Color.FromArgb(182, 182, 182)
    End Sub

#Region "WorkplaceGoals Colours"

    ''' <summary>
    ''' With the rebrand on, the button colour comes from REBRAND_MAGENTA: (211, 0, 122) normally,
    ''' or (167, 0, 97) when UseRebrandAAAMode() is true.
    ''' </summary>
    Public ReadOnly Property BUTTON_BLUE As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_MAGENTA
            Else
                Return Color.FromArgb(31, 107, 158)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Under the rebrand the hover is one step darker than BUTTON_BLUE: (167, 0, 97) over (211, 0,
    ''' 122), or (140, 0, 80) over (167, 0, 97) in AAA mode.
    ''' </summary>
    Public ReadOnly Property BUTTON_BLUE_HOVER As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_HIGHLIGHT_MAGENTA
            Else
                Return Color.FromArgb(81, 124, 190)
            End If
        End Get
    End Property

    Public ReadOnly Property GRID_TITLE_FG As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_GRID_TITLE_FG
            Else
                Return Color.Black
            End If
        End Get
    End Property

    ''' <summary>
    ''' Under the rebrand this resolves through REBRAND_GRID_TITLE_BG to REBRAND_BG, so the title
    ''' strip matches the background: (35, 31, 32) in dark mode, white otherwise.
    ''' </summary>
    Public ReadOnly Property GRID_TITLE_BG As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_GRID_TITLE_BG
            Else
                Return Color.FromArgb(241, 241, 241)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Under the rebrand, REBRAND_ALT_ROW chooses between the two grey fields by dark mode, for
    ''' example (87, 88, 90) when dark.
    ''' </summary>
    Public ReadOnly Property ALT_ROW As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_ALT_ROW
            Else
                Return Color.FromArgb(248, 251, 253)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Under the rebrand, a selected row and a hovered button share REBRAND_HIGHLIGHT_MAGENTA and
    ''' get the same colour. The early Return skips the light-blue default.
    ''' </summary>
    Public ReadOnly Property SELECTED_ROW As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_HIGHLIGHT_MAGENTA
            End If

            Return Color.LightBlue
        End Get
    End Property

    Public ReadOnly Property GRID_LINE As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_DARK_GREY
            End If

            Return Color.FromArgb(230, 230, 230)
        End Get
    End Property

    Public ReadOnly Property GRID_LINE_ALT_ROW As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_LIGHT_GREY
            Else
                Return Color.FromArgb(223, 226, 228)
            End If
        End Get
    End Property

    Public ReadOnly Property ADD_BUTTON_INVERTED_TEXT As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_MAGENTA
            End If

            Return Color.FromArgb(38, 129, 190)
        End Get
    End Property

    Public ReadOnly Property GREY As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_DARK_GREY
            End If

            Return Color.FromArgb(177, 177, 177)
        End Get
    End Property

    ''' <summary>
    ''' Under the rebrand this follows the text colour REBRAND_FG, so in light mode it is black
    ''' rather than white.
    ''' </summary>
    Public ReadOnly Property DEFAULT_COLOR As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_FG
            End If

            Return System.Drawing.Color.White
        End Get
    End Property

    ''' <summary>Form and panel background: white outside the rebrand, as the grids have it.</summary>
    Public ReadOnly Property BG As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_BG
            End If

            Return Color.White
        End Get
    End Property

    ''' <summary>Text colour on BG: black outside the rebrand.</summary>
    Public ReadOnly Property FG As Color
        Get
            If ENABLE_REBRAND Then
                Return REBRAND_FG
            End If

            Return Color.Black
        End Get
    End Property
#End Region

#Region "Rebrand Color Scheme"
    ''' <summary>
    ''' Dark mode picks the very dark grey field, and light mode picks the light grey.
    ''' </summary>
    Public ReadOnly Property REBRAND_ALT_ROW As Color
        Get
            If UseRebrandDarkMode() Then
                Return REBRAND_VERY_DARK_GREY
            End If

            Return REBRAND_LIGHT_GREY
        End Get
    End Property

    Public ReadOnly Property REBRAND_GRID_TITLE_FG As Color
        Get
            Return REBRAND_FG
        End Get
    End Property

    Public ReadOnly Property REBRAND_GRID_TITLE_BG As Color
        Get
            Return REBRAND_BG
        End Get
    End Property

    Public ReadOnly Property REBRAND_BG As Color
        Get
            If UseRebrandDarkMode() Then
                Return Color.FromArgb(35, 31, 32)
            End If

            Return Color.White
        End Get
    End Property

    Public ReadOnly Property REBRAND_FG As Color
        Get
            If UseRebrandDarkMode() Then
                Return Color.White
            End If

            Return Color.Black
        End Get
    End Property

    ''' <summary>
    ''' UseRebrandAAAMode() selects the darker magenta. That darker value, (167, 0, 97), is also
    ''' what REBRAND_HIGHLIGHT_MAGENTA returns outside AAA mode.
    ''' </summary>
    Public ReadOnly Property REBRAND_MAGENTA As Color
        Get
            If UseRebrandAAAMode() Then
                Return Color.FromArgb(167, 0, 97)
            Else
                Return Color.FromArgb(211, 0, 122)
            End If
        End Get
    End Property

    Public ReadOnly Property REBRAND_HIGHLIGHT_MAGENTA As Color
        Get
            If UseRebrandAAAMode() Then
                Return Color.FromArgb(140, 0, 80)
            End If

            Return Color.FromArgb(167, 0, 97)
        End Get
    End Property

    ''' <summary>
    ''' The blue of the rebrand (the day strip of the pays view): the program's own deep blue, as
    ''' BUTTON_BLUE gives it outside the rebrand.
    ''' </summary>
    Public ReadOnly Property REBRAND_DEEP_BLUE As Color
        Get
            ' This is returned whatever ENABLE_REBRAND, dark mode or AAA mode say.
            Return Color.FromArgb(31, 107, 158)
        End Get
    End Property
#End Region

End Module
End Namespace
