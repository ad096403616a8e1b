Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits Form

    'class level declaration for columns action methods

    ' Repeats ReportGrid of frmRGBaseReport.4.vb (line 27), the copy that is built.
#If False Then
    Public Property ReportGrid As C1.Win.C1FlexGrid.C1FlexGrid
#End If

    ''' <summary>
    ''' Add provided column to the whichmenu drop list so the user can take actions on it
    ''' </summary>
    ''' <param name="WhichMenu"></param>
    ''' <param name="whichlist"></param>
    ''' <param name="ninfotype"></param>
    Public Sub AddColToMenu(ByVal WhichMenu As ToolStripMenuItem, ByRef whichlist As Object, Optional ByVal ninfotype As clGRidActions.ClColumnProperties.ecolNumericActions = clGRidActions.ClColumnProperties.ecolNumericActions.None)
        Dim MenuToDo As ToolStripMenuItem = Nothing
        Dim PairedMenu As ToolStripMenuItem = Nothing
        Dim sAction As String = ""
        Dim mnuHeader As ToolStripItem
        Dim mnuToAdd As ToolStripDropDownItem
        Dim lblHeading As ToolStripLabel
        Dim sCol As String

        'set the menu options where the X will go
        If WhichMenu Is PageBreakToolStripMenuItem Then
            MenuToDo = PageBreakToolStripMenuItem
            sAction = StringTable.StringTable.GetMessageText(547194)
            whichlist = GridActions.PageBreaks
        End If
        If WhichMenu Is HideToolStripMenuItem Then
            MenuToDo = HideToolStripMenuItem
            PairedMenu = UnhideToolStripMenuItem
            sAction = StringTable.StringTable.GetMessageText(547182)
            whichlist = GridActions.HiddenColumns
        End If
        If WhichMenu Is UnhideToolStripMenuItem Then
            MenuToDo = UnhideToolStripMenuItem
            PairedMenu = HideToolStripMenuItem
            sAction = StringTable.StringTable.GetMessageText(547202)
            whichlist = GridActions.HiddenColumns
        End If
        'average and total go on their own menus
        If ninfotype = clGRidActions.ClColumnProperties.ecolNumericActions.Total Then
            MenuToDo = TotalToolStripMenuItem
            sAction = StringTable.StringTable.GetMessageText(248014)
            whichlist = GridActions.NumericActionColumns(ninfotype)
        End If
        If ninfotype = clGRidActions.ClColumnProperties.ecolNumericActions.Average Then
            MenuToDo = AverageToolStripMenuItem
            sAction = StringTable.StringTable.GetMessageText(547172)
            whichlist = GridActions.NumericActionColumns(ninfotype)
        End If

        If MenuToDo IsNot Nothing Then
            With MenuToDo
                'rebuild the sub menus from scratch as columns could have been added or removed
                .DropDownItems.Clear()
                If PairedMenu Is UnhideToolStripMenuItem Then
                    ' The Hide loop also fills the Unhide menu, so clearing the paired menu here
                    ' keeps its entries from doubling on every rebuild. An Unhide rebuild leaves
                    ' the Hide menu as it is, since only the Hide loop fills that menu.
                    PairedMenu.DropDownItems.Clear()
                End If
                ' The Unhide menu gets no header item, so it lists only the hidden columns that
                ' can be shown again.
                If sAction <> StringTable.StringTable.GetMessageText(547202) Then
                    mnuHeader = .DropDownItems.Add(StringTable.StringTable.GetMessageText(547218))
                    AddHandler mnuHeader.Click, AddressOf menuaction
                    mnuHeader.Tag = sAction
                End If
                'and the list is not empty then
                If whichlist.Count > 0 Then
                    If ninfotype = clGRidActions.ClColumnProperties.ecolNumericActions.None Then
                        mnuHeader = .DropDownItems.Add(StringTable.StringTable.GetMessageText(381320))
                        AddHandler mnuHeader.Click, AddressOf menuaction
                        mnuHeader.Tag = sAction
                        .DropDownItems.Add(New ToolStripSeparator)
                        lblHeading = New ToolStripLabel
                        lblHeading.Text = StringTable.StringTable.GetMessageText(547252)
                        .DropDownItems.Add(lblHeading)
                    ElseIf GridActions.NumericActionColumns(ninfotype).Count > 0 Then
                        mnuHeader = .DropDownItems.Add(StringTable.StringTable.GetMessageText(381320))
                        AddHandler mnuHeader.Click, AddressOf menuaction
                        mnuHeader.Tag = sAction
                        .DropDownItems.Add(New ToolStripSeparator)
                        lblHeading = New ToolStripLabel
                        lblHeading.Text = StringTable.StringTable.GetMessageText(547252)
                        .DropDownItems.Add(lblHeading)
                    End If
                    'create the menu options as a set for each column. After seperator
                    If ninfotype <> clGRidActions.ClColumnProperties.ecolNumericActions.None Then
                        For Each ColProps As clGRidActions.ClColumnProperties In GridActions.NumericActionColumns(ninfotype).Values
                            sCol = ColProps.ColName
                            ' Only columns whose action still matches are listed; a column
                            ' switched off stays in the collection but gets no item.
                            If ColProps.NumericAction = ninfotype Then
                                mnuToAdd = .DropDownItems.Add(StringTable.StringTable.GetMessageText(257310) & sCol)
                                ' Every item shares the menuaction handler, so the Tag is what
                                ' tells the actions apart.
                                mnuToAdd.Tag = sAction
                                AddHandler mnuToAdd.Click, AddressOf menuaction
                            End If
                        Next
                    Else
                        For Each oCol As Object In whichlist.Keys
                            If WhichMenu Is HideToolStripMenuItem Then
                                ' Grouping columns are never offered for hiding, and so never
                                ' appear on the Unhide menu either.
                                If Not GridActions.GroupColumnOrder.Contains(CStr(oCol)) Then
                                    mnuToAdd = .DropDownItems.Add(StringTable.StringTable.GetMessageText(257310) & oCol)
                                    mnuToAdd.Tag = sAction
                                    AddHandler mnuToAdd.Click, AddressOf menuaction
                                    'hidden columns also get the unhide menu action
                                    If PairedMenu IsNot Nothing Then
                                        If PairedMenu Is UnhideToolStripMenuItem Then
                                            mnuToAdd = PairedMenu.DropDownItems.Add(StringTable.StringTable.GetMessageText(257310) & oCol)
                                            ' The Unhide entry carries the unhide text, not the
                                            ' hide text held in sAction, so the same column
                                            ' triggers the opposite action from each menu.
                                            mnuToAdd.Tag = StringTable.StringTable.GetMessageText(547202)
                                            AddHandler mnuToAdd.Click, AddressOf menuaction
                                        End If
                                    End If
                                End If
                            Else
                                mnuToAdd = .DropDownItems.Add(StringTable.StringTable.GetMessageText(257310) & oCol)
                                mnuToAdd.Tag = sAction
                                AddHandler mnuToAdd.Click, AddressOf menuaction
                            End If
                        Next
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Applies the numeric action to the named column, or clears it from all the columns, and rebuilds the menus.
    ''' </summary>
    ''' <param name="Action">Type of Grid Action to apply</param>
    ''' <param name="WhichCol">Base of columns to use a source</param>
    Public Sub NumActionColumn(ByVal Action As clGRidActions.ClColumnProperties.ecolNumericActions, ByVal WhichCol As Integer, ByVal ActionText As String)
        Dim sCols As String
        Dim oList As Object
        'compile the list
        sCols = ReportGrid.Cols(WhichCol).Name
        ' Trim so surrounding spaces do not stop a match with the clear text or a column name.
        ActionText = ActionText.Trim
        ' This is the same text used for the clear item on the menu, so choosing it turns the
        ' action off for every column that has it.
        If ActionText = StringTable.StringTable.GetMessageText(381320) Then
            'turn the action off for all the columns that have it
            For Each ColProps As clGRidActions.ClColumnProperties In GridActions.NumericActionColumns(Action).Values
                ColProps.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.None
            Next
        ElseIf ReportGrid.Cols.IndexOf(ActionText) > 0 Then
            sCols = ActionText
            If GridActions.NumericActionColumns(Nothing).Keys.IndexOf(sCols) >= 0 Then
                GridActions.ColInfo(sCols).NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.None
            Else
                'or turn it on for the selected column
                If GridActions.ColInfo(sCols) Is Nothing Then
                    ' An untracked column is added with no action first, so the next line always
                    ' has an entry to set.
                    GridActions.addColumn(sCols, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                End If
                GridActions.ColInfo(sCols).NumericAction = Action
            End If
        End If
        ' Store the updated actions on the report group before the menus are rebuilt from them.
        _ReportGroup.NumericActionColumns = GridActions.NumericActionColumns(Nothing)
        oList = GridActions.NumericActionColumns(Nothing)
        ' With no menu passed, only Action picks the menu to rebuild; when Action is None, no menu
        ' is rebuilt.
        AddColToMenu(Nothing, oList, Action)
    End Sub
End Class
End Namespace
