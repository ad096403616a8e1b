' Imports a delimited colour file into the colour-settings form, where each line gives a category
' name, an item name and two ARGB integers for background and foreground. A first pass parses the
' lines into a four-column DataTable and checks each category/item pair with ResolveButtonCaption.
' Unknown pairs are collected into one message shown after reading. A second pass gets each item's
' index from FindColourIndex, stores the colours in the colour array chosen for its category, and
' paints the button named by a prefix plus that index inside the panel returned by the overridable
' Get...ButtonParent functions.
Imports Microsoft.VisualBasic.FileIO

Namespace WelroDex
Partial Public Class frmColours
    Inherits Form


    Private Sub ImportRosterFile(sender As Object, e As EventArgs)

        Dim ofdMain As New OpenFileDialog
        Dim DT As DataTable
        Dim Row As DataRow
        Dim Fields As String()
        Dim Caption As String
        Dim Msg As String
        Dim Col As Integer

        ofdMain.Filter = StringTable.StringTable.GetMessageText(324464)

        DT = New DataTable

        ' The columns are named by the LookupText values, so the later lookups by name and the
        ' writes by position 0 to 3 address the same cells.
        DT.Columns.Add(LookupTextOne)
        DT.Columns.Add(LookupTextTwo)
        DT.Columns.Add(LookupTextThree)
        DT.Columns.Add(LookupTextFour)

        If ofdMain.ShowDialog = Windows.Forms.DialogResult.OK Then

            Msg = ""

            Using Parser As New TextFieldParser(ofdMain.FileName)

                Parser.TextFieldType = FieldType.Delimited
                Parser.SetDelimiters(New String() {StringTable.StringTable.GetMessageText(21468)})

                While Not Parser.EndOfData

                    Try
                        Fields = Parser.ReadFields
                        Row = DT.NewRow

                        ' A line whose first field is empty still adds a row, with all four cells
                        ' left empty. The apply pass then fails on its CInt conversion and skips
                        ' that row.
                        If Fields(0).ToString <> "" Then
                            For Col = 0 To 3
                                ' A line with fewer than four fields throws
                                ' IndexOutOfRangeException here, before the row is added, so that
                                ' line adds no row. For example, "A,B,C" fails when it reaches
                                ' Fields(3).
                                Row(Col) = Fields(Col).Trim
                            Next
                        End If

                        DT.Rows.Add(Row)

                        ' This check only warns: the row stays in the table and is still applied
                        ' in the second pass.
                        Caption = ResolveButtonCaption(Row(LookupTextOne).ToString.Trim, Row(LookupTextTwo).ToString.Trim)

                        If Caption <> "" Then
                            Msg = Msg & Caption & StringTable.StringTable.GetMessageText(4824)
                        End If

                    Catch ex As Exception When TypeOf ex Is MalformedLineException OrElse TypeOf ex Is IndexOutOfRangeException
                        ' Each malformed or short line gets its own dialog during reading, while
                        ' unknown names are batched into Msg.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                                                                   StringTable.StringTable.GetMessageText(324536) & ex.Message & StringTable.StringTable.GetMessageText(324550),
                                                                   MsgBoxStyle.OkOnly, Nothing)
                    End Try

                End While

                ' The combined unknown-name warning appears once, after the whole file is read and
                ' before any colour is applied.
                If Msg <> "" Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, Msg, MsgBoxStyle.OkOnly, Nothing)
                End If

            End Using

            Dim i As Integer
            Dim CellName As String
            Dim CellSetting As String
            Dim BGColour As System.Drawing.Color
            Dim FGColour As System.Drawing.Color
            Dim RowG As Integer
            Dim css As Button

            ' An exception in a row skips the rest of that row without a message; later rows
            ' are still applied.
            For i = 0 To DT.Rows.Count - 1

                Try

                    CellName = DT.Rows(i).Item(LookupTextOne).ToString
                    CellSetting = DT.Rows(i).Item(LookupTextTwo).ToString

                    ' Colours are stored as signed ARGB integers. For example, -16777216 is
                    ' 0xFF000000, which is opaque black.
                    BGColour = Color.FromArgb(CInt(DT.Rows(i).Item(LookupTextThree).ToString))
                    FGColour = Color.FromArgb(CInt(DT.Rows(i).Item(LookupTextFour).ToString))

                    ' -1 means no matching index. In that case css stays a new unattached Button,
                    ' so the assignments at the end have no visible effect.
                    RowG = FindColourIndex(CellName, CellSetting)

                    css = New Button

                    If RowG <> -1 Then

                        Select Case CellName
                            Case CompareTitleA

                                ' If no control has this name, DirectCast gives Nothing. Setting
                                ' BackColor below then throws, and the empty Catch swallows it
                                ' after the colour array has already been updated.
                                css = DirectCast(GetDeptButtonParent().Controls(StringTable.StringTable.GetMessageText(324598) & CStr(RowG)), Button)
                                AllowColours(RowG).BGColour = BGColour
                                AllowColours(RowG).FGColour = FGColour

                            Case CompareTitleB

                                css = DirectCast(GetRoleButtonParent().Controls(StringTable.StringTable.GetMessageText(324624) & CStr(RowG)), Button)
                                GroupColours(RowG).BGColour = BGColour
                                GroupColours(RowG).FGColour = FGColour

                            Case CompareTitleC

                                css = DirectCast(GetAllowanceButtonParent().Controls(StringTable.StringTable.GetMessageText(324638) & CStr(RowG)), Button)
                                RoleColours(RowG).BGColour = BGColour
                                RoleColours(RowG).FGColour = FGColour

                            Case CompareTitleD

                                css = DirectCast(GetQualificationButtonParent().Controls(StringTable.StringTable.GetMessageText(324654) & CStr(RowG)), Button)
                                DepartmentColours(RowG).BGColour = BGColour
                                DepartmentColours(RowG).FGColour = FGColour

                            Case CompareTitleE

                                css = DirectCast(GetStandardButtonParent().Controls(StringTable.StringTable.GetMessageText(324686) & CStr(RowG)), Button)
                                StandardColours(RowG).BGColour = BGColour
                                StandardColours(RowG).FGColour = FGColour

                            ' Other category names change no stored colour; only the unattached
                            ' button is coloured.
                            Case Else

                        End Select

                    End If

                    css.BackColor = BGColour
                    css.ForeColor = FGColour

                Catch ex As Exception

                End Try

            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the trimmed item name equals the trimmed Name of some entry in
    ''' the category's list, and otherwise the not-found text built from both arguments. Categories
    ''' other than CompareTitleA to CompareTitleD, including CompareTitleE, are not checked and also
    ''' return an empty string.
    ''' </summary>
    Private Function ResolveButtonCaption(ByVal colm As String, ByVal allw As String) As String
        Dim Reto As String = ""
        Dim NotFound As String

        Dim count As Integer

        ' The not-found text is built before the category is known, so every checked category
        ' reports in the same form: category, text, item, text.
        NotFound = colm & StringTable.StringTable.GetMessageText(324708) & allw & StringTable.StringTable.GetMessageText(324716)

        Select Case colm
            Case CompareTitleA

                For count = 0 To _comodFiles.GarviDex.Departments.Count - 1

                    If allw.Trim = _comodFiles.GarviDex.Departments(count).Name.Trim Then
                        Reto = ""
                        Return Reto
                    End If

                Next
                Reto = NotFound

            Case CompareTitleB

                For count = 0 To _comodFiles.Groups.GetPayGroupAt(SelectedGroup).Roles.Count - 1

                    If allw.Trim = _comodFiles.Groups(SelectedGroup).Roles(count).Name.Trim Then
                        Reto = ""
                        Return Reto
                    End If

                Next
                Reto = NotFound

            Case CompareTitleC

                For count = 0 To _comodFiles.SiteSettings.Allowances.Count - 1

                    If allw.Trim = _comodFiles.SiteSettings.Allowances(count).Name.Trim Then
                        Reto = ""
                        Return Reto
                    End If

                Next
                Reto = NotFound

            Case CompareTitleD

                For count = 0 To _comodFiles.Qualification.Count - 1

                    If allw.Trim = _comodFiles.Qualification(count).Name.Trim Then
                        Reto = ""
                        Return Reto
                    End If

                Next
                Reto = NotFound

        End Select

        Return Reto

    End Function

    ''' <summary>
    ''' These overridable accessors return the panel whose Controls hold each category's colour
    ''' buttons, so a subclass can supply other containers without changing the import.
    ''' </summary>
    Protected Overridable Function GetDeptButtonParent() As FlowLayoutPanel

        Return pnlDept

    End Function

    Protected Overridable Function GetRoleButtonParent() As FlowLayoutPanel

        Return pnlRole

    End Function

    Protected Overridable Function GetStandardButtonParent() As FlowLayoutPanel

        Return pnlStandard

    End Function

    Protected Overridable Function GetAllowanceButtonParent() As FlowLayoutPanel

        Return pnlAllow

    End Function

    Protected Overridable Function GetQualificationButtonParent() As FlowLayoutPanel

        Return pnlQuali
    End Function

    ''' <summary>
    ''' The date whose pay group the role colours belong to. The role list is built from the pay
    ''' group current today, so an imported role is checked against that same group.
    ''' </summary>
    Private ReadOnly Property SelectedGroup As Date
        Get
            Return GetCurrentDate()
        End Get
    End Property
End Class
End Namespace
