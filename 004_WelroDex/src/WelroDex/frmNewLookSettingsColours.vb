' Lets the user choose display colours in sections (Standard, Departments, Roles, Allowances,
' Qualifications, Overtime), with one section shown at a time through a section strip. The
' constructor collects the overtime area names from the current pay group and decides which
' sections appear. The Shown handler then copies the saved overtime colours into a working list
' and builds one check-and-button row for each area. Overtime edits change only that working list,
' keyed by area name, until JustBeforeSaveAndClose copies it back and writes local options. The
' pastel toggle desaturates the button colours on display, while the undesaturated colours are
' kept in detColour lists or the working list so they can be restored.
Namespace WelroDex
Public Class frmNewLookSettingsColours
    ''' <summary>
    ''' Holds the distinct overtime area names in first-seen order, gathered across every group of
    ''' the current pay group. Its count decides whether the Overtime section appears and how many
    ''' rows Shown builds.
    ''' </summary>
    Dim SelectAreas As New List(Of String)
    ''' <summary>
    ''' Working copy of the saved overtime colours, with one entry for each area that has its own
    ''' colour. It is filled in the Shown handler, so it is Nothing until the form has been shown.
    ''' </summary>
    Dim TempColours As List(Of clColours.clOTColour)

#Region "Coding and Layout"

    Public Sub New()
        InitializeComponent()

        AppSettings.ControlHelpers.ReplaceControl(btnImport, nbtImport)
        AppSettings.ControlHelpers.ReplaceControl(btnExport, nbtExport)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        ' The section strip tells its change through AddItemsChanged rather than an event.
        nssMain.AddItemsChanged(AddressOf ShowSelectedPanel)

        ' The pay group in force now. Its groups supply the overtime areas, and its roles decide
        ' whether the Roles section appears.
        Dim SelectedPayGroup As clGroups.clPayGroup = _comodFiles.Groups.At(Now)

        Dim i As Integer
        Dim aGrp As List(Of String)
        Dim mxI As Integer = SelectedPayGroup.Groups.Count - 1
        For i = 0 To mxI
            aGrp = SelectedPayGroup.Groups(i).GetAllOTColNames
            For ii = 0 To aGrp.Count - 1
                ' The Contains check keeps each area only once, even when several groups name it.
                If Not SelectAreas.Contains(aGrp(ii)) Then
                    SelectAreas.Add(aGrp(ii))
                End If
            Next
        Next

        Dim GList As List(Of String) = New List(Of String)
        ' Standard is always listed first, so the strip always has at least one section.
        GList.Add("Standard")

        ' Departments appear only when department use is on and at least one department exists.
        ' The use-department-colours check is shown only when roles or allowances also exist, and
        ' its value comes from the local options loaded just before it.
        If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
            GList.Add("Departments")
            If SelectedPayGroup.Roles.Count > 0 OrElse _comodFiles.SiteSettings.Allowances.Count > 0 Then
                nckUseDeptColours.Visible = True
                _comodSerialise.ReadLocOpts(Me, "", "")
                nckUseDeptColours.Checked = _comodFiles.LocOpts.Roster.UseDeptColors
            End If
        Else
            ' Without departments the check is hidden and cleared, so saving writes False.
            nckUseDeptColours.Visible = False
            nckUseDeptColours.Checked = False
        End If

        If SelectedPayGroup.Roles.Count > 0 Then GList.Add("Roles")
        If _comodFiles.SiteSettings.Allowances.Count > 0 Then GList.Add("Allowances")
        If _comodFiles.Qualification.Count > 0 Then GList.Add("Qualifications")
        If SelectAreas.Count > 0 Then GList.Add("Overtime")
        ' The panel visibility is set straight after filling the strip, so only the panel matching
        ' the strip's first selection shows at start.
        nssMain.SetItems(GList)
        ShowSelectedPanel()
    End Sub

#End Region

    ''' <summary>
    ''' These overrides give the base form the panel that holds each section's colour buttons.
    ''' </summary>
    Protected Overrides Function GetStandardButtonParent() As FlowLayoutPanel
        Return nlpStandard
    End Function
    Protected Overrides Function GetDeptButtonParent() As FlowLayoutPanel
        Return nlpDepartments
    End Function
    Protected Overrides Function GetRoleButtonParent() As FlowLayoutPanel
        Return nlpRoles
    End Function
    Protected Overrides Function GetAllowanceButtonParent() As FlowLayoutPanel
        Return nlpAllowances
    End Function
    Protected Overrides Function GetQualificationButtonParent() As FlowLayoutPanel
        Return nlpQualifications
    End Function

    ''' <summary>
    ''' Desaturates the colour only while the pastel box is ticked; otherwise the colour is returned
    ''' unchanged.
    ''' </summary>
    Protected Overrides Function GetPastelVersionIfRequired(ByVal OfColour As Color) As Color
        If chkPastel.Checked Then Return ColorImaging.UiHelpers.DesaturateColor(OfColour)
        Return OfColour
    End Function
    ''' <summary>
    ''' While pastel is on, the button shows a desaturated colour. The undesaturated one is
    ''' therefore read from the panel's detColour list, at the index held in the button's Tag.
    ''' </summary>
    Protected Overrides Function GetNonPastelVersion(ByVal FromButton As Button) As Color
        If chkPastel.Checked Then Return GetDetColour(FromButton.Parent)(FromButton.Tag).BGColour
        Return FromButton.BackColor
    End Function

    Private Sub ShowSelectedPanel()
        ' Each panel is visible only when its title equals the strip's current item.
        nlpStandard.Visible = nssMain(False) = "Standard"
        nlpDepartments.Visible = nssMain(False) = "Departments"
        nlpRoles.Visible = nssMain(False) = "Roles"
        nlpAllowances.Visible = nssMain(False) = "Allowances"
        nlpQualifications.Visible = nssMain(False) = "Qualifications"
        nlpOvertime.Visible = nssMain(False) = "Overtime"
    End Sub
    ''' <summary>
    ''' Overwrites the colour of area a's entry, or adds a new entry when the area has none. The
    ''' colour is stored as an ARGB Integer.
    ''' </summary>
    Private Sub SetTempColour(ByVal a As String, ByVal b As Color)
        Dim mIndex As Integer = FindForName(a)
        If mIndex = -1 Then
            Dim oti As New clColours.clOTColour
            oti.OTCol = a
            oti.Colour = b.ToArgb
            TempColours.Add(oti)
        Else
            TempColours(mIndex).Colour = b.ToArgb
        End If
    End Sub
#Region "Colouring Controls"
    Private Sub frmNewLookSettingsColours_Shown(a As Object, b As EventArgs) Handles Me.Shown
        Dim i As Integer
        ' Works on a clone, so cancelling discards the edits, and the saved colours change only in
        ' JustBeforeSaveAndClose.
        TempColours = _comodMain.Clone(Of List(Of clColours.clOTColour))(_comodFiles.Colours.OTColours)

        For i = 0 To SelectAreas.Count - 1

            Dim uctCB As New NewGroupCheck
            With uctCB
                .Name = "ngc_" & SelectAreas(i)
                AddHandler .CheckedChanged, AddressOf GroupCheck_CheckedChanged
                nlpOvertime.Controls.Add(uctCB)
                ' Rows start at y 13 and are 70 pixels apart, so the third area (i = 2) sits at y
                ' 153.
                .SetBounds(12, 13 + 70 * i, 250, 82)
                .Text = "Own colour for " & SelectAreas(i)
            End With

            Dim nb As New NewButton
            nb.Name = "nbt_" & SelectAreas(i)
            ' The Double result is rounded into iVal. For i = 0 this gives 0, which becomes alpha
            ' 50; for i = 1 it gives 127.5, which rounds to 128; for i = 3 it gives 191.
            Dim iVal As Integer = 255 - (255 / (i + 1))
            nb.BackColor = GreyWithAlpha(If(iVal = 0, 50, iVal))
            nb.InvertBorder = True
            AddHandler nb.Click, AddressOf ColourButton_Click
            uctCB.Controls.Add(nb)
            nb.SetBounds(33, 34, 200, 33)

            ' An area that already has its own colour shows that colour and starts with its check
            ' ticked.
            Dim iNdX As Integer = FindForName(SelectAreas(i))
            If iNdX <> -1 Then
                nb.BackColor = Color.FromArgb(TempColours(iNdX).Colour)
                uctCB(False) = True
            End If

            nlpOvertime.SetFlowBreak(uctCB, True)
        Next
        ' This runs after the rows exist, so if it changes the box, the pastel handler also
        ' reaches the new overtime buttons.
        chkPastel.Checked = _comodFiles.Colours.Pastellise
    End Sub

    Private Function GreyWithAlpha(ByVal a As Integer) As Color
        Return Color.FromArgb(a, 128, 128, 128)
    End Function

    ''' <summary>
    ''' Ticking a row stores its button's current colour for the area. Unticking removes the area's
    ''' entry, so the area loses its own colour.
    ''' </summary>
    Private Sub GroupCheck_CheckedChanged(ByVal a As Object, ByVal b As EventArgs)
        Dim sTe As String
        Dim iNdX As Integer
        ' The area name is the second part of "ngc_<area>". The a parameter is used late bound, so
        ' this file depends on Option Strict Off.
        sTe = a.Name.Split("_")(1)

        If a.Checked Then
            SetTempColour(sTe, a.Controls("nbt_" & sTe).BackColor)
            Return
        End If

        iNdX = FindForName(sTe)
        If iNdX <> -1 Then
            TempColours.RemoveAt(iNdX)
        End If
    End Sub

    Private Sub ColourButton_Click(a As Object, b As EventArgs)
        ' The picker opens on the undesaturated colour, and cancelling leaves both the button and
        ' the list unchanged.
        clrPick.Color = GetButtonColour(CType(a, NewButton))
        If clrPick.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        ' The button shows the pastel form when pastel is ticked, but the list keeps the picked
        ' colour. The colour is stored even when the row's check is not ticked.
        a.BackColor = PastelIfChecked(clrPick.Color)

        Dim sTe As String = a.Name.Split("_")(1)
        SetTempColour(sTe, clrPick.Color)
    End Sub

    Private Function PastelIfChecked(ByVal b As Color) As Color
        If chkPastel.Checked Then
            Return ColorImaging.UiHelpers.DesaturateColor(b)
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' With pastel off, the button already shows the true colour. With pastel on, the true colour
    ''' is the area's list entry, falling back to the shown colour when the area has no entry.
    ''' </summary>
    Private Function GetButtonColour(ByVal a As NewButton) As Color

        'Gets the color from the right field
        Dim iNdEx As Integer
        If chkPastel.Checked Then
            iNdEx = FindForName(CType(a.Parent, NewGroupCheck).Name.Split("_"c)(1))
        Else
            Return a.BackColor
        End If


        If iNdEx = -1 Then
            Return a.BackColor
        Else : Return Color.FromArgb(TempColours(iNdEx).Colour)

        End If

    End Function

#End Region

    ''' <summary>
    ''' Local options are read fresh before the department flag is set, so the values written
    ''' locally and uploaded are the current ones plus that flag.
    ''' </summary>
    Protected Overrides Sub JustBeforeSaveAndClose()
        _comodFiles.Colours.OTColours = _comodMain.Clone(Of List(Of clColours.clOTColour))(TempColours)
        _comodFiles.Colours.Pastellise = chkPastel.Checked
        _comodSerialise.ReadLocOpts(Me, "", "")

        'Sets the Depts to save as checked
        _comodFiles.LocOpts.Roster.UseDeptColors = nckUseDeptColours.Checked
        _comodSerialise.WriteLocOpts(Me)
        _comodSerialise.UploadLocOptsToServer(Me)
    End Sub

    Private Sub chkPastel_CheckedChanged(a As Object, b As EventArgs) Handles chkPastel.CheckedChanged
        ' Only the standard panel is limited to depth 3, so its buttons whose Tag is above 3 keep
        ' their colour.
        Pastellise_Panel(Me.nlpStandard, 3)
        Pastellise_Panel(Me.nlpDepartments)
        Pastellise_Panel(Me.nlpRoles)
        Pastellise_Panel(Me.nlpAllowances)
        Pastellise_Panel(Me.nlpQualifications)
        Pastelise_Panel_Overtime()
    End Sub
    ''' <summary>
    ''' For buttons with InvertBorder set, the Tag is used as an index into the panel's detColour
    ''' list. Turning pastel on records the shown colour in that list, unless both already
    ''' desaturate to the same result, and then desaturates the button. Turning it off restores the
    ''' recorded colour.
    ''' </summary>
    Private Sub Pastellise_Panel(ByVal a As Panel, Optional ByVal depth As Integer = 1000000)
        Dim RndColour As Integer
        Dim btn As NewButton

        'Get displayed colours
        Dim detarray As List(Of detColour) = GetDetColour(a)

        Dim i As Integer

        For i = 0 To a.Controls.Count - 1
            If TypeOf a.Controls(i) Is NewButton Then
                btn = a.Controls(i)
                If btn.InvertBorder = True Then
                    RndColour = btn.Tag
                    If RndColour <= depth Then
                        If chkPastel.Checked Then
                            If ColorImaging.UiHelpers.DesaturateColor(detarray(RndColour).BGColour) <> ColorImaging.UiHelpers.DesaturateColor(btn.BackColor) Then
                                detarray(RndColour).BGColour = btn.BackColor
                            End If
                            btn.BackColor = ColorImaging.UiHelpers.DesaturateColor(btn.BackColor)
                        Else
                            btn.BackColor = detarray(RndColour).BGColour
                        End If
                    End If
                End If
                btn = Nothing
            End If
        Next
    End Sub

    Private Sub Pastelise_Panel_Overtime()
        Dim division As Integer
        Dim buttonnumber As Integer
        Dim Pastel_GroupName As String = ""
        Dim btn As NewButton
        Dim selectedcolour As Color
        Dim colourIndex As Integer
        ' Applies the same toggle to the overtime rows, but the undesaturated colour lives in the
        ' working list under the row's area name. With pastel off, an area without an entry keeps
        ' its current colour.
        For division = 0 To nlpOvertime.Controls.Count - 1
            If TypeOf nlpOvertime.Controls(division) Is NewGroupCheck Then
                Pastel_GroupName = nlpOvertime.Controls(division).Name.Split("_"c)(1)

                For buttonnumber = 0 To nlpOvertime.Controls(division).Controls.Count - 1
                    If TypeOf nlpOvertime.Controls(division).Controls(buttonnumber) Is NewButton Then
                        btn = nlpOvertime.Controls(division).Controls.Item(buttonnumber)
                        selectedcolour = GetButtonColour(btn)
                        'loop through the buttons - and change the colour
                        If chkPastel.Checked = True Then
                            ' Comparing the desaturated forms detects a colour picked while pastel
                            ' was off, so that colour is stored before the button is desaturated.
                            If ColorImaging.UiHelpers.DesaturateColor(selectedcolour) <> ColorImaging.UiHelpers.DesaturateColor(btn.BackColor) Then
                                SetTempColour(Pastel_GroupName, btn.BackColor)
                            End If

                            btn.BackColor = ColorImaging.UiHelpers.DesaturateColor(btn.BackColor)
                        Else
                            colourIndex = FindForName(Pastel_GroupName)
                            If colourIndex <> -1 Then
                                btn.BackColor = Color.FromArgb(TempColours(colourIndex).Colour)
                            End If
                        End If
                    End If
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' The position of the overtime area's own colour in TempColours, or -1 when it has none.
    ''' </summary>
    Private Function FindForName(ByVal areaName As String) As Integer
        ' Linear search that returns the first match, so a later duplicate entry for the same name
        ' is never found.
        For i As Integer = 0 To TempColours.Count - 1
            If TempColours(i).OTCol = areaName Then Return i
        Next
        Return -1
    End Function
End Class
End Namespace
