' Provides directory copying through SHFileOperationA, a reversible character-XOR string
' transform, and embedding of forms as borderless child controls in tab pages. The transform pair
' works as a set: EncodeString and DecodeString produce the same output for the same input. The
' two AddFormToTab overloads share one path: find or create a page, strip the form's top-level
' window traits, parent the form to the page and hook its FormClosed event to CloseTabForm. They
' then show the form and optionally select its page.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.IO
Imports System.Collections.ObjectModel
Imports C1.C1Pdf
Imports System.Web.Script.Serialization
Imports System.IO.Compression


Namespace WelroDex
Partial Public Class Utils

    ''' <summary>
    ''' Passed as the operation code in CopyFiles.
    ''' </summary>
    Const FO_COPY = &H2

    Public Function CopyFiles(sSource As String, sTarget As String, Optional force As Int64 = 0) As Boolean

        Dim SHF As ColumnSpec
        Dim nRet As Integer

        SHF = Nothing
        nRet = 0
        ' Both paths are normalised to end in a backslash, so "C:\a" becomes "C:\a\" while "C:\a\"
        ' is left unchanged.
        If Right(sSource, 1) <> "\" Then
            sSource = sSource & "\"
        End If

        If Right(sTarget, 1) <> "\" Then
            sTarget = sTarget & "\"
        End If

        Try
            With SHF
                .Index = FO_COPY
                .Caption = sSource
                .Format = sTarget
                ' A force of 0 leaves Kind at 0; any other value, including a negative one, sets
                ' &H50.
                If force = 0 Then
                    .Kind = 0
                Else
                    .Kind = &H50
                End If
            End With

            nRet = SHFileOperationA(SHF)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Success is reported only when the call returns zero; a thrown exception is rethrown
        ' carrying just its message.
        Return nRet = 0

    End Function
    Public Function CopyFilesvb(sSource As String, sTarget As String, Optional force As Int64 = 0) As Boolean

        ' Create a collection of files and directories to copy.
        Dim fileOrFolder As New Collection
        ' Prepare a variable for file names.
        Dim file As String
        ' Dir with a path starts an enumeration and Dir() with no argument continues it, returning
        ' an empty string once the entries run out.
        file = Dir(sSource)
        While Not file = ""
            ' Each entry is keyed by its bare name, with the full path as the value.
            fileOrFolder.Add(sSource + file, file)
            file = Dir() ' Get next entry.
        End While

        Return True

    End Function
    ''' <summary>
    ''' Each character code is XORed with 255, which undoes itself, so DecodeString(EncodeString(s))
    ''' returns s. For "A", 65 Xor 255 = 190, and 190 Xor 255 = 65 again. Empty input gives empty
    ''' output.
    ''' </summary>
    Public Function DecodeString(Item As String) As String


        Dim CharCount, BufLen As Integer
        Dim Code, OneChar As String

        Code = ""

        BufLen = Item.Length
        For CharCount = 1 To BufLen
            '-- Calculate the "inversion" of each character in the string, with a bitwise XOR
            OneChar = CChar(Chr(Asc(Item.Substring(CharCount - 1, 1)) Xor 255))
            Code = Code + OneChar
        Next
        DecodeString = Code

    End Function

    ''' <summary>
    ''' Applies the same transform as DecodeString, using 1-based Mid instead of 0-based Substring,
    ''' so both functions produce identical output for the same input.
    ''' </summary>
    Public Function EncodeString(Item As String) As String

        Dim CharCount, BufLen As Integer
        Dim Code, OneChar As String

        Code = ""
        BufLen = Len(Item)                            '-- Get the length of the word
        For CharCount = 1 To BufLen                   '-- For each character in the string...
            '-- Calculate the "inversion" of each character in the string, with a bitwise XOR
            OneChar = Chr(Asc(Mid(Item, CharCount, 1)) Xor 255)
            Code = Code + OneChar

        Next

        EncodeString = Code
    End Function

    ''' <summary>
    ''' Hosts a form in a docking tab page, reusing a page whose text equals the title unless
    ''' AllowMulti is True. The work is bracketed by BeginUpdate and EndUpdate so the tab strip
    ''' redraws once.
    ''' </summary>
    Public Sub AddFormToTab(TabCont As C1.Win.C1Command.C1DockingTab, FormObject As Form, Optional SelectForm As Boolean = True, Optional AllowMulti As Boolean = False, Optional TabTitle As String = "")
        Dim DockTab As C1.Win.C1Command.C1DockingTabPage = Nothing

        TabCont.BeginUpdate()

        If TabTitle = "" Then TabTitle = FormObject.Text

        Dim TabExists As Boolean = False

        If AllowMulti = False Then
            ' check if tab already added
            Try
                Dim Found As Boolean = False
                ' Matching is by page Text, and a match is then fetched by TabTitle as its key;
                ' any exception in this lookup falls back to a fresh page.
                For Each Page As Object In TabCont.TabPages
                    If Page.Text = TabTitle Then
                        Found = True
                        Exit For
                    End If
                Next
                If Found Then DockTab = TabCont.TabPages(TabTitle)
                If DockTab Is Nothing Then
                    DockTab = New C1.Win.C1Command.C1DockingTabPage
                    DockTab.Name = FormObject.Text
                    TabExists = False
                Else
                    TabExists = True
                End If
            Catch ex As Exception
                DockTab = New C1.Win.C1Command.C1DockingTabPage
                TabExists = False
            End Try
        Else
            DockTab = New C1.Win.C1Command.C1DockingTabPage
            TabExists = False
        End If
        With DockTab
            ' The page stays hidden while the form is reparented and is revealed only after the
            ' form is shown.
            .TabVisible = False


            .Dock = DockStyle.Fill
        End With
        FormObject.WindowState = FormWindowState.Normal
        ' A form must stop being top-level before it can be parented to a control, and its border
        ' is removed so it fills the page cleanly.
        FormObject.TopLevel = False
        FormObject.Dock = DockStyle.Fill
        FormObject.Parent = DockTab
        FormObject.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        AddHandler FormObject.FormClosed, AddressOf CloseTabForm
        With DockTab
            ' Clearing the controls drops any form previously hosted on a reused page before the
            ' new one is added.
            .Controls.Clear()
            FormObject.Visible = False
            .Text = TabTitle
            .Name = .Text
            With .Controls

                .Add(FormObject)
            End With
            .ImageIndex = 0
            .Dock = DockStyle.Fill
            .ResumeLayout()
        End With
        ' A reused page is already in the collection, so only new pages are added.
        If TabExists = False Then
            TabCont.TabPages.Add(DockTab)
        End If
        FormObject.Show()
        DockTab.TabVisible = True

        If SelectForm = True Then
            TabCont.SelectedTab = DockTab

        End If
        FormObject.Visible = True
        TabCont.EndUpdate()
    End Sub

    ''' <summary>
    ''' Follows the same flow for a standard TabControl, except that new pages join the control
    ''' immediately and AllowMulti makes titles unique.
    ''' </summary>
    Public Sub AddFormToTab(TabCont As TabControl, FormObject As Form, Optional SelectForm As Boolean = True, Optional AllowMulti As Boolean = False, Optional TabTitle As String = "")
        Dim DockTab As TabPage
        Dim NameCount As Integer

        If TabTitle = "" Then TabTitle = FormObject.Text

        If AllowMulti = False Then
            ' check if tab already added
            Try
                ' When no page has this key, the lookup yields Nothing and the next line raises,
                ' so the Catch branch creates and adds the page.
                DockTab = CType(TabCont.TabPages(TabTitle), TabPage)
                DockTab.ImageKey = ""
                If DockTab Is Nothing Then
                    DockTab = New TabPage()
                    DockTab.Name = FormObject.Text
                    TabCont.TabPages.Add(DockTab)
                End If
            Catch ex As Exception
                DockTab = New TabPage()
                TabCont.TabPages.Add(DockTab)
            End Try
        Else
            DockTab = New TabPage()
            TabCont.TabPages.Add(DockTab)
        End If
        With DockTab

            .Dock = DockStyle.Fill
        End With
        FormObject.WindowState = FormWindowState.Normal
        FormObject.TopLevel = False
        FormObject.Dock = DockStyle.Fill
        FormObject.Parent = DockTab
        FormObject.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        AddHandler FormObject.FormClosed, AddressOf CloseTabForm
        With DockTab
            .SuspendLayout()
            .Controls.Clear()
            .Text = TabTitle
            NameCount = 1
            If AllowMulti Then
                ' If a page keyed "Orders" already exists, the new page becomes "Orders1", then
                ' "Orders2" if that is taken too.
                While TabCont.TabPages.ContainsKey(.Text)
                    .Text = TabTitle & "" & CStr(NameCount)
                    NameCount += 1
                End While
            End If
            ' Name mirrors the final text, so SelectTab(DockTab.Name) and later key lookups find
            ' this page.
            .Name = .Text
            .Controls.Add(FormObject)
            .ImageIndex = 0
            .Dock = DockStyle.Fill
            .ResumeLayout()
        End With
        FormObject.Show()
        If SelectForm = True Then
            TabCont.SelectTab(DockTab.Name)

        End If

    End Sub


End Class
End Namespace
