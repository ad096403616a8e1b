' Handles the prompt-editing actions of the onboarding configuration form. These include adding,
' editing and removing prompts, moving rows up or down in grdCustomQuestions, renumbering that
' grid, and sending a chosen file to a SportalFileStore. Prompt data lives in _promptSections,
' keyed by section name, and grdCustomQuestions is a tree grid in which node rows head sections
' and plain rows hold prompts. Edits change _promptSections first, then LoadPromptsGrid rebuilds
' the grid and ClearPromptFields resets the inputs. An empty txtPromptID means the next save adds
' a new prompt.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a SportalFileStore from a looked-up object and a string-table message, adds the file
    ''' named by the dialog's FileName, and writes the store to the server using the same looked-up
    ''' object.
    ''' </summary>
    Private Sub ImportPromptsFromFile(sender As Object, e As EventArgs)

        Dim openFileDialog As OpenFileDialog
        Dim sp As SportalFileStore

        openFileDialog = New OpenFileDialog
        openFileDialog.Multiselect = True

        ' Any dialog result other than OK leaves before a store is created.
        If openFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

        sp = New SportalFileStore(CStr(GetObjectByIndex(456754)), StringResources2.StringTable.GetMessageText(456766))
        sp.AddFile(openFileDialog.FileName)
        sp.WriteToServer(CStr(GetObjectByIndex(456754)))

    End Sub

    ''' <summary>
    ''' Trims the outer double quotes from FromLine and splits it on each remaining quote, so a
    ''' quoted field and its separator take turns. For example, "a","b" becomes {a, ",", b}, where
    ''' index 0 gives a and index 2 gives b. An index past the end returns an empty string, and
    ''' WhichIndex must not be negative because only the upper bound is checked.
    ''' </summary>
    Public Function csvExtract(FromLine As String, WhichIndex As Integer) As String

        Dim ary As String()
        Dim s As String

        ary = FromLine.TrimStart(New Char() {""""c}).TrimEnd(New Char() {""""c}).Split(New Char() {""""c})

        If WhichIndex < ary.Length Then

            s = ary(WhichIndex)

        Else
            s = ""
        End If

        Return s

    End Function

    Private Sub SavePromptDetails(sender As Object, e As EventArgs)

        Dim sec As Staff_OnBoarding.UserPromptSection
        Dim editPrompt As Staff_OnBoarding.UserPrompt
        Dim respID As String
        Dim newprompt As String
        Dim secName As String
        Dim sectionEnabled As Boolean
        Dim myindex As Integer

        secName = CStr(cmbCustomPromptSections.SelectedValue)
        sectionEnabled = CType(GetSectionEnabledCheckBox(Me), CheckBox).Checked
        newprompt = CType(GetCustomPromptTextBox(Me), TextBox).Text
        myindex = CInt(Val(CType(GetCustomPromptSeqTextBox(Me), TextBox).Text))
        respID = txtPromptID.Text
        ' The combo's selected value must be a key in _promptSections.
        sec = _promptSections.Item(secName)

        ' An empty ID picks the add path. Otherwise the prompt with that ID in the selected
        ' section is edited in place, with its option list and type set through helper methods.
        If respID = "" Then
            sec.AddPrompt(CType(GetCustomPromptTextBox(Me), TextBox).Text, chkCustomPromptEnabled.Checked, CType(GetUserPromptOptionListTextBox(Me), TextBox).Text, CType(cmbPromptType.SelectedValue, Staff_OnBoarding.UserPrompt.eOnboardingInputTypes))
        Else
            editPrompt = sec.UserPrompts(respID)
            SetPromptOptionList(editPrompt, CType(GetUserPromptOptionListTextBox(Me), TextBox).Text)
            editPrompt.Prompt = newprompt
            editPrompt.PromptEnabled = chkCustomPromptEnabled.Checked
            SetPromptType(editPrompt, CType(cmbPromptType.SelectedValue, Staff_OnBoarding.UserPrompt.eOnboardingInputTypes))
        End If

        sec = Nothing
        ' Reloading the grid from _promptSections shows the change, and clearing the fields
        ' empties txtPromptID so the form goes back to adding.
        LoadPromptsGrid(_promptSections)
        ClearPromptFields(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Resets the editor to its defaults: max input length 10, enabled ticked, the first prompt
    ''' type selected and no prompt ID.
    ''' </summary>
    Private Sub ClearPromptFields(sender As Object, e As EventArgs)

        CType(GetCustomPromptTextBox(Me), TextBox).Text = ""
        CType(GetCustomPromptSeqTextBox(Me), TextBox).Text = ""
        CType(GetCustomInputMaxLengthTextBox(Me), TextBox).Text = CStr(10)
        chkCustomPromptEnabled.Checked = True
        txtPromptID.Text = ""
        cmbPromptType.SelectedIndex = 0
        CType(GetUserPromptOptionListTextBox(Me), TextBox).Text = ""

    End Sub

    ''' <summary>
    ''' Removes the prompt whose ID is in txtPromptID from the selected section, then rebuilds the
    ''' grid and clears the editor.
    ''' </summary>
    Private Sub RefreshPromptSelection(sender As Object, e As EventArgs)

        Dim seccode As String
        Dim promptID As String
        Dim myindex As Integer

        seccode = CStr(cmbCustomPromptSections.SelectedValue)
        myindex = CInt(Val(CType(GetCustomPromptSeqTextBox(Me), TextBox).Text))
        promptID = txtPromptID.Text
        _promptSections.Item(seccode).RemovePrompt(promptID)

        LoadPromptsGrid(_promptSections)
        ClearPromptFields(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Renumbers the grid's sequence column, then refreshes the selected question's details.
    ''' </summary>
    Public Sub ResequencePrompts()

        ResequenceCustomPromptsGrid()
        ShowSelectedQuestion(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Serves both move buttons. A selected section header swaps its SectionOrder with the next or
    ''' previous section. A prompt row that meets a section header moves into that section.
    ''' Otherwise the prompt swaps PromptSequence with its neighbour.
    ''' </summary>
    Private Sub MoveCustomQuestionDown(sender As Object, e As EventArgs)

        Dim incr As Integer
        Dim limit As Integer
        Dim cMove As Integer
        Dim xpos As Integer
        Dim myrow As Row
        Dim myNode As Row
        Dim nodeRow As Row
        Dim r As String
        Dim rSection As String
        Dim rx As String
        Dim rP As Staff_OnBoarding.UserPromptSection
        Dim myselectionGrid As Node()
        Dim gcSectionTitle As String
        Dim myNodePos As Integer
        Dim myPosAgain As Integer
        Dim i32 As Integer
        Dim foundRow As Integer
        Dim otherSection As String
        Dim vRowUP As Staff_OnBoarding.UserPromptSection
        Dim movingPrompt As Staff_OnBoarding.UserPrompt
        Dim swappedPrompt As Staff_OnBoarding.UserPrompt
        Dim promptCount As Long
        Dim x As Long

        cMove = grdCustomQuestions.Selection.r1
        myrow = grdCustomQuestions.Rows(cMove)
        incr = 1
        limit = 0

        ' Only btnReseqDown moves down, with the row count as the limit. Any other sender moves up
        ' with limit 0, so a row at index 1 moving up gives xpos 0, which equals the limit and
        ' ends the move.
        If sender Is btnReseqDown Then
            incr = 1
            limit = grdCustomQuestions.Rows.Count
        Else
            incr = -1
        End If

        ' For a header row, the section title and order are read from its first child row.
        If myrow.IsNode Then
            myselectionGrid = myrow.Node.Nodes
            If myselectionGrid.Count <> 0 Then
                nodeRow = myselectionGrid(0).Row
                gcSectionTitle = CStr(nodeRow(StringResources2.StringTable.GetMessageText(456786)))
                myNodePos = CInt(nodeRow(CStr(GetObjectByIndex(456326))))
                myPosAgain = myNodePos + incr
                i32 = grdCustomQuestions.Cols(CStr(GetObjectByIndex(456326))).Index
                ' Looks for the row holding the neighbouring order value, searching from row 1. No
                ' match, or a result of 0 or less, means there is no section to swap with.
                foundRow = grdCustomQuestions.FindRow(myPosAgain, 1, i32, False)
                If foundRow <= 0 Then Exit Sub

                otherSection = CStr(grdCustomQuestions.Rows(foundRow)(CStr(GetObjectByIndex(456808))))
                ' Swaps the two orders. For example, a section at order 2 moving down takes 3, and
                ' the section that held 3 takes 2.
                _promptSections.Item(gcSectionTitle).SectionOrder = myPosAgain
                _promptSections.Item(otherSection).SectionOrder = myNodePos
                LoadPromptsGrid(_promptSections)
                foundRow = grdCustomQuestions.FindRow(myPosAgain, 1, i32, False)
                ' After the rebuild, selects the row just above the child that now carries the
                ' moved order.
                grdCustomQuestions.Row = foundRow - 1
                ClearPromptFields(Nothing, Nothing)
                Exit Sub
            End If
        End If

        xpos = cMove + incr
        If xpos = limit Then Exit Sub

        myNode = grdCustomQuestions.Rows(xpos)
        r = CStr(myrow(CStr(GetObjectByIndex(456376))))
        If r Is Nothing Then Exit Sub

        rSection = CStr(myrow(StringResources2.StringTable.GetMessageText(456786)))
        rx = rSection
        rP = _promptSections.Item(rSection)

        ' The neighbour is a section header, so the prompt takes its section, sequence and related
        ' columns from the row beyond the header.
        If myNode.IsNode Then
            If xpos + incr = limit Then Exit Sub

            myNode = grdCustomQuestions.Rows(xpos + incr)
            rx = CStr(myNode(CStr(GetObjectByIndex(456786))))
            myrow(StringResources2.StringTable.GetMessageText(456786)) = myNode(CStr(GetObjectByIndex(456786)))
            myrow(StringResources2.StringTable.GetMessageText(456326)) = myNode(StringResources2.StringTable.GetMessageText(456326))
            myrow(CStr(GetObjectByIndex(456146))) = myNode(StringResources2.StringTable.GetMessageText(456146))
            myrow(CStr(GetObjectByIndex(456264))) = myNode(CStr(GetObjectByIndex(456264)))
            ' Moves the dictionary entry under the same key into the target section before
            ' removing it from the old one.
            _promptSections.Item(rx).UserPrompts.Add(r, rP.UserPrompts(r))
            rP.UserPrompts.Remove(r)
            grdCustomQuestions.Rows.Move(cMove, xpos)
        Else
            vRowUP = rP
            movingPrompt = vRowUP.UserPrompts(r)
            promptCount = vRowUP.UserPrompts.Count - 1

            ' The swap matches PromptSequence against grid row indexes. For example, moving row 3
            ' down gives the prompt with sequence 4 the value 3, and the moved prompt gets 4.
            ' Empty entries are skipped.
            For x = 0 To promptCount
                If vRowUP.UserPrompts.Values(CInt(x)) Is Nothing Then Continue For

                If vRowUP.UserPrompts.Values(CInt(x)).PromptSequence = xpos Then
                    vRowUP.UserPrompts.Values(CInt(x)).PromptSequence = cMove
                    swappedPrompt = vRowUP.UserPrompts.Values(CInt(x))
                End If
            Next

            vRowUP.UserPrompts(r).PromptSequence = xpos
            grdCustomQuestions.Rows.Move(cMove, xpos)
            vRowUP = Nothing
        End If

        ResequencePrompts()
        ShowSelectedQuestion(sender, e)

    End Sub

    ''' <summary>
    ''' Numbers prompt rows 1, 2, 3 within each section, starting again after each node row and
    ''' blanking the number on node rows. For example, rows header, prompt, prompt, header, prompt
    ''' get "", 1, 2, "", 1. Row 0 is skipped.
    ''' </summary>
    Public Sub ResequenceCustomPromptsGrid()

        Dim intSectionCount As Integer
        Dim rowIdx As Integer

        intSectionCount = 1

        For rowIdx = 1 To grdCustomQuestions.Rows.Count - 1
            If Not grdCustomQuestions.Rows(rowIdx).IsNode Then
                grdCustomQuestions(rowIdx, StringResources2.StringTable.GetMessageText(456178)) = intSectionCount
                intSectionCount += 1
            Else
                intSectionCount = 1
                grdCustomQuestions(rowIdx, CStr(GetObjectByIndex(456178))) = ""
            End If
        Next

    End Sub

End Class
End Namespace
