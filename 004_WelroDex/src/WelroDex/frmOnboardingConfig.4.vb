' Loads a set of prompt sections into the custom-questions grid. Each section and its prompts
' become rows in a DataTable, which is sorted, bound to a C1FlexGrid and grouped into a tree by
' section. As a side effect, each prompt's PromptSequence is renumbered. The section combo's
' selection is kept across the reload.
Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    Sub LoadPromptsGrid(ByVal ClientPrompts As Staff_OnBoarding.UserPromptSections)
        Dim dt As New DataTable
        Dim u As New Utils
        Dim sItemToSelect As String = ""

        ' The current combo value is captured before the grid is rebuilt so it can be restored at
        ' the end. SelectedValue is only read when the combo has items and a selection.
        If Me.cmbCustomPromptSections.Items.Count > 0 Then
            If Me.cmbCustomPromptSections.SelectedIndex >= 0 Then
                sItemToSelect = CStr(Me.cmbCustomPromptSections.SelectedValue)
            End If
        End If

        ' Column names come from the string table. The same lookups are used as keys when rows are
        ' filled, so each pair must resolve to the same text.
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456128))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456146), GetType(Boolean))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(243138), GetType(Boolean))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456178), GetType(Integer))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456198))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456214), GetType(Integer))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456238), GetType(Integer))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456264), GetType(Integer))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456302))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456326))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456354))
        dt.Columns.Add(StringResources2.StringTable.GetMessageText(456376))

        Dim iSelectedPromptCount As Integer
        Dim oSection As Staff_OnBoarding.UserPromptSection
        Dim bSectionEnabled As Boolean
        Dim iSectionColumns As Integer
        For Each sSectionID As String In ClientPrompts.SectionIDS()
            ' Numbering restarts at 1 for every section. A section with three non-null prompts
            ' gets 1, 2 and 3, and skipped null entries use no number.
            iSelectedPromptCount = 1
            oSection = ClientPrompts.Item(sSectionID)
            If oSection IsNot Nothing Then
                bSectionEnabled = oSection.SectionEnabled
                iSectionColumns = oSection.SectionColumns

                ' A section with no prompts still gets one row holding only its section fields, so
                ' the section appears in the table.
                If oSection.UserPrompts.Count = 0 Then
                    Dim drNew As DataRow = dt.NewRow
                    drNew(StringResources2.StringTable.GetMessageText(456128)) = oSection.SectionText
                    drNew(StringResources2.StringTable.GetMessageText(456354)) = oSection.SectionId
                    drNew(StringResources2.StringTable.GetMessageText(456264)) = iSectionColumns
                    drNew(StringResources2.StringTable.GetMessageText(456146)) = bSectionEnabled
                    dt.Rows.Add(drNew)
                End If

                For Each p As Staff_OnBoarding.UserPrompt In oSection.UserPrompts.Values
                    If p Is Nothing Then
                        Continue For
                    End If
                    Dim drNew2 As DataRow = dt.NewRow
                    drNew2(StringResources2.StringTable.GetMessageText(456128)) = oSection.SectionText
                    drNew2(StringResources2.StringTable.GetMessageText(456354)) = oSection.SectionId
                    drNew2(StringResources2.StringTable.GetMessageText(456264)) = iSectionColumns
                    drNew2(StringResources2.StringTable.GetMessageText(456146)) = bSectionEnabled
                    drNew2(StringResources2.StringTable.GetMessageText(243138)) = p.PromptEnabled
                    drNew2(StringResources2.StringTable.GetMessageText(456178)) = iSelectedPromptCount
                    drNew2(StringResources2.StringTable.GetMessageText(456198)) = p.Prompt
                    drNew2(StringResources2.StringTable.GetMessageText(456214)) = p.PromptType
                    drNew2(StringResources2.StringTable.GetMessageText(456238)) = p.InputLength
                    ' Options are written only when present. One string-table separator is
                    ' replaced by another before display.
                    If p.OptionList IsNot Nothing Then
                        drNew2(StringResources2.StringTable.GetMessageText(456302)) = p.OptionList.Replace(StringResources2.StringTable.GetMessageText(12150), StringResources2.StringTable.GetMessageText(4824))
                    End If
                    drNew2(StringResources2.StringTable.GetMessageText(456326)) = oSection.SectionOrder
                    drNew2(StringResources2.StringTable.GetMessageText(456376)) = p.PromptID
                    ' The row number is written back into the prompt object, so the caller's
                    ' ClientPrompts is changed too.
                    p.PromptSequence = iSelectedPromptCount
                    iSelectedPromptCount += 1
                    dt.Rows.Add(drNew2)
                Next
            End If
        Next

        ' The grid is detached before rebinding. CopyToDataTable throws on an empty row set, which
        ' is why the sort step is guarded by the row count.
        Me.grdCustomQuestions.DataSource = Nothing
        If dt.Rows.Count > 0 Then
            dt = dt.Select("", StringResources2.StringTable.GetMessageText(456396)).CopyToDataTable()
        End If

        u.LoadC1FromDataSource(Me, Me.grdCustomQuestions, dt, True, False)

        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Me.grdCustomQuestions
        ' Redraw stays off while subtotals and the tree are rebuilt, to avoid repainting at each
        ' step.
        g.Redraw = False
        ' Existing subtotal nodes are cleared first so group rows from an earlier load don't pile
        ' up.
        g.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        g.Tree.Column = 1
        g.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        ' A level-0 node row is inserted for each run of equal values in column 1, with a caption
        ' taken from the string table.
        g.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 1, StringResources2.StringTable.GetMessageText(456444))
        g.AutoSizeCols()
        g.Cols(0).Visible = False
        g.Redraw = True

        Dim iPromptColIndex As Integer = g.Cols(StringResources2.StringTable.GetMessageText(456470)).Index
        Dim i As Integer
        ' Rows are scanned bottom-up so that removing one doesn't shift the indices still to be
        ' visited. Node rows are never removed.
        For i = g.Rows.Count - 1 To 1 Step -1
            If Not g.Rows(i).IsNode Then
                If g(i, iPromptColIndex) Is Nothing Then
                    g.Rows.Remove(i)
                End If
            End If
        Next
        g = Nothing

        ' The selection is restored only if one was captured before the rebuild.
        If sItemToSelect <> "" Then
            Me.cmbCustomPromptSections.SelectedValue = sItemToSelect
        End If
    End Sub

End Class
End Namespace
