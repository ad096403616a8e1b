' Looks up, stores and generates text and fill colour pairs, kept per key as ARGB integers in a
' site's Colours lists. The Get…Colours subs try GetColours first. On a miss they hand off to
' SetAndGetRandomColours, which takes a pair from GetNextAvailableColours that is not already in
' Dept, Role or PayGroupCol, and writes it back with SetColours. Because that pair is stored under
' the key, the next request for the same key returns the same colours.
Imports ObsaTo.Core
Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex.UserSettingsUtilsv2_0._Colours
Partial Public Module modAPIColours

#Region "Get Colours"


#Region "Get Colours From Colours"

#Region "Dept"


    Public Sub GetDeptColours(ByRef SiteColours As Colours, ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color)
        Dim ColourList As APIDictionaryList(Of String, Colour) = SiteColours.Dept
        ' A miss also covers a key that exists with both values zero; the generated pair then
        ' overwrites that entry in place.
        If GetColours(ColourList, Key, outTextColour, outFillColour) Then Return
        SetAndGetRandomColours(SiteColours, ColourList, Key, outTextColour, outFillColour)
    End Sub

#End Region

#Region "Role"

    Public Sub GetRoleColours(ByRef SiteColours As Colours, ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color)
        Dim ColourList As APIDictionaryList(Of String, Colour) = SiteColours.Role
        If GetColours(ColourList, Key, outTextColour, outFillColour) Then Return
        SetAndGetRandomColours(SiteColours, ColourList, Key, outTextColour, outFillColour)
    End Sub

    ''' <summary>
    ''' Unlike the other lookups, this overload never generates colours: if neither the Role list
    ''' nor the pay group yields a pair, the out parameters keep whatever the caller passed in.
    ''' </summary>
    Public Sub GetRoleColours(ByRef SiteUserSettings As UserSettings, ByVal Role As String, ByRef outTextColour As Color, ByRef outFillColour As Color, ByVal SitePayGroup As PayGroup, ByVal GroupName As String)
        Dim Colours As Colours = SiteUserSettings.Colours
        'Try UserSettings
        If SiteUserSettings.Allowances.ContainsKey(Role) Then

            ' Membership in Allowances alone decides this branch and the result of GetColours is
            ' ignored, so a role with an allowance but no stored colour returns without trying the
            ' pay group.
            GetColours(Colours.Role, Role, outTextColour, outFillColour)
            Return

        End If
        'If can't find it then go for PayGroup
        Dim I As Integer = IndexOfRole(SitePayGroup, Role, GroupName)
        If I <> -1 Then

            ' The key is the name held on the pay group's role at index I, looked up in
            ' PayGroupCol rather than Role.
            GetColours(Colours.PayGroupCol, SitePayGroup.Roles(I).Name, outTextColour, outFillColour)

        End If
    End Sub

#End Region

#Region "PayGroupColCol"
    Public Sub GetPayGroupColColours(ByRef SiteColours As Colours, ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color)
        Dim ColourList As APIDictionaryList(Of String, Colour) = SiteColours.PayGroupCol
        If GetColours(ColourList, Key, outTextColour, outFillColour) Then Return
        SetAndGetRandomColours(SiteColours, ColourList, Key, outTextColour, outFillColour)
    End Sub
#End Region

#Region "Qual"
    Public Sub GetQualColours(ByRef SiteColours As Colours, ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color)
        Dim ColourList As APIDictionaryList(Of String, Colour) = SiteColours.Qual
        If GetColours(ColourList, Key, outTextColour, outFillColour) Then Return
        SetAndGetRandomColours(SiteColours, ColourList, Key, outTextColour, outFillColour)
    End Sub
#End Region

#Region "OT Col"

    Public Function GetOTColours(ByVal SiteColours As Colours, ByVal Key As String, ByRef outFound As Boolean) As Color

        With SiteColours.OTCol
            outFound = False
            ' OTCol holds plain ARGB integers, not Colour pairs; Black is returned for a missing
            ' key, so callers need outFound to tell it from a stored black.
            If .ContainsKey(Key) Then outFound = True : Return Color.FromArgb(.Item(Key)) Else Return Color.Black
        End With
    End Function

#End Region

#End Region

#Region "Get Colour from APIDictionaryList"

    Public Function GetColours(ByVal ColourList As APIDictionaryList(Of String, Colour), ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color) As Boolean
        If ColourList.ContainsKey(Key) Then
            With ColourList.Item(Key)
                ' A pair whose FG and BG are both 0 is treated as unset, so fully transparent
                ' black on both sides cannot be kept as a real choice.
                If (.FG <> 0) OrElse (.BG <> 0) Then
                    outTextColour = Color.FromArgb(.FG)
                    outFillColour = Color.FromArgb(.BG)
                    Return True
                End If
            End With
        End If
        Return False
    End Function

#End Region

#End Region

#Region "Set Colours"

#Region "Set Colour Into APIDictionaryList"

    Public Sub SetColours(ByRef ColourList As APIDictionaryList(Of String, Colour), ByVal Key As String, ByVal TextColour As Color, ByVal FillColour As Color)
        ' Existing entries have FG and BG overwritten; only a missing key gets a new Colour.
        If ColourList.ContainsKey(Key) Then
            ColourList.Item(Key).FG = TextColour.ToArgb
            ColourList.Item(Key).BG = FillColour.ToArgb
        Else
            ColourList.Item(Key) = New Colour(TextColour.ToArgb, FillColour.ToArgb)
        End If
    End Sub

#End Region

#End Region

#Region "Set Random Colours"

    Private Sub SetAndGetRandomColours(ByVal SiteColours As Colours, ByRef ColourList As APIDictionaryList(Of String, Colour), ByVal Key As String, ByRef outTextColour As Color, ByRef outFillColour As Color)
        GetNextAvailableColours(SiteColours, outTextColour, outFillColour)
        SetColours(ColourList, Key, outTextColour, outFillColour)
    End Sub

    ''' <summary>
    ''' Picks a colour pair that no department, role or pay group column uses yet, in the same way
    ''' as clColours: fill colours around the colour wheel in steps of 137 degrees, paler when the
    ''' site pastellises, with black text on light fills and white on dark ones. When all 360 are
    ''' taken the last one tried is returned.
    ''' </summary>
    Private Sub GetNextAvailableColours(ByVal SiteColours As Colours, ByRef outTextColour As Color, ByRef outFillColour As Color)
        Dim saturation As Double = If(SiteColours.Pastellise, 0.45, 0.75)
        Dim lightness As Double = If(SiteColours.Pastellise, 0.8, 0.55)
        For index As Integer = 0 To 359
            ' Because 137 and 360 share no factor, the 360 steps visit every whole-degree hue
            ' once: index 0 gives 0, 1 gives 137, 2 gives 274, and 3 gives 411 Mod 360 = 51.
            outFillColour = clColours.ColourFromHsl((index * 137) Mod 360, saturation, lightness)
            outTextColour = If(outFillColour.GetBrightness() > 0.5F, Color.Black, Color.White)
            ' A candidate counts as taken only if some entry has both the same text and the same
            ' fill ARGB.
            If Not CheckColoursInUse(SiteColours, outTextColour.ToArgb, outFillColour.ToArgb) Then Exit Sub
        Next
    End Sub

    Private Function CheckColoursInUse(ByVal SiteColours As Colours, ByVal I As Integer, ByVal II As Integer) As Boolean
        'Loop through Dept
        If SiteColours.Dept Is Nothing = False Then
            For X As Integer = 0 To SiteColours.Dept.Count - 1
                With SiteColours.Dept
                    Dim Key As String = .Keys(X)
                    If .Item(Key).FG = I AndAlso .Item(Key).BG = II Then Return True 'Found Colour in Use
                End With

            Next
        End If
        'Loop through Role
        If SiteColours.Role Is Nothing = False Then
            For X As Integer = 0 To SiteColours.Role.Count - 1
                With SiteColours.Role
                    Dim Key As String = .Keys(X)
                    If .Item(Key).FG = I AndAlso .Item(Key).BG = II Then Return True 'Found Colour in Use
                End With

            Next
        End If

        ' If community Has Pay Groups then check there colours for used
        If SiteColours.PayGroupCol Is Nothing = False Then
            For X As Integer = 0 To SiteColours.PayGroupCol.Count - 1
                With SiteColours.PayGroupCol
                    Dim Key As String = .Keys(X)
                    If .Item(Key).FG = I AndAlso .Item(Key).BG = II Then Return True 'Found Colour in Use
                End With

            Next
        End If

        ' Qual and OTCol entries are not scanned, so a pair used only there can still be returned
        ' as free.
        Return False
    End Function

#End Region

End Module
End Namespace
