' Builds the colour-picker buttons for five colour lists, each in its own flow panel, and maps
' panels and titles back to those lists. For each entry a main button and a companion button are
' created through CreateButton; the main button shows the entry's colours and its list position
' sits in Tag. Standard-colour buttons are first sized to their widest caption, and the form is
' widened to fit. GetDetColour turns a panel back into its list, and FindColourIndex finds an
' entry by title in a list chosen by a type caption. While a capture is in progress, CreateButton
' uses a different button type and fixed widths, and the form is not widened.
Namespace WelroDex
Partial Public Class frmColours
    Inherits System.Windows.Forms.Form

    Public Sub LoadColours_v2()
        Dim iMaxWidth As Integer
        Dim iSplitterDistance As Integer
        Dim i As Integer
        Dim sTitle As String
        Dim btnColour As Button
        Dim btnDummy As Button
        Dim btnMeasure As Button
        Dim szText As SizeF
        Dim iTextWidth As Integer

        ' Each entry gets a main button and a companion button. The flow break after the companion
        ' makes each pair fill one row.
        For i = 0 To AllowColours.Count - 1
            sTitle = AllowColours(i).Title
            btnColour = CreateButton(True, "btnDEPT_" & CStr(i), GetDeptButtonParent, sTitle, 100)
            btnDummy = CreateButton(False, "btnDEPT_" & i & "DUMMY", GetDeptButtonParent, "", 100)
            ' Tag holds the position in the list, so a click handler can get back to the entry
            ' behind the button.
            btnColour.Tag = i
            btnColour.ForeColor = AllowColours(i).FGColour
            btnColour.BackColor = AllowColours(i).BGColour
            GetDeptButtonParent.SetFlowBreak(btnDummy, True)
        Next

        ' Both widths start at 100, so captions that measure narrower keep the default button
        ' width.
        iMaxWidth = 100
        iSplitterDistance = 250

        For i = 0 To StandardColours.Count - 1
            sTitle = StandardColours(i).Title
            btnMeasure = New Button
            Using gMeasure As Graphics = btnMeasure.CreateGraphics
                szText = gMeasure.MeasureString(sTitle, btnMeasure.Font)
            End Using
            ' A 20% margin is added to the measured text. For example, a caption that measures 90
            ' pixels needs 108, which then becomes iMaxWidth.
            iTextWidth = CInt(szText.Width * 1.2)
            btnMeasure.Text = sTitle
            btnMeasure.AutoSize = True
            btnMeasure.AutoSize = False
            btnMeasure.Dispose()
            iMaxWidth = Math.Max(iTextWidth, iMaxWidth)
        Next

        ' The form grows by however much the widest caption exceeds 100. With 108, it grows by 8
        ' pixels. This step is skipped during capture because CreateButton then forces every width
        ' to 200.
        If AppSettings.ControlHelpers.CaptureInProgress = False Then
            If iMaxWidth > 100 Then
                Me.Width = Me.Width + (iMaxWidth - 100)
            End If
        End If

        For i = 0 To StandardColours.Count - 1
            sTitle = StandardColours(i).Title
            btnColour = CreateButton(True, "btnDEPT_" & CStr(i), GetStandardButtonParent, sTitle, iMaxWidth)
            ' Captions equal to any of these five titles put the flow break on the main button
            ' itself and get no companion. Their row therefore holds only the back-colour button.
            If sTitle = AlternateRowCaption OrElse sTitle = ClockInLineCaption OrElse sTitle = ClockOutLineCaption OrElse sTitle = CompareTitleI OrElse sTitle = CompareTitleJ Then
                GetStandardButtonParent.SetFlowBreak(btnColour, True)
            Else
                btnDummy = CreateButton(False, "btnDEPT_" & CStr(i) & "DUMMY", GetStandardButtonParent, "", 100)
                GetStandardButtonParent.SetFlowBreak(btnDummy, True)
            End If
            btnColour.Tag = i
            btnColour.ForeColor = StandardColours(i).FGColour
            btnColour.BackColor = StandardColours(i).BGColour
        Next

        ' RoleColours fill the allowance panel. In the same way, GroupColours fill the role panel
        ' and DepartmentColours fill the qualification panel, matching the pairs that GetDetColour
        ' uses.
        For i = 0 To RoleColours.Count - 1
            btnColour = CreateButton(True, "btnALLOWANCE_" & CStr(i), GetAllowanceButtonParent, RoleColours(i).Title, 100)
            btnDummy = CreateButton(False, "btnALLOWANCE_" & CStr(i) & "DUMMY", GetAllowanceButtonParent, "", 100)
            btnColour.Tag = i
            btnColour.ForeColor = RoleColours(i).FGColour
            btnColour.BackColor = RoleColours(i).BGColour
            GetAllowanceButtonParent.SetFlowBreak(btnDummy, True)
        Next

        For i = 0 To GroupColours.Count - 1
            btnColour = CreateButton(True, "btnROLE_" & CStr(i), GetRoleButtonParent, GroupColours(i).Title, 100)
            btnDummy = CreateButton(False, "btnROLE_" & CStr(i) & "DUMMY", GetRoleButtonParent, "", 100)
            btnColour.Tag = i
            btnColour.ForeColor = GroupColours(i).FGColour
            btnColour.BackColor = GroupColours(i).BGColour
            GetRoleButtonParent.SetFlowBreak(btnDummy, True)
        Next

        For i = 0 To DepartmentColours.Count - 1
            btnColour = CreateButton(True, "btnQUALIFICATION_" & CStr(i), GetQualificationButtonParent, DepartmentColours(i).Title, 100)
            btnDummy = CreateButton(False, "btnQUALIFICATION_" & CStr(i) & "DUMMY", GetQualificationButtonParent, "", 100)
            btnColour.Tag = i
            btnColour.ForeColor = DepartmentColours(i).FGColour
            btnColour.BackColor = DepartmentColours(i).BGColour
            GetQualificationButtonParent.SetFlowBreak(btnDummy, True)
        Next

        ' Both splitters are set once all buttons exist, so the panels are already filled when
        ' they are resized.
        SplitContainer1.SplitterDistance = iSplitterDistance
        SplitContainer2.SplitterDistance = iSplitterDistance
    End Sub
    ''' <summary>
    ''' Main buttons carry sText and pick a back colour on click, while companions show "dummy" and
    ''' pick a fore colour. Width is 200 during capture regardless of iWidth. Otherwise companions
    ''' are 90 wide and main buttons keep iWidth. Setting Parent adds the button to the panel, so
    ''' the order of creation is the order of display.
    ''' </summary>
    Private Function CreateButton(ByVal bMain As Boolean, ByVal sName As String, ByVal ctlParent As Control, Optional ByVal sText As String = "", Optional ByVal iWidth As Integer = 100) As Button
        Dim btn As Button

        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            btn = New NewButton
            iWidth = 200
            If bMain = True Then
                CType(btn, NewButton).InvertBorder = True
            End If
        Else
            btn = New Button
            If bMain = False Then
                iWidth = 90
            End If
            btn.TextAlign = ContentAlignment.MiddleLeft
        End If

        btn.Name = sName
        btn.Width = iWidth
        If bMain = True Then
            btn.Text = sText
        Else
            btn.Text = "dummy"
        End If
        btn.Parent = ctlParent

        If bMain = True Then
            AddHandler btn.Click, AddressOf PickBackColour
        Else
            AddHandler btn.Click, AddressOf PickForeColour
        End If

        Return btn
    End Function
    ''' <summary>
    ''' Returns the entry's Index field for most lists, but for RoleColours it returns the loop
    ''' position. The result is -1 when sType matches no case or no title matches.
    ''' </summary>
    Private Function FindColourIndex(ByVal sType As String, ByVal sTitle As String) As Integer
        Dim i As Integer

        Select Case sType
            Case CompareTitleA
                For i = 0 To AllowColours.Count - 1
                    If AllowColours(i).Title = sTitle Then
                        Return AllowColours(i).Index
                    End If
                Next
            Case CompareTitleB
                For i = 0 To GroupColours.Count - 1
                    If GroupColours(i).Title = sTitle Then
                        Return GroupColours(i).Index
                    End If
                Next
            Case CompareTitleC
                For i = 0 To RoleColours.Count - 1
                    If RoleColours(i).Title = sTitle Then
                        Return i
                    End If
                Next
            Case CompareTitleD
                For i = 0 To DepartmentColours.Count - 1
                    If DepartmentColours(i).Title = sTitle Then
                        Return DepartmentColours(i).Index
                    End If
                Next
            Case CompareTitleE
                For i = 0 To StandardColours.Count - 1
                    If StandardColours(i).Title = sTitle Then
                        Return StandardColours(i).Index
                    End If
                Next
        End Select

        Return -1
    End Function
    ''' <summary>
    ''' Matches the control's name against each panel's name. A name that matches nothing yields a
    ''' new, empty list. A match returns the form's own list object, so changes to it affect the
    ''' form's list.
    ''' </summary>
    Protected Function GetDetColour(ByVal ctl As Control) As List(Of detColour)
        Dim lstColours As New List(Of detColour)
        Dim sName As String = ctl.Name

        If sName = GetDeptButtonParent.Name Then
            lstColours = AllowColours
        ElseIf sName = GetRoleButtonParent.Name Then
            lstColours = GroupColours
        ElseIf sName = GetAllowanceButtonParent.Name Then
            lstColours = RoleColours
        ElseIf sName = GetQualificationButtonParent.Name Then
            lstColours = DepartmentColours
        ElseIf sName = GetStandardButtonParent.Name Then
            lstColours = StandardColours
        End If

        GetDetColour = lstColours
    End Function
    ''' <summary>
    ''' Writes _comodMain.Clone of mOTColours into the file colour settings. It is overridable, so
    ''' derived forms can add steps before saving.
    ''' </summary>
    Protected Overridable Sub JustBeforeSaveAndClose()
        _comodFiles.Colours.OTColours = _comodMain.Clone(mOTColours)
    End Sub
End Class
End Namespace
