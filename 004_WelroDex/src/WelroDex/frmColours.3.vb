' Lets the user view and change colours for departments, allowances, pay-group roles,
' qualifications and a fixed set of general items, and can export them all to a text file. Loading
' first skins the form, decides whether the overtime button shows and reads the saved user
' settings, closing the form if that read fails. It then fills one detColour list per category and
' calls LoadColours_v2. The pick handlers update both a button and the detColour entry found
' through the button's parent and Tag. OK applies the colours, converts them into PreviousSettings
' and writes them; Cancel closes without saving.
Namespace WelroDex
Partial Public Class frmColours
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fixed general entries with indexes 0 to 8, exported as the last section.
    ''' </summary>
    Private lstGeneral As List(Of detColour)

#Region "User Settings"
#End Region

#Region "Strings"

#End Region

    ''' <summary>
    ''' Returns at once in the designer, so no skinning or data access runs there.
    ''' </summary>
    Private Sub PopulateColourLists(ByVal sender As Object, ByVal e As EventArgs)
        If Me.DesignMode Then
            Return
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        ' With a skin active, items are enlarged by 10 in both width and height.
        If Helpers2.SkinModule.IsSkinReady Then
            ItemHeight += 10
            ItemWidth += 10
        End If

        ' A missing overtime list becomes an empty one, so the overtime dialog always receives a
        ' list.
        If _comodFiles.Colours.OTColours IsNot Nothing Then
            mOTColours = _comodMain.Clone(Of List(Of clColours.clOTColour))(_comodFiles.Colours.OTColours)
        Else
            mOTColours = New List(Of clColours.clOTColour)
        End If

        Dim bUseOT As Boolean = False
        ' The pay group in effect on the current date decides both whether the overtime button
        ' shows and which role names get colours. The loop stops at the first group with OT.Use
        ' set.
        Dim oPayGroup As clGroups.clPayGroup = CType(GetGroupAt(_comodFiles.Groups, GetCurrentDate()), clGroups.clPayGroup)
        For i As Integer = 0 To oPayGroup.Groups.Count - 1
            If oPayGroup.Groups(i).OT.Use Then
                bUseOT = True
                Exit For
            End If
        Next
        btnHighlight.Visible = bUseOT

        ' Settings are read before any list is filled. On failure the form closes and returns, so
        ' nothing more is loaded.
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, SavedSettings, PreviousSettings, True, False) Then
            Me.Close()
            Return
        End If

        ' Each department's position i is stored with its colours as the entry's index.
        For i As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
            Dim strName As String = _comodFiles.GarviDex.Departments(i).Name
            Dim clrFore As Color
            Dim clrBack As Color
            _comodFiles.Colours.GetDeptColours(strName, clrFore, clrBack)
            AllowColours.Add(New detColour(strName, i, clrFore, clrBack))
        Next

        ' Inactive allowances are skipped, but i still counts the full allowance list. An entry's
        ' stored index can therefore be larger than its position in RoleColours.
        For i As Integer = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
            If Not _comodFiles.SiteSettings.Allowances(i).Inactive Then
                Dim strName As String = _comodFiles.SiteSettings.Allowances(i).Name
                Dim clrFore As Color
                Dim clrBack As Color
                _comodFiles.Colours.GetRoleColours(strName, clrFore, clrBack)
                RoleColours.Add(New detColour(strName, i, clrFore, clrBack))
            End If
        Next

        ' Roles sharing a name get one entry, the first one met. Roles named A, B, A give entries
        ' for A with index 0 and B with index 1.
        Dim lstRoleNames As New List(Of String)
        For i As Integer = 0 To oPayGroup.Roles.Count - 1
            If Not lstRoleNames.Contains(oPayGroup.Roles(i).Name) Then
                lstRoleNames.Add(oPayGroup.Roles(i).Name)
                Dim strName As String = oPayGroup.Roles(i).Name
                Dim clrFore As Color
                Dim clrBack As Color
                _comodFiles.Colours.GetPayGroupColColours(strName, clrFore, clrBack)
                GroupColours.Add(New detColour(strName, i, clrFore, clrBack))
            End If
        Next

        ' Qualifications are read again before their colours are looked up.
        _comodSerialise.ReadQualifications(Nothing, False, True, True)
        For i As Integer = 0 To _comodFiles.Qualification.Count - 1
            Dim strName As String = _comodFiles.Qualification(i).Name
            Dim clrFore As Color
            Dim clrBack As Color
            _comodFiles.Colours.GetQualificationColours(strName, clrFore, clrBack)
            DepartmentColours.Add(New detColour(strName, i, clrFore, clrBack))
        Next

        ' Stored colours are ARGB integers turned back into Color values. Entries that store only
        ' a back colour use a fixed foreground of White or Black.
        Dim oStandard As clColours.clsStandardColours = _comodFiles.Colours.Standard
        lstGeneral.Add(New detColour(LookupTextTen, 0, Color.FromArgb(oStandard.StandardShiftTextColour), Color.FromArgb(oStandard.StandardShiftFillColour)))
        lstGeneral.Add(New detColour(ErrorShiftCaption, 1, Color.FromArgb(oStandard.ErrorShiftTextColour), Color.FromArgb(oStandard.ErrorShiftFillColour)))
        lstGeneral.Add(New detColour(AlternateRowCaption, 2, Color.White, Color.FromArgb(oStandard.AlternateRowBackColour)))
        lstGeneral.Add(New detColour(LookupTextThirteen, 3, Color.FromArgb(oStandard.ReportGenViewTotalTextColor), Color.FromArgb(oStandard.ReportGenViewTotalBackColor)))
        lstGeneral.Add(New detColour(LookupTextFourteen, 4, Color.FromArgb(oStandard.ReportGenPrintTotalTextColor), Color.FromArgb(oStandard.ReportGenPrintTotalBackColor)))
        lstGeneral.Add(New detColour(ClockInLineCaption, 5, Color.White, Color.FromArgb(oStandard.ClockInLineColor)))
        lstGeneral.Add(New detColour(ClockOutLineCaption, 6, Color.White, Color.FromArgb(oStandard.ClockOutLineColor)))
        lstGeneral.Add(New detColour(CompareTitleI, 7, Color.White, Color.FromArgb(oStandard.ManualClockLineColor)))
        lstGeneral.Add(New detColour(CompareTitleJ, 8, Color.Black, Color.FromArgb(oStandard.NewLookAltBackColor)))
        oStandard = Nothing

        ' Runs only after every list is filled.
        LoadColours_v2()
    End Sub

    ''' <summary>
    ''' The clicked button's name, minus its last five characters, names the sibling button that
    ''' shows the colour. A 12-character name keeps its first 7 characters. That button's Tag
    ''' indexes the list returned for its parent.
    ''' </summary>
    Private Sub PickForeColour(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnColour As Button = CType(sender, Button)
        Dim strButtonName As String = btnColour.Name
        strButtonName = strButtonName.Substring(0, strButtonName.Length - 5)
        btnColour = CType(btnColour.Parent.Controls(strButtonName), Button)
        clrPick.Color = btnColour.ForeColor
        clrPick.ShowDialog(Me)
        btnColour.ForeColor = clrPick.Color
        GetDetColour(btnColour.Parent)(CInt(btnColour.Tag)).FGColour = clrPick.Color
    End Sub

#Region "Validation System Colours"
    ''' <summary>
    ''' Overridable hooks. In this class both return the colour unchanged, so a subclass can show a
    ''' pastel shade while the picked colour is what gets stored.
    ''' </summary>
    Protected Overridable Function GetPastelVersionIfRequired(ByVal OfColour As Color) As Color
        Return OfColour
    End Function

    Protected Overridable Function GetNonPastelVersion(ByVal FromButton As Button) As Color
        Return FromButton.BackColor
    End Function
#End Region

    ''' <summary>
    ''' The dialog starts from GetNonPastelVersion. The button then shows GetPastelVersionIfRequired
    ''' of the pick, while the detColour entry keeps the colour exactly as picked.
    ''' </summary>
    Private Sub PickBackColour(ByVal sender As Object, ByVal e As EventArgs)
        Dim btnColour As Button = CType(sender, Button)
        clrPick.Color = GetNonPastelVersion(btnColour)
        clrPick.ShowDialog(Me)
        btnColour.BackColor = GetPastelVersionIfRequired(clrPick.Color)
        GetDetColour(btnColour.Parent)(CInt(btnColour.Tag)).BGColour = clrPick.Color
    End Sub

    ''' <summary>
    ''' Closes without applying or writing any changes.
    ''' </summary>
    Private Sub RefreshView(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters: colours are applied to _comodFiles.Colours, copied into PreviousSettings
    ''' from there, and only then written.
    ''' </summary>
    Private Sub SaveAndClose(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ApplyColourSettings()
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclColours(PreviousSettings, _comodFiles.Colours)
        _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, SavedSettings, PreviousSettings, True, False)
        ApplyPastelColours()
        Close()
    End Sub

    ''' <summary>
    ''' The overtime list is replaced only when the dialog was not cancelled. It is replaced with a
    ''' clone of the dialog's result.
    ''' </summary>
    Private Sub EditOvertimeColours(ByVal sender As Object, ByVal e As EventArgs) Handles btnHighlight.Click
        Dim frmOT As New frmColoursOT(mOTColours)
        frmOT.ShowDialog(Me)
        If Not frmOT.retCancelled Then
            mOTColours = _comodMain.Clone(Of List(Of clColours.clOTColour))(frmOT.retOTColours)
        End If
    End Sub

    ''' <summary>
    ''' Nothing is built unless a folder is chosen. The five lists are written in a fixed order.
    ''' </summary>
    Private Sub ExportColoursToFile(ByVal sender As Object, ByVal e As EventArgs)
        Dim dlgFolder As New FolderBrowserDialog
        dlgFolder.Description = StringTable.StringTable.GetMessageText(324184)
        Dim strOutput As String = ""
        If dlgFolder.ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If

        strOutput &= BuildColourSection(CompareTitleA, AllowColours)
        strOutput &= BuildColourSection(CompareTitleB, GroupColours)
        strOutput &= BuildColourSection(CompareTitleC, RoleColours)
        strOutput &= BuildColourSection(CompareTitleD, DepartmentColours)
        strOutput &= BuildColourSection(CompareTitleE, lstGeneral)

        Dim strFile As String = dlgFolder.SelectedPath & StringTable.StringTable.GetMessageText(324292)
        ' If the file exists, the user confirms overwriting; Cancel, the default button, leaves it
        ' untouched.
        If My.Computer.FileSystem.FileExists(strFile) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(324336) & strFile & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return
            End If
        End If

        Try
            ' Written as ASCII with append set to False, so an existing file is replaced rather
            ' than extended.
            My.Computer.FileSystem.WriteAllText(dlgFolder.SelectedPath & StringTable.StringTable.GetMessageText(324292), strOutput, False, System.Text.Encoding.ASCII)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(324360) & dlgFolder.SelectedPath & StringTable.StringTable.GetMessageText(324292), MsgBoxStyle.OkOnly, Nothing)
        Catch ex As Exception
            ' The error shows the exception message, plus the inner exception's message when there
            ' is one.
            If ex.InnerException Is Nothing Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(324420) & strFile & StringTable.StringTable.GetMessageText(189608) & ex.Message, MsgBoxStyle.Critical, Nothing)
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(324420) & strFile & StringTable.StringTable.GetMessageText(189608) & ex.Message & StringTable.StringTable.GetMessageText(4824) & ex.InnerException.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each entry becomes one line of four fields joined by the separator text: the section title,
    ''' then the quoted entry title, back colour and fore colour. Quoting uses message 7064.
    ''' </summary>
    Private Function BuildColourSection(ByVal strTitle As String, Optional ByVal lstColours As List(Of detColour) = Nothing) As String
        Dim strResult As String = ""
        Dim strLineEnd As String = StringTable.StringTable.GetMessageText(4824)
        Dim strSeparator As String = StringTable.StringTable.GetMessageText(21468)
        For i As Integer = 0 To lstColours.Count - 1
            Dim clrFore As Color = lstColours(i).FGColour
            Dim clrBack As Color = lstColours(i).BGColour
            ' Colours are written as signed ARGB integers, so Color.White gives -1 and Color.Black
            ' gives -16777216.
            Dim strFore As String = clrFore.ToArgb().ToString()
            Dim strBack As String = clrBack.ToArgb().ToString()
            strResult = strResult & strTitle & strSeparator
            strResult = strResult & StringTable.StringTable.GetMessageText(7064) & lstColours(i).Title & StringTable.StringTable.GetMessageText(7064) & strSeparator
            strResult = strResult & StringTable.StringTable.GetMessageText(7064) & strBack & StringTable.StringTable.GetMessageText(7064) & strSeparator
            strResult = strResult & StringTable.StringTable.GetMessageText(7064) & strFore & StringTable.StringTable.GetMessageText(7064)
            strResult &= strLineEnd
        Next
        Return strResult
    End Function

End Class
End Namespace
