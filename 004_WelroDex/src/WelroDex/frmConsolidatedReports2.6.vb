' Filters a form's menu entries and report link labels against a search box, hiding whatever does
' not match the typed text. Each text change goes to FilterMenus, which either takes the skinned
' path (FilterSkinned over the link labels and report cards) or walks the collected menu items.
' Both paths cut a group id out of an item's text, between "Main" and the last line break, and ask
' SearchwordInMenu whether the search words occur among the report texts that
' AddSearchFromMenuItems stored under that id. SetReportVisiblility records per-group visibility
' that the menu path applies to matching items, and LoadMenuOptions fills the menu item list that
' path iterates.
Imports WelroDex.ObsaTo
Imports WelroDex.ObsaTo.wlData
Imports WelroDex.ObsaTo.wlCommon
Imports WelroDex.ObsaTo.wlMngrBL
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

#Region "Property Declarations"



#End Region


    Private Sub SearchTextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        FilterMenus(txtSearch.Text())


    End Sub


    Sub FilterMenus(ByVal Text As String)
        ' The skinned path runs only when the skin is ready and no capture is in progress;
        ' otherwise the plain menu items are filtered.
        If Global.Helpers2.SkinModule.IsSkinReady AndAlso Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            FilterSkinned(Text, pnlMenuGroups)
        Else

            For L = 0 To _menuItems.Count - 1
                If _menuItems(L).Text <> "" Then
                    Dim key As String = ""
                    Dim FoundInItems As Boolean = False

                    If _menuItems(L).Text.Contains("Main") AndAlso _menuItems(L).Text.Contains(vbCrLf) Then
                        Dim st As Integer
                        Dim en As Integer
                        ' InStr gives a 1-based position but Substring is 0-based, so for "Main7"
                        ' & vbCrLf & "Sales" st is 1 and en is 6, and the key is Substring(1, 4),
                        ' which is "ain7".
                        st = InStr(_menuItems(L).Text, "Main")
                        en = InStrRev(_menuItems(L).Text, vbCrLf)
                        If en > st Then
                            key = _menuItems(L).Text.Substring(st, en - st - 1)
                            FoundInItems = SearchwordInMenu(key, Text)
                        End If
                    End If


                    ' An empty search shows every item; a matched item takes its group's recorded
                    ' visibility when one exists for the key, and is shown otherwise.
                    If (_menuItems(L).Text.ToUpper.Contains(Text.ToUpper()) OrElse Text = "") Or FoundInItems Then

                        If _groupVisibility.ContainsKey(key) Then
                            _menuItems(L).Visible = _groupVisibility(key)
                        Else
                            _menuItems(L).Visible = True
                        End If
                    Else
                        _menuItems(L).Visible = False
                    End If
                End If
            Next
        End If
        Me.Refresh()


    End Sub

    Function SearchwordInMenu(ByVal MenuId As String, ByVal SearchWord As String) As Boolean

        ' Words are split on single spaces, so doubled spaces yield empty words that count in the
        ' divisor but never match.
        Dim words() As String = SearchWord.ToUpper.Split(" ")
        Dim counter As Single = 0.0

        For Each word As String In words
            If _reportsByGroup.ContainsKey(MenuId) Then

                For z = 0 To _reportsByGroup(MenuId).Count - 1
                    If Len(word) > 2 Then
                        ' Each report under the id that contains the word adds one, so counter can
                        ' exceed the word count: "sales tax" against two reports that both contain
                        ' "SALES" gives counter 2 and 100 percent.
                        If _reportsByGroup(MenuId)(z).ToUpper.Contains(word) Then
                            counter += 1
                        End If
                    End If


                Next
            End If
        Next
        ' More than half is required, so one matching word out of two (50 percent) is not enough;
        ' words of one or two letters never match but still count in words.Length.
        Dim percent As Single = (100 * counter) / words.Length

        If percent > 50 Then
            Return True
        Else
            Return False
        End If

    End Function
    'Set Panel 
    Sub FilterSkinned(ByVal text As String, ByVal Pnl As Panel)


        For x = 0 To _linkLabels.Count - 1
            Dim key As String = ""
            Dim FoundInItems As Boolean = False
            If _linkLabels(x).Text.Contains("Main") AndAlso _linkLabels(x).Text.Contains(vbCrLf) Then
                Dim st As Integer
                Dim en As Integer
                st = InStr(_linkLabels(x).Text, "Main")
                en = InStrRev(_linkLabels(x).Text, vbCrLf)
                If en > st Then
                    Dim searchThisText As String = _linkLabels(x).Text.Substring(st, en - st - 1)
                    FoundInItems = SearchwordInMenu(searchThisText, text)

                    ' The tooltip shows the search text on labels whose group matched by report
                    ' content, and is cleared on the others.
                    If FoundInItems Then
                        key = "" & text
                        mnuTT.SetToolTip(_linkLabels.Item(x), key)
                    Else
                        key = ""
                        mnuTT.SetToolTip(_linkLabels.Item(x), key)
                    End If
                End If
            End If

            If _linkLabels(x).Text.ToUpper.Contains(text.ToUpper) OrElse text = "" OrElse FoundInItems Then
                _linkLabels(x).Visible = True
            Else
                _linkLabels(x).Visible = False
            End If
        Next

        Dim pnlBox As ImageCardControl
        ' This must run after the label loop, because OptionsVisible reads the Visible flags just
        ' set; a card is hidden only when a search is active and none of its labels stayed
        ' visible.
        For Each pnlBox In ReportPanels
            ' The card is made visible first because a WinForms control reports Visible as False
            ' while its parent is hidden, which would make every label look hidden.
            pnlBox.Visible = True
            If text <> "" Then
                If Not OptionsVisible(pnlBox) Then
                    pnlBox.Visible = False
                End If
            Else
                pnlBox.Visible = True
            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True at the first visible LinkLabel in the card's right-hand panel; other control
    ''' types are ignored.
    ''' </summary>
    Function OptionsVisible(pnl As ImageCardControl) As Boolean

        Dim ControlsToCheck As Panel


        ControlsToCheck = CType(pnl.rhsPanel, Panel)

        For i = 0 To ControlsToCheck.Controls.Count - 1
            If TypeOf ControlsToCheck.Controls(i) Is LinkLabel Then
                If ControlsToCheck.Controls(i).Visible Then
                    Return True
                End If
            End If
        Next
        ControlsToCheck = Nothing
        Return False
    End Function
    ' Stands in for the line breaks of the report numbers while they are split into lines.
    Private Const SB_ELimiter As String = ChrW(30)

    ''' <summary>
    ''' Adds a report's search text under its menu id, where SearchwordInMenu looks for it.
    ''' </summary>
    Private Sub AddSearchWordFromMenuItem(ByVal MenuId As String, ByVal Words As String)
        If Not _reportsByGroup.ContainsKey(MenuId) Then _reportsByGroup.Add(MenuId, New List(Of String))
        _reportsByGroup(MenuId).Add(Words)
    End Sub

    'Get Menu
    Sub AddSearchFromMenuItems()
        Dim menuKeySearch As New SortedList(Of String, String)
        ' Line breaks become the separator character so that the split can drop empty lines with
        ' RemoveEmptyEntries.
        Dim rcs() As String = AppResources.ImageResources.ReportGenNumbers.Replace(vbCrLf, SB_ELimiter).Split(New String() {SB_ELimiter}, StringSplitOptions.RemoveEmptyEntries)

        For item = 0 To rcs.Count - 1
            ' Only lines with exactly one tab, id and description, are used; other lines are
            ' skipped.
            If rcs(item).Split(ControlChars.Tab).Length <> 2 Then
                Continue For
            End If

            Dim key As String = rcs(item).Split(ControlChars.Tab)(0)
            ' The id is appended to the stored text, so "R12" & vbTab & "Sales summary" stores
            ' "Sales summary" & vbCrLf & "R12" under "R12", and searching the id also matches.
            Dim value As String = rcs(item).Split(ControlChars.Tab)(1) & vbCrLf & key
            AddSearchWordFromMenuItem(key, value)

        Next
    End Sub
    'Skinning
    Sub SetReportVisiblility(ByVal MakeVisible As Boolean, ByVal ReportList As String)
        ' Entries are uppercased and split on commas without trimming, so spaces after commas stay
        ' part of the key; a later call overwrites an earlier setting for the same key.
        Dim rpts As List(Of String) = ReportList.ToUpper.Split(",").ToList

        For i = 0 To rpts.Count - 1
            Dim key As String = rpts(i).ToUpper
            If _groupVisibility.ContainsKey(key) Then
                _groupVisibility(key) = MakeVisible
            Else
                _groupVisibility.Add(key, MakeVisible)
            End If

        Next

    End Sub

    Sub LoadMenuOptions(ByVal mnuitem As Object)
        If TypeOf mnuitem Is MenuStrip Then
            For Each xob As Object In CType(mnuitem, MenuStrip).Items
                LoadMenuOptions(xob)
            Next
        End If

        If TypeOf mnuitem Is ToolStripMenuItem Then
            ' Each menu item is added before its children, so the list runs from parents down to
            ' their children.
            _menuItems.Add(CType(mnuitem, ToolStripItem))

            For Each xob As Object In mnuitem.DropDownItems
                LoadMenuOptions(xob)
            Next

            ' An item with no drop-down entries stays visible; an item with entries is shown only
            ' if Showthis accepts at least one child menu item, checked after the children were
            ' loaded above.
            Dim jShowit As Boolean = False Or mnuitem.DropDownItems.Count = 0

            For Each yob As Object In mnuitem.DropDownItems
                If TypeOf yob Is ToolStripMenuItem AndAlso Showthis(CType(yob, ToolStripMenuItem)) Then
                    jShowit = True
                End If
            Next

            mnuitem.Visible = jShowit
        End If


    End Sub

End Class
End Namespace
