' Fills the custom-report picker for the form's base report and records the user's grid
' customisations (grouping, sort order and column order) into GridActions.
' AddHandlerForCustomisation routes the grid's column-drag event and the group control's
' Customised event to Customised. Customised calls AdjustGridActionsToRelectCustomisation and then
' sets IsCustom. LoadCustomReportInfo keeps Loading set while it rebinds the combo, and Aftersort
' passes its arguments on through GridLoaded.
#Region "Imports"

Imports System.Runtime.Serialization.Formatters.Binary
Imports SolriNia
Imports ObsaTo
Imports System.Math

#End Region

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits Form

#Region "Declarations"

    ' The column of the custom-report picker's table that is shown.
    Private Const cCustomRepName As String = "Name"

    ''' <summary>
    ''' Reads this user's custom reports for the report identifier and builds a two-column table
    ''' whose first row is blank, so index 0 means no custom report. It then binds the table and
    ''' selects LoadCustomReportID if that report belongs to BaseReportId.
    ''' </summary>
    Public Sub LoadCustomReportInfo()
        ' Loading stays set for the whole rebind and preselection and is cleared only at the end.
        Loading = True
        ' The data source is detached before Items.Clear, because a ComboBox does not allow Items
        ' to be changed while it is bound.
        cmbCustomReports.DataSource = Nothing
        cmbCustomReports.Items.Clear()
        CustomReports.ReadCustomReportsForUserBySite(ReportIdentifier, UserName)

        Dim T As DataTable
        Dim R As DataRow
        Dim M As Boolean
        T = New DataTable
        T.Columns.Add(cCustomRepName)
        T.Columns.Add("Text")
        R = T.NewRow
        R("Text") = ""
        R(cCustomRepName) = ""
        T.Rows.Add(R)
        M = False
        If CustomReports.Count > 0 Then
            Dim RList As clCustomReportsList = CustomReports.CustomReportsforBaseReport(BaseReportId)
            If RList.Count > 0 Then
                For Each Rp As clCustomReportsList.clCustomReport In RList
                    R = T.NewRow
                    R("Text") = Rp.CustomReportId
                    R(cCustomRepName) = Rp.CustomReportName
                    T.Rows.Add(R)
                    ' The comparison ignores case, so "abc" matches "ABC". M only records that the
                    ' requested id is in the table.
                    If UCase(Rp.CustomReportId) = UCase(LoadCustomReportID) Then
                        M = True
                    End If
                Next
            End If
        End If

        cmbCustomReports.DataSource = T
        cmbCustomReports.ValueMember = "Text"
        cmbCustomReports.DisplayMember = cCustomRepName

        ' A report is preselected only when an id was requested and M shows it is in the list.
        If LoadCustomReportID <> "" Then
            If M Then
                Try
                    cmbCustomReports.SelectedValue = LoadCustomReportID
                    ' The Remove button is enabled only when the selection is a real report and
                    ' not the blank row at index 0.
                    btnRemoveCustom.Enabled = (cmbCustomReports.SelectedIndex > 0)
                Catch ex As Exception
                    ' If setting the selection fails, the picker falls back to the blank row.
                    cmbCustomReports.SelectedIndex = 0
                End Try
            End If
        End If
        Loading = False
    End Sub

    ''' <summary>
    ''' Rebuilds the GroupBy flags from the comma list in _ReportGroup.Groups. It then records
    ''' either the sort of the affected column or the sequence of every column. For example, "Site,
    ''' Date" becomes "Site" and "Date" after trimming.
    ''' </summary>
    Public Sub AdjustGridActionsToRelectCustomisation(sender As Object, ActionPerformed As FlexGroupControl.eCustomisationAction)
        'Check that sort, order, groupings, are included in ColumnActions so that they reflect customisations

        Dim GrpColumns As List(Of String) = _ReportGroup.Groups.Split(",").ToList
        Dim GrpCount As Integer = GrpColumns.Count - 1
        Dim i As Integer
        For i = 0 To GrpCount
            GrpColumns(i) = GrpColumns(i).Trim
        Next

        Dim ActionIndex As Long = GridActions.ColAction.Count - 1
        Dim ActionKey As String
        ' Walks ColAction backwards by index and clears GroupBy on every entry, so only the
        ' current groups end up flagged.
        While ActionIndex >= 0
            ActionKey = GridActions.ColAction.Keys(CInt(ActionIndex))
            If GridActions.ColAction(ActionKey).GroupBy Then
                GridActions.ColAction(ActionKey).GroupBy = False
            End If
            ActionIndex -= 1
        End While

        For Each s As String In GrpColumns
            ' An empty Groups string splits into one empty item, and doubled commas produce more.
            ' These are skipped so that no unnamed column is added.
            If s = "" Then Continue For
            GridActions.addColumn(s, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
        Next

        If ActionPerformed = FlexGroupControl.eCustomisationAction.SortOrder Then
            Dim col As C1.Win.C1FlexGrid.Column
            If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
                Dim index As Integer = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).ColSel
                ' A ColSel of -1 means no column is selected, so nothing is recorded.
                If index < 0 Then Exit Sub
                col = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).Cols(index)
            Else
                col = ReportGrid.Cols(ReportGrid.ColSel)
            End If
            Dim ColName As String
            ColName = col.Name
            If ColName = "" Then Exit Sub
            GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColSort = col.Sort
        ElseIf ActionPerformed = FlexGroupControl.eCustomisationAction.ColumnMoved Then
            Dim c As C1.Win.C1FlexGrid.Column
            If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
                Dim index As Integer = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).ColSel
                If index < 0 Then Exit Sub
                c = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid).Cols(index)
            Else
                ' Any sender that is not a grid must itself be a Column, or the cast throws.
                c = CType(sender, C1.Win.C1FlexGrid.Column)
            End If
            Dim ColName As String
            ColName = c.Name
            If ColName = "" Then Exit Sub
            GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).Sequence = c.Index
            ' After the moved column, each ReportGrid column, fixed ones included, gets its
            ' current index as Sequence, so the stored order matches the grid after the drag.
            For i = 0 To ReportGrid.Cols.Count - 1
                ColName = ReportGrid.Cols(i).Name
                GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).Sequence = i
            Next
        End If


    End Sub

    Public Sub CustomisedColMove(sender As Object, e As EventArgs)
        ' Adapts the event signature to Customised, passing ColumnMoved as the action.
        Customised(sender, FlexGroupControl.eCustomisationAction.ColumnMoved)
    End Sub
    Public Sub Customised(sender As Object, ActionPerformed As FlexGroupControl.eCustomisationAction)
        ' A Select Case True block with only Case Else always runs its body.
        Select Case True
            Case Else


                AdjustGridActionsToRelectCustomisation(sender, ActionPerformed)
                IsCustom = True


        End Select
    End Sub


    ''' <summary>
    ''' Runs its body only while IsCustom is False. It makes previously grouped columns visible,
    ''' re-flags the current groups, and numbers the named non-fixed columns.
    ''' </summary>
    Public Sub CustomisedOld(sender As Object, e As EventArgs)
        If IsCustom Then Exit Sub
        IsCustom = True
        Select Case True
            Case Else

                Dim GrpCount As Integer
                Dim i As Integer
                Dim ColAction As clGRidActions.ClColumnProperties
                Dim GrpColumns As List(Of String)
                Dim ColName As String

                GrpColumns = _ReportGroup.Groups.Split(",").ToList
                GrpCount = GrpColumns.Count - 1
                For i = 0 To GrpCount
                    GrpColumns(i) = GrpColumns(i).Trim
                Next

                For Each ColAction In GridActions.ColAction.Values
                    If ColAction.GroupBy Then
                        ColAction.Visible = True
                        ColAction.GroupBy = False
                    End If
                Next

                For Each c As String In GrpColumns
                    GridActions.addColumn(c, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).GroupBy = True
                Next

                ' Numbering starts at Cols.Fixed, so with one fixed column the first data column
                ' gets Sequence 1 and fixed columns get none.
                Dim SeqNo As Integer = ReportGrid.Cols.Fixed
                Dim colCount As Integer = ReportGrid.Cols.Count - 1
                While SeqNo <= colCount
                    ColName = ReportGrid.Cols(SeqNo).Name.Trim
                    If ColName <> "" Then
                        ColAction = GridActions.addColumn(ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                        ColAction.Sequence = SeqNo
                    End If
                    SeqNo += 1
                End While

        End Select
    End Sub
    ''' <summary>
    ''' Each call adds the handlers again, so calling it twice would make every drag or
    ''' customisation run Customised twice.
    ''' </summary>
    Public Sub AddHandlerForCustomisation()

        Select Case True
            Case Else
                AddHandler ReportGrid.AfterDragColumn, AddressOf CustomisedColMove
                AddHandler _ReportGroup.Customised, AddressOf Customised
        End Select
    End Sub
    Public Sub Aftersort(ByVal sender As Object, e As Object)

        Select Case True
            Case Else
                ' Passes sender and arguments on unchanged through GridLoaded.
                RaiseEvent GridLoaded(sender, e)
        End Select

    End Sub


#End Region

End Class
End Namespace
