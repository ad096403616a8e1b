' Holds shared colour and gender-count helpers that share one module-level Random. ISColorDark
' rates a "#rrggbb" string by perceived brightness, and the ListOfColors variants use it to reject
' random colours until they get light ones. clGenderCount keeps male, female and unknown tallies
' behind a string indexer. clAgeBandsCount pairs an age band label with one of these tallies.
Namespace WelroDex
Public Module hrModule
    Private rand As New Random

    Public Class clGenderCount

        ''' <summary>
        ''' Plain public counters; Total is their live sum and the indexer reads and writes these
        ''' same fields.
        ''' </summary>
        Public Males, Females, Unknown As Integer
        Public MaleText, FemaleText, UnknownText As String
        Public MaleColor, FemaleColor, UnknownColor As System.Drawing.Color
        ''' <summary>
        ''' Filled in the constructor in male, female, unknown order to match the three text labels.
        ''' </summary>
        Public mKeys As List(Of String)

        Public ReadOnly Property Keys As List(Of String)
            Get
                Return mKeys
            End Get
        End Property

        Public ReadOnly Property Total As Integer
            Get
                Return Males + Females + Unknown
            End Get
        End Property

        Public Sub New()
            Males = 0
            Females = 0
            Unknown = 0
            MaleText = StringTable.StringTable.GetMessageText(275622)
            FemaleText = StringTable.StringTable.GetMessageText(275606)
            UnknownText = StringTable.StringTable.GetMessageText(31058)
            MaleColor = Color.LightBlue
            FemaleColor = Color.Pink
            UnknownColor = Color.CornflowerBlue

            mKeys = New List(Of String)
            mKeys.Add(MaleText)
            mKeys.Add(FemaleText)
            mKeys.Add(UnknownText)
        End Sub

        ''' <summary>
        ''' Only the first character of Gender, upper-cased, is compared, so any value whose initial
        ''' matches none of the cases is read from and written to Unknown.
        ''' </summary>
        Default Public Property Counts(ByVal Gender As String) As Integer
            Get
                Dim g As String = Microsoft.VisualBasic.Left(Gender, 1).ToUpper
                Select Case g
                    Case StringTable.StringTable.GetMessageText(23732) : Return Males
                    Case StringTable.StringTable.GetMessageText(23702) : Return Females
                    Case StringTable.StringTable.GetMessageText(32774) : Return Unknown
                    Case Else : Return Unknown
                End Select
            End Get
            Set(ByVal Value As Integer)
                Dim g As String = Microsoft.VisualBasic.Left(Gender, 1).ToUpper
                Select Case g
                    Case StringTable.StringTable.GetMessageText(23732) : Males = Value
                    Case StringTable.StringTable.GetMessageText(23702) : Females = Value
                    Case StringTable.StringTable.GetMessageText(32774) : Unknown = Value
                    Case Else : Unknown = Value
                End Select
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Precondition: one leading character (the '#' from ColorTranslator.ToHtml) followed by at
    ''' least six hex digits, or Substring or Convert throws.
    ''' </summary>
    Public Function ISColorDark(ByVal HtmlColor As String) As Boolean

        HtmlColor = Mid(HtmlColor, 2)

        Dim Folders As New List(Of String)
        Folders.Add(StringTable.StringTable.GetMessageText(517632))
        Folders.Add(StringTable.StringTable.GetMessageText(517648))

        Dim r, g, b As Integer
        r = Convert.ToInt32(HtmlColor.Substring(0, 2), 16)
        g = Convert.ToInt32(HtmlColor.Substring(2, 2), 16)
        b = Convert.ToInt32(HtmlColor.Substring(4, 2), 16)

        Dim hsp As Double
        ' Weighted perceived brightness on a 0–255 scale; for example "#808080" gives sqrt(128² ×
        ' 1.0) = 128, which is not dark, while "#000000" gives 0.
        hsp = Math.Sqrt(0.299 * (r * r) + 0.587 * (g * g) + 0.114 * (b * b))

        Return hsp < 128.0

    End Function
    Public Function RandomQBColor() As System.Drawing.Color
        Dim clr As System.Drawing.Color
        ' Next(0, 15) picks QBColor indexes 0 to 14, and adding &HFF000000 sets the alpha byte to
        ' fully opaque.
        clr = Color.FromArgb(QBColor(rand.Next(0, 15)) + &HFF000000)
        Return clr
    End Function
    Public Function RandomRGBColor() As Color
        Dim clr As Color
        ' The upper bound is exclusive, so each channel is 100 to 254; all at 100 still scores as
        ' dark, so callers retry.
        clr = Color.FromArgb(255, rand.Next(100, 255), rand.Next(100, 255), rand.Next(100, 255))
        Return clr
    End Function
    Public Function ListofColorsx(ByVal HowMany As Integer) As List(Of String)
        Dim r As Random = rand
        Dim cco As New List(Of String)
        Dim clr As String = ""
        ' Each loop runs over 100, 110, … 250, so at most 16³ = 4096 colours are produced before
        ' falling through.
        For b As Integer = 100 To 255 Step 10
            For g As Integer = 100 To 255 Step 10
                For ab As Integer = 100 To 255 Step 10
                    Dim rr As Integer = r.Next(g, 255)
                    Dim gg As Integer = r.Next(b, 255)
                    Dim bb As Integer = r.Next(ab, 255)
                    clr = ColorTranslator.ToHtml(Color.FromArgb(255, rr, gg, bb))
                    ' Redraws with lower bounds taken from the previous draw, so channels never
                    ' drop while retrying.
                    While ISColorDark(clr)
                        rr = r.Next(gg, 255)
                        gg = r.Next(gg, 255)
                        bb = r.Next(bb, 255)
                        clr = ColorTranslator.ToHtml(Color.FromArgb(255, rr, gg, bb))
                    End While
                    cco.Add(clr)
                    ' The check comes after the add, so HowMany of zero or less still returns one
                    ' colour.
                    If cco.Count >= HowMany Then Return cco
                    ' Keeps the UI message loop running during long generation.
                    Application.DoEvents()
                Next
            Next
        Next
        Return cco
    End Function
    Function ListOfColors(ByVal HowMany As Integer) As List(Of String)
        Dim allcolors = New List(Of String)
        Dim R As New Random
        ' HowMany of zero or less skips the loop and returns an empty list.
        For i As Integer = 0 To HowMany - 1
            Dim mColor As String = ""
            mColor = ColorTranslator.ToHtml(RandomRGBColor)
            ' Retries until the colour scores 128 or above, so every returned entry is light.
            While ISColorDark(mColor)
                mColor = ColorTranslator.ToHtml(RandomRGBColor)
            End While
            allcolors.Add(mColor)
        Next
        Return allcolors
    End Function
    Function ListOfColorsOld(ByVal HowMany As Integer) As List(Of String)
        Dim allcolors = New List(Of String)
        Dim R As New Random
        For i As Integer = 0 To HowMany - 1
            Dim mColor As String = ""
            ' R.Next(16777216) covers every 24-bit value; the formatted text must be in the form
            ' ISColorDark can parse.
            mColor = String.Format(StringTable.StringTable.GetMessageText(517664), R.Next(16777216))
            While ISColorDark(mColor)
                mColor = String.Format(StringTable.StringTable.GetMessageText(517664), R.Next(16777216))
            End While
            allcolors.Add(mColor)
        Next
        Return allcolors
    End Function
    ''' <summary>
    ''' Labels one age band with its own gender tally.
    ''' </summary>
    Public Class clAgeBandsCount
        Public AgeBand As String
        Public GenderCount As clGenderCount
    End Class
End Module
End Namespace
