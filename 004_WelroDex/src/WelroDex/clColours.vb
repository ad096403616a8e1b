' Holds the roster's colour settings in one serialisable object: fixed standard colours, per-name
' text and fill pairs for departments, pay groups, roles and qualifications, and one colour per
' overtime column, all kept as ARGB integers. Callers ask a Get method for a name's colours. If
' none is stored, GetNextAvailableColours picks a fresh pair by walking the hue wheel through
' ColourFromHsl and skipping pairs that ColourInUse reports as taken. The pair is then saved
' through the matching Set method, so the name keeps those colours afterwards. Theme-dependent
' colours are read live from the branded colour module rather than stored.
Namespace WelroDex
<Serializable()> Partial Public Class clColours

  ''' <summary>
  ''' Fixed colours for shifts, report totals and clock lines, kept as ARGB integers so they persist
  ''' with the settings; the constructor supplies the defaults.
  ''' </summary>
  <Serializable()> Public Class clsStandardColours

    ''' <summary>
    ''' ToArgb keeps the alpha byte, so each stored integer turns back into the same colour through
    ''' Color.FromArgb(Integer).
    ''' </summary>
    Public Sub New()
      AlternateRowBackColour = Drawing.Color.FromArgb(&HFF87CEFA).ToArgb
      StandardShiftFillColour = Color.FromArgb(&HFF7CFC00).ToArgb
      StandardShiftTextColour = Color.FromArgb(&HFF000000).ToArgb
      ErrorShiftFillColour = Color.FromArgb(&HFFFA8072).ToArgb
      ErrorShiftTextColour = Color.FromArgb(&HFFFFFFFF).ToArgb

      ReportGenViewTotalBackColor = Color.FromArgb(&HFFF0F0F0).ToArgb
      ReportGenViewTotalTextColor = Color.FromArgb(&HFF000000).ToArgb
      ReportGenPrintTotalBackColor = Color.FromArgb(&HFFF0F0F0).ToArgb
      ReportGenPrintTotalTextColor = Color.FromArgb(&HFF000000).ToArgb

      ClockInLineColor = Color.FromArgb(&HFF006400).ToArgb
      ClockOutLineColor = Color.FromArgb(&HFFFF0000).ToArgb
      ManualClockLineColor = Color.FromArgb(&HFF0000FF).ToArgb

      ' Copied from the branded palette once, when the object is built, so this stored value does
      ' not follow later palette changes, unlike the live properties of the outer class.
      NewLookAltBackColor = NewLook.Colours.modNewLookColours.ALT_ROW.ToArgb
    End Sub

    Public AlternateRowBackColour As Integer
    Public StandardShiftFillColour As Integer
    Public StandardShiftTextColour As Integer
    Public ErrorShiftFillColour As Integer
    Public ErrorShiftTextColour As Integer

    Public ReportGenViewTotalBackColor As Integer
    Public ReportGenViewTotalTextColor As Integer
    Public ReportGenPrintTotalBackColor As Integer
    Public ReportGenPrintTotalTextColor As Integer

    Public ClockInLineColor As Integer
    Public ClockOutLineColor As Integer
    Public ManualClockLineColor As Integer

    Public NewLookAltBackColor As Integer

    ''' <summary>
    ''' The even-row partner of NewLookAltBackColor: rows not shaded stay white.
    ''' </summary>
    Public ReadOnly Property NewLookBackColor As Integer
      Get
        Return Color.White.ToArgb
      End Get
    End Property

    ''' <summary>
    ''' The main (panel) colour shaded by Level steps towards contrast, opaque so it can back a
    ''' button: darker on the light theme, lighter on the dark one. 60 gives the shade used for
    ''' alternate qualification rows.
    ''' </summary>
    Public Function GetmainColourInRGB(ByVal Level As Integer) As Color
      Dim main As Color = NewLook.Colours.modNewLookColours.REBRAND_BG
      ' Brightness above 0.5 counts as a light theme, so every channel is pulled down by Level;
      ' otherwise every channel is pushed up by Level.
      Dim shift As Integer = If(main.GetBrightness() > 0.5F, -Level, Level)
      ' Each channel is clamped to 0..255: with Level 60 on a light theme, a channel of 40 becomes
      ' 0 rather than -20, and on a dark theme a channel of 30 becomes 90.
      Return Color.FromArgb(255, Math.Max(0, Math.Min(255, main.R + shift)), Math.Max(0, Math.Min(255, main.G + shift)), Math.Max(0, Math.Min(255, main.B + shift)))
    End Function
  End Class

  ''' <summary>
  ''' Colours of a side panel of the branded layout; the main colour follows the brand's
  ''' background, so it changes with dark mode.
  ''' </summary>
  Public Class clsPanelColours
    Public ReadOnly Property mainColour As Color
      Get
        Return NewLook.Colours.modNewLookColours.REBRAND_BG
      End Get
    End Property
  End Class

  ''' <summary>The right-hand (staff list) panel of the roster.</summary>
  Public ReadOnly Property Right As clsPanelColours
    Get
      ' A new instance is built on each call; it holds no state and reads its colour only when
      ' asked.
      Return New clsPanelColours
    End Get
  End Property

  ''' <summary>Dark-mode background of alternate roster rows.</summary>
  Public ReadOnly Property BACK_COLOUR As Color
    Get
      Return NewLook.Colours.modNewLookColours.REBRAND_ALT_ROW
    End Get
  End Property

  ''' <summary>Dark-mode colour of the roster's grid lines.</summary>
  Public ReadOnly Property FORE_COLOUR As Color
    Get
      Return NewLook.Colours.modNewLookColours.GRID_LINE
    End Get
  End Property

  ''' <summary>
  ''' Colour the roster by cost: costing then runs even with the cost-per-shift box off. Not part
  ''' of the stored colour settings, so it starts off each session.
  ''' </summary>
  <NonSerialized()> Public ShowCost As Boolean


  ''' <summary>
  ''' One stored pair per department name. For GetDeptColours, both integers being 0 means no colour
  ''' has been chosen yet.
  ''' </summary>
  <Serializable()> Public Class clDeptColour
    Public DepartmentName As String
    Public TextColour As Integer
    Public FillColour As Integer
  End Class

  <Serializable()> Public Class clGroupColour
    Public PayGroupColName As String
    Public TextColour As Integer
    Public FillColour As Integer
  End Class

  <Serializable()> Public Class clRoleColour
    Public RoleName As String
    Public TextColour As Integer
    Public FillColour As Integer
  End Class

  ''' <summary>
  ''' Overtime columns carry a single colour, not a text and fill pair, and ColourInUse never looks
  ''' at them.
  ''' </summary>
  <Serializable()> Public Class clOTColour
    Public OTCol As String
    Public Colour As Integer
  End Class

  <Serializable()> Public Class clQualificationColour
    Public QualificationName As String
    Public TextColour As Integer
    Public FillColour As Integer
  End Class

  ''' <summary>
  ''' Only pairs picked later by GetNextAvailableColours are affected; colours already stored stay
  ''' as they are.
  ''' </summary>
  Private _Pastellise As Boolean
  ''' <summary>
  ''' When set to true, the library automatically reduces the saturation of all colors, which makes the colors more suitable for backgrounds.
  ''' </summary>
  Public Property Pastellise() As Boolean
    Get
      Return _Pastellise
    End Get
    Set(ByVal value As Boolean)
      _Pastellise = value
    End Set
  End Property

  ''' <summary>Empty colour settings: the standard colours and no saved colours yet.</summary>
  Public Sub New()
    ' Every list starts empty rather than Nothing, because the department, pay group, role and
    ' qualification methods index them without a null check.
    Standard = New clsStandardColours
    DepartmentColours = New List(Of clDeptColour)
    PayGroupColColours = New List(Of clGroupColour)
    RoleColours = New List(Of clRoleColour)
    OTColours = New List(Of clOTColour)
    QualificationColours = New List(Of clQualificationColour)
  End Sub

  Public Standard As clsStandardColours
  Public DepartmentColours As List(Of clDeptColour)
  Public PayGroupColColours As List(Of clGroupColour)
  Public RoleColours As List(Of clRoleColour)
  Public OTColours As List(Of clOTColour)
  Public QualificationColours As List(Of clQualificationColour)

  'Department
  Public Function GetDeptColours(ByVal DepartmentName As String, ByRef outTextColour As Color, ByRef outFillColour As Color) As Boolean
    ' Returns False with the stored pair, or True after picking and storing a new one. An entry
    ' whose integers are both 0 counts as unset. ToArgb of any colour with a nonzero alpha is
    ' never 0, so only a fully transparent black pair is treated this way.
    Dim Lo As Integer

    For Lo = 0 To DepartmentColours.Count - 1
      If DepartmentColours.Item(Lo).DepartmentName = DepartmentName Then
        If DepartmentColours.Item(Lo).TextColour <> 0 OrElse DepartmentColours.Item(Lo).FillColour <> 0 Then
          outTextColour = Color.FromArgb(DepartmentColours.Item(Lo).TextColour)
          outFillColour = Color.FromArgb(DepartmentColours.Item(Lo).FillColour)
          GetDeptColours = False
          Exit Function
        End If
      End If
    Next

    ' Reached when the name is missing or holds only a zero pair. In the second case
    ' SetDeptColours finds that entry and overwrites it instead of adding a second one.
    GetNextAvailableColours(outTextColour, outFillColour)
    SetDeptColours(DepartmentName, outTextColour, outFillColour)
    GetDeptColours = True
  End Function

  ''' <summary>
  ''' Updates the first entry with this name or appends a new one, so repeated calls never add a
  ''' second entry for the same name.
  ''' </summary>
  Public Sub SetDeptColours(ByVal DepartmentName As String, ByVal TextColour As Color, ByVal FillColour As Color)
    Dim Lo As Integer
    Dim u As Integer
    Dim NewDeptColours As clDeptColour
    u = -1

    For Lo = 0 To DepartmentColours.Count - 1
      If DepartmentColours.Item(Lo).DepartmentName = DepartmentName Then
        u = Lo
        Exit For
      End If
    Next
    If u = -1 Then
      NewDeptColours = New clDeptColour
      NewDeptColours.DepartmentName = DepartmentName
      NewDeptColours.TextColour = TextColour.ToArgb
      NewDeptColours.FillColour = FillColour.ToArgb
      DepartmentColours.Add(NewDeptColours)
      Exit Sub
    End If
    DepartmentColours.Item(u).TextColour = TextColour.ToArgb
    DepartmentColours.Item(u).FillColour = FillColour.ToArgb
  End Sub
  'Pay group colours
  Public Function GetPayGroupColColours(ByVal PayGroupColName As String, ByRef outTextColour As Color, ByRef outFillColour As Color) As Boolean
    ' Unlike the department lookup, a stored pair is returned even when both of its integers are
    ' 0.
    Dim Lo As Integer
    For Lo = 0 To PayGroupColColours.Count - 1
      If PayGroupColColours.Item(Lo).PayGroupColName = PayGroupColName Then
        Exit For
      End If
    Next

    ' If no name matched, the For loop ran to completion and left Lo at Count, which this test
    ' detects. With an empty list Lo stays 0, which is still greater than -1.
    If Lo > PayGroupColColours.Count - 1 Then
      GetNextAvailableColours(outTextColour, outFillColour)
      SetPayGroupColColours(PayGroupColName, outTextColour, outFillColour)
      GetPayGroupColColours = True
    Else

      ' The stored integers become Color values again with their alpha kept.
      outTextColour = Color.FromArgb(PayGroupColColours.Item(Lo).TextColour)
      outFillColour = Color.FromArgb(PayGroupColColours.Item(Lo).FillColour)
      GetPayGroupColColours = False
    End If
  End Function

  Public Sub SetPayGroupColColours(ByVal PayGroupColName As String, ByVal TextColour As Color, ByVal FillColour As Color)
    Dim Lo As Integer
    Dim u As Integer
    Dim NewDeptColours As clGroupColour
    u = -1

    For Lo = 0 To PayGroupColColours.Count - 1
      If PayGroupColColours.Item(Lo).PayGroupColName = PayGroupColName Then
        u = Lo
        Exit For
      End If
    Next
    If u = -1 Then
      NewDeptColours = New clGroupColour
      NewDeptColours.PayGroupColName = PayGroupColName
      NewDeptColours.TextColour = TextColour.ToArgb
      NewDeptColours.FillColour = FillColour.ToArgb
      PayGroupColColours.Add(NewDeptColours)
      Exit Sub
    End If
    PayGroupColColours.Item(u).TextColour = TextColour.ToArgb
    PayGroupColColours.Item(u).FillColour = FillColour.ToArgb
  End Sub

  ''' <summary>
  ''' Same scheme as the pay group lookup; the parameter is matched against RoleName, and a zero
  ''' pair is returned as stored.
  ''' </summary>
  Public Function GetRoleColours(ByVal AllowanceName As String, ByRef outTextColour As Color, ByRef outFillColour As Color) As Boolean
    Dim Lo As Integer
    For Lo = 0 To RoleColours.Count - 1
      If RoleColours.Item(Lo).RoleName = AllowanceName Then
        Exit For
      End If
    Next

    If Lo > RoleColours.Count - 1 Then
      GetNextAvailableColours(outTextColour, outFillColour)
      SetRoleColours(AllowanceName, outTextColour, outFillColour)
      GetRoleColours = True
    Else

      outTextColour = Color.FromArgb(RoleColours.Item(Lo).TextColour)
      outFillColour = Color.FromArgb(RoleColours.Item(Lo).FillColour)
      GetRoleColours = False
    End If
  End Function

  ''' <summary>
  ''' Updates the first entry with this role name or appends one.
  ''' </summary>
  Public Sub SetRoleColours(ByVal AllowanceName As String, ByVal TextColour As Color, ByVal FillColour As Color)
    Dim Lo As Integer
    Dim u As Integer
    Dim NewAllowanceColours As clRoleColour
    u = -1

    For Lo = 0 To RoleColours.Count - 1
      If RoleColours.Item(Lo).RoleName = AllowanceName Then
        u = Lo
        Exit For
      End If
    Next
    If u = -1 Then
      NewAllowanceColours = New clRoleColour
      NewAllowanceColours.RoleName = AllowanceName
      NewAllowanceColours.TextColour = TextColour.ToArgb
      NewAllowanceColours.FillColour = FillColour.ToArgb
      RoleColours.Add(NewAllowanceColours)
      Exit Sub
    End If
    RoleColours.Item(u).TextColour = TextColour.ToArgb
    RoleColours.Item(u).FillColour = FillColour.ToArgb
  End Sub

  ''' <summary>
  ''' True once any overtime column has a colour; a list that is Nothing counts as none.
  ''' </summary>
  Public ReadOnly Property IndicateOT() As Boolean
    Get
      If OTColours IsNot Nothing Then
        Return OTColours.Count > 0
      Else
        Return False
      End If
    End Get
  End Property

  ''' <summary>
  ''' outFound separates a stored colour from the Black returned for an unknown name, since Black
  ''' could also be a stored colour.
  ''' </summary>
  Public Function GetOTColColour(ByVal OTColName As String, ByRef outFound As Boolean) As Color
    Dim Lo As Integer

    outFound = False

    ' Creates the list when it is Nothing, so the loop below can always run.
    If OTColours Is Nothing Then OTColours = New List(Of clOTColour)

    For Lo = 0 To OTColours.Count - 1
      If OTColours.Item(Lo).OTCol = OTColName Then
        outFound = True

        Return Color.FromArgb(OTColours.Item(Lo).Colour)
      End If
    Next

    Return Color.Black
  End Function

  ''' <summary>
  ''' Updates the first entry with this column name or appends one, creating the list first if
  ''' needed.
  ''' </summary>
  Public Sub SetOTColColour(ByVal OTColName As String, ByVal Colour As Color)
    Dim Lo As Integer
    Dim NewDeptColours As clOTColour

    If OTColours Is Nothing Then OTColours = New List(Of clOTColour)

    For Lo = 0 To OTColours.Count - 1
      If OTColours.Item(Lo).OTCol = OTColName Then
        OTColours.Item(Lo).Colour = Colour.ToArgb
        Exit Sub
      End If
    Next

    NewDeptColours = New clOTColour
    NewDeptColours.OTCol = OTColName
    NewDeptColours.Colour = Colour.ToArgb
    OTColours.Add(NewDeptColours)
  End Sub

  ''' <summary>
  ''' Same zero-pair rule as departments: an entry with both integers 0 is replaced by a freshly
  ''' picked pair, and True is returned.
  ''' </summary>
  Public Function GetQualificationColours(ByVal QualificationName As String, ByRef outTextColour As Color, ByRef outFillColour As Color) As Boolean
    Dim Lo As Integer
    For Lo = 0 To QualificationColours.Count - 1
      If QualificationColours.Item(Lo).QualificationName = QualificationName Then
        If QualificationColours.Item(Lo).TextColour <> 0 OrElse QualificationColours.Item(Lo).FillColour <> 0 Then
          outTextColour = Color.FromArgb(QualificationColours.Item(Lo).TextColour)
          outFillColour = Color.FromArgb(QualificationColours.Item(Lo).FillColour)
          GetQualificationColours = False
          Exit Function
        End If
      End If
    Next

    ' ColourInUse does not scan qualification colours, so this pick can equal a pair another
    ' qualification already has.
    GetNextAvailableColours(outTextColour, outFillColour)

    SetQualificationColours(QualificationName, outTextColour, outFillColour)
    GetQualificationColours = True
  End Function

  Public Sub SetQualificationColours(ByVal QualificationName As String, ByVal TextColour As Color, ByVal FillColour As Color)
    Dim Lo As Integer
    Dim u As Integer
    Dim NewAllowanceColours As clQualificationColour
    u = -1

    For Lo = 0 To QualificationColours.Count - 1
      If QualificationColours.Item(Lo).QualificationName = QualificationName Then
        u = Lo
        Exit For
      End If
    Next
    If u = -1 Then
      NewAllowanceColours = New clQualificationColour
      NewAllowanceColours.QualificationName = QualificationName
      NewAllowanceColours.TextColour = TextColour.ToArgb
      NewAllowanceColours.FillColour = FillColour.ToArgb
      QualificationColours.Add(NewAllowanceColours)
      Exit Sub
    End If
    QualificationColours.Item(u).TextColour = TextColour.ToArgb
    QualificationColours.Item(u).FillColour = FillColour.ToArgb
  End Sub

  ''' <summary>
  ''' True when any department, role or pay group already stores exactly this text and fill pair.
  ''' Both must match, so the same fill with a different text colour counts as free. Lists that are
  ''' Nothing are skipped.
  ''' </summary>
  Private Function ColourInUse(ByVal ForeColour As Integer, ByVal BackColour As Integer) As Boolean
    Dim Lo As Integer
    Dim Hi As Integer
    Dim u As Integer
    Dim v As Integer

    If DepartmentColours IsNot Nothing Then
      u = DepartmentColours.Count - 1
      For Lo = 0 To u
        If DepartmentColours.Item(Lo).TextColour = ForeColour Then
          If DepartmentColours.Item(Lo).FillColour = BackColour Then
            Return True
          End If
        End If
      Next
    End If

    If RoleColours IsNot Nothing Then
      v = RoleColours.Count - 1
      For Hi = 0 To v
        If RoleColours.Item(Hi).TextColour = ForeColour Then
          If RoleColours.Item(Hi).FillColour = BackColour Then
            Return True
          End If
        End If
      Next
    End If

    If PayGroupColColours IsNot Nothing Then
      v = PayGroupColColours.Count - 1
      For Hi = 0 To v
        If PayGroupColColours.Item(Hi).TextColour = ForeColour Then
          If PayGroupColColours.Item(Hi).FillColour = BackColour Then
            Return True
          End If
        End If
      Next
    End If


    Return False
  End Function

  ''' <summary>
  ''' Picks a colour pair no department, role or pay group uses yet. Fill colours are tried
  ''' around the colour wheel in steps of 137 degrees, so colours picked one after another stay
  ''' far apart; with Pastellise they are paler and less saturated. The text is black on light
  ''' fills and white on dark ones. When all 360 are taken the last one tried is returned.
  ''' </summary>
  Private Sub GetNextAvailableColours(ByRef outTextColour As Color, ByRef outFillColour As Color)
    ' Saturation and lightness are fixed for the whole search, so the candidates differ only in
    ' hue.
    Dim saturation As Double = If(Pastellise, 0.45, 0.75)
    Dim lightness As Double = If(Pastellise, 0.8, 0.55)
    ' 137 and 360 share no factor, so indexes 0 to 359 visit each whole hue exactly once: 0, 137,
    ' 274, then 411 Mod 360 = 51, and so on. Every call restarts at index 0 and rechecks hues that
    ' are already taken.
    For index As Integer = 0 To 359
      Dim fill As Color = ColourFromHsl((index * 137) Mod 360, saturation, lightness)
      ' With default settings, hue 0 gives (226, 54, 54). GetBrightness is (226 + 54) / 2 / 255,
      ' about 0.55, so the text is black.
      Dim text As Color = If(fill.GetBrightness() > 0.5F, Color.Black, Color.White)
      ' Both outputs are written before the check, so when every hue is taken the caller still
      ' receives the last candidate.
      outFillColour = fill
      outTextColour = text
      If Not ColourInUse(text.ToArgb, fill.ToArgb) Then Exit Sub
    Next
  End Sub

  ''' <summary>An opaque colour from hue (0-360), saturation and lightness (0-1).</summary>
  Friend Shared Function ColourFromHsl(ByVal hue As Double, ByVal saturation As Double, ByVal lightness As Double) As Color
    ' Chroma is the spread between the largest and smallest channel, and it peaks at lightness
    ' 0.5. With saturation 0.75 and lightness 0.55, chroma = (1 - 0.1) * 0.75 = 0.675.
    Dim chroma As Double = (1 - Math.Abs(2 * lightness - 1)) * saturation
    Dim h As Double = hue / 60.0
    ' x is the middle channel, rising and falling linearly across each 60-degree sector. For hue
    ' 137, h = 2.283, h Mod 2 = 0.283, and x = 0.283 * chroma.
    Dim x As Double = chroma * (1 - Math.Abs(h Mod 2 - 1))
    Dim r, g, b As Double
    ' The sector number decides which channel gets chroma, which gets x and which gets 0. Hue 360
    ' gives sector 6, which falls to Case Else with x = 0, the same red as hue 0.
    Select Case CInt(Math.Floor(h))
      Case 0 : r = chroma : g = x : b = 0
      Case 1 : r = x : g = chroma : b = 0
      Case 2 : r = 0 : g = chroma : b = x
      Case 3 : r = 0 : g = x : b = chroma
      Case 4 : r = x : g = 0 : b = chroma
      Case Else : r = chroma : g = 0 : b = x
    End Select
    ' m lifts all three channels so the result has the requested lightness. With the numbers
    ' above, m = 0.55 - 0.3375 = 0.2125, which is 54 out of 255.
    Dim m As Double = lightness - chroma / 2
    ' For hue 0 to 360 and saturation and lightness 0 to 1, each channel plus m stays between 0
    ' and 1, so the scaled values stay within 0 to 255.
    Return Color.FromArgb(255, CInt(Math.Round((r + m) * 255)), CInt(Math.Round((g + m) * 255)), CInt(Math.Round((b + m) * 255)))
  End Function
End Class
End Namespace
