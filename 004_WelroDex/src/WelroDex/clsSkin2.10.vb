' Rebuilds a form's menu strip as a scrolling set of card panels, one per top-level menu item.
' MakeMenuPanel builds each card. Each card is then sized from its header label and the items in
' its right-hand panel, and every card gets the widest width found. The cards go into a wrapping
' FlowLayoutPanel. The form's size and position are then set from the card count, the border width
' and the screen's working area.
Namespace WelroDex
Partial Public Class clsSkin2


    '' This sub breaks the first level of a menu item into columns 
    '' (considering them as groupboxes)
    '' If the form is larger than the screen, it tries using more colums
    Public Sub SkinMenuForm(ByRef item As Form, Optional AlternatePanelColors As Boolean = False, Optional MeEnuStyle As Integer = 0)

        Dim activeColors As Integer = CInt(Helpers2.SkinModule.ReadActiveColors())

        ' When no theme colors are active, it returns before any control is built or the form is
        ' touched.
        If GetDefaultColors() = clsSkin2.ethemeColors.NoTheme Then Exit Sub

        Dim Theme = Me.CurrentTheme

        ' The flow runs top-down and wraps, so cards fill one column and then spill into the next;
        ' AutoScroll handles any overflow.
        Dim fp As New FlowLayoutPanel
        fp.Margin = New Padding(10)
        fp.Padding = New Padding(10)
        fp.BorderStyle = BorderStyle.None
        fp.AutoScroll = True
        fp.AutoScrollMargin = New Size(10, 10)
        fp.WrapContents = True
        fp.FlowDirection = FlowDirection.TopDown

        Select Case DisplayStyle

            ' Only the Material style changes the form's back color; other styles leave it as it
            ' is.
            Case eThemeDisplayStyle.Material

                item.BackColor = Theme.FormTitle.BackColor.Value

        End Select

        Dim gbx As New List(Of Object) '' this will hold the column groupboxes
        Dim columnWidth As Integer = 0
        Dim screenHeight As Integer = 0
        Dim columnCount As Integer = 1

        '' get the groupboxes and make each one a column
        For Each ctl As Object In ThisForm.Controls
            If TypeOf ctl Is MenuStrip Then
                ' Top-level items are read by late binding through a property named by a resource
                ' string. Items for which MakeMenuPanel returns Nothing are dropped.
                For Each mItem As Object In CType(CallByName(ctl, GetResourceString(27356), CallType.Get), IEnumerable)
                    Dim pnl As ImageCardControl = MakeMenuPanel(mItem, activeColors, 0, Nothing)
                    If pnl IsNot Nothing Then gbx.Add(pnl)
                Next
                CallByName(ctl, StringResources2.StringTable.GetMessageText(27324), CallType.Let, False)
            End If
        Next

        '' iterate through the first level, recording the width of the largest
        Dim maxWidth As Integer = 0
        Dim lastPanel As ImageCardControl = Nothing
        For Each gb As ImageCardControl In gbx
            lastPanel = gb
            lastPanel.Height = 600

            ' The label is detached and auto-sized with a minimum width equal to the left panel.
            ' AutoSize is then switched off and Dock set to Fill, so it keeps at least that width
            ' when re-added to the left header.
            Dim lbl As Label = CType(GetHeaderLabel(gb), Label)
            lbl.Parent = Nothing
            lbl.AutoSize = True
            lbl.MinimumSize = New Size(CType(GetLeftPanel(gb), Control).Width, 0)
            lbl.AutoSize = False
            lbl.Dock = DockStyle.Fill

            Dim itemWidth As Integer = 0
            Dim maxItemWidth As Integer = 0
            Dim headerHeight As Integer = lbl.Height + gb.lhsPB.Height
            CType(GetLeftHeader(gb), Control).Controls.Add(lbl)
            lbl.BringToFront()
            headerHeight = headerHeight + (gb.Padding.Top + gb.Padding.Bottom + 10)
            gb.Height = headerHeight

            Dim bodyHeight As Integer = 0
            Dim lastIndex As Integer = lastPanel.rhsPanel.Controls.Count - 1
            ' Three items 80, 120 and 100 wide and 24 high each give a maxItemWidth of 130 and a
            ' bodyHeight of 72 + 20 = 92.
            For i As Integer = 0 To lastIndex
                itemWidth = lastPanel.rhsPanel.Controls(i).Width + 10
                maxItemWidth = Math.Max(maxItemWidth, itemWidth)
                bodyHeight = bodyHeight + lastPanel.rhsPanel.Controls(i).Height
            Next
            bodyHeight = bodyHeight + 20

            gb.Height = Math.Max(headerHeight, bodyHeight)
            gb.Width = CType(GetLeftPanel(gb), Control).Width + maxItemWidth + 20
            maxWidth = Math.Max(maxWidth, gb.Width)
            lastPanel = Nothing
        Next

        SetPanelColors(gbx, AlternatePanelColors)

        For Each panelObj As Object In gbx
            ' Each card is given the widest card's width through a late-bound property, so every
            ' column lines up.
            CallByName(panelObj, GetResourceString(29456), CallType.Let, maxWidth)
            fp.Controls.Add(CType(panelObj, Control))
        Next

        fp.AutoScroll = True

        If ThisForm.Top + ThisForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
            ThisForm.Top = 5
            ThisForm.Left = 5
        End If

        columnCount = gbx.Count
        columnWidth = maxWidth

        '' get the screen working area
        Dim workingRectangle As Rectangle = GetScreen(GetHostValue()).WorkingArea
        screenHeight = workingRectangle.Height

        fp.Dock = DockStyle.Fill
        fp.BorderStyle = BorderStyle.None
        ThisForm.Controls.Add(fp)

        ThisForm.Width = columnWidth * (columnCount - 1) + _activeBorderWidth * 5
        ' Width covers one column per card: four cards 300 wide with a border of 2 give 1200 + 10
        ' = 1210.
        ThisForm.Width = columnWidth * columnCount + _activeBorderWidth * 5
        ThisForm.Top = 5
        ThisForm.Left = 5
        ' Height starts 110 above the working-area height and is then clamped to the primary
        ' screen's working area minus 10.
        ThisForm.Height = screenHeight + 110

        If ThisForm.Height > Screen.PrimaryScreen.WorkingArea.Height Then
            ThisForm.Height = Screen.PrimaryScreen.WorkingArea.Height - 10
        End If

        fp.AutoScroll = True
        fp.BringToFront()

    End Sub


End Class
End Namespace
