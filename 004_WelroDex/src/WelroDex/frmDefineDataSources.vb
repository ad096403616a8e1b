' Lets the user check data sources, view their combined field schema, and move checked fields into
' an include/exclude list and back again. Load resets all three grids, then Shown loads the source
' names into grdSources. Viewing fields merges the schemas of the checked sources into grdfields.
' Include and exclude copy checked field rows into grIncludeExclude and hide them in grdfields,
' and Remove shows them again. After edits, data source changes and each button action, DoButtons
' sets which buttons are enabled from the current check boxes.
Imports C1.Win.C1FlexGrid
Imports WelroDex.clReportBuilderClasses

Namespace WelroDex
Public Class frmDefineDataSources
    ''' <summary>
    ''' Set to "" by include and to "NewFields" by exclude, and read by DoButtons when enabling
    ''' those two buttons.
    ''' </summary>
    Dim selectedtable As String = ""
    Dim listofsources As clRepListOfDataSources

    Public Sub LoadDataSources()
        listofsources = New clRepListOfDataSources
        listofsources.MakeNew("")
        listofsources.GetDataSourceNames()
        LoadDataSourceGrid()
    End Sub

    Public Sub LoadDataSourceGrid()
        grdSources.DataSource = listofsources.SourceNames
        ' Column 0 is typed Boolean so it holds the check state that AnyChecked and the
        ' view-fields loop read.
        grdSources.Cols(0).Caption = "Activated?"
        grdSources.Cols(0).DataType = GetType(Boolean)
        grdSources.AutoSizeCols()
    End Sub

    Public Sub InitGrids()
        With grdSources
            ' A count of 1 keeps only the header row, so data rows start at index 1, which is why
            ' every loop here starts at 1.
            .Rows.Count = 1
        End With
        With grdfields
            .Rows.Count = 1
        End With
        With grIncludeExclude
            .Rows.Count = 1
            .Cols(0).Caption = "Activated?"
            .Cols(0).DataType = GetType(Boolean)
            .Cols(1).Caption = "Field_Name"
            .Cols(2).Caption = "Include_Title"
            ' Naming the columns lets Remove read the cell as "Field_Name" rather than by index.
            .Cols(1).Name = "Field_Name"
            .Cols(2).Name = "Include_Title"
        End With
    End Sub

    Private Sub frmDefineDataSources_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitGrids()
    End Sub

    Private Sub grdSourceschanged(sender As Object, e As EventArgs) Handles grdSources.Click
    End Sub

    Private Sub frmDefineDataSources_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        LoadDataSources()
        DoButtons()
    End Sub

    Public Sub grddatachanged(sender As Object, e As EventArgs) Handles grdSources.DataSourceChanged, grdfields.DataSourceChanged, grIncludeExclude.DataSourceChanged
        CallByName(sender, "", CallType.Method)
        DoButtons()
    End Sub

    Private Sub btninclude_Click(sender As Object, e As EventArgs) Handles btnexclude.Click, btninclude.Click
        If sender Is btninclude Then
            selectedtable = ""
        Else
            selectedtable = "NewFields"
        End If
        AddFields()
        DoButtons()
    End Sub

    Public Sub AddFields()
        Dim iRow, iCol As Integer
        ' Columns 1 onward are copied by index, so both grids must share column order. The source
        ' row is unchecked and hidden rather than deleted, so Remove can make it visible again.
        For iRow = 1 To grdfields.Rows.Count - 1
            If CBool(grdfields.Item(iRow, 0)) Then
                grIncludeExclude.AddItem("")
                For iCol = 1 To grdfields.Cols.Count - 1
                    grIncludeExclude.Item(grIncludeExclude.Rows.Count - 1, iCol) = grdfields.Item(iRow, iCol)
                Next
                grdfields.Item(iRow, 0) = False
                grdfields.Rows(iRow).Visible = False
            End If
        Next
    End Sub

    Private Sub z_BeforeEdit(Sender As Object, e As RowColEventArgs) Handles grdSources.BeforeEdit, grdfields.BeforeEdit, grIncludeExclude.BeforeEdit
        ' Only the check column is editable; an edit in any other cell is cancelled.
        If e.Col <> 0 Then e.Cancel = True
    End Sub

    Private Sub z_AfterEdit(Sender As Object, e As RowColEventArgs) Handles grdSources.AfterEdit, grdfields.AfterEdit, grIncludeExclude.AfterEdit
        DoButtons() 'Do buttons on any change
    End Sub

    ''' <summary>
    ''' Scans data rows from 1 and stops at the first true cell in col; a grid with only its header
    ''' row gives False.
    ''' </summary>
    Function AnyChecked(ByVal Whichgrid As Object, col As Integer) As Boolean
        AnyChecked = False
        Dim cgrid As C1FlexGrid
        cgrid = CType(Whichgrid, C1FlexGrid)
        For i = 1 To cgrid.Rows.Count - 1
            If CBool(cgrid.Item(i, col)) Then
                AnyChecked = True
                Exit For
            End If
        Next
        cgrid = Nothing
    End Function

    Public Sub DoButtons()
        btnexclude.Enabled = AnyChecked(grdfields, 0) And (selectedtable = "" Or selectedtable = "NewFields")
        btninclude.Enabled = AnyChecked(grdfields, 0) And (selectedtable = "" Or selectedtable = "")
        btnRemove.Enabled = AnyChecked(grIncludeExclude, 0)
        btnviewfields.Enabled = AnyChecked(grdSources, 0)
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim iMainRow As Integer
        Dim fieldname As String
        Dim iFieldRow As Integer
        ' Walks upward so that RemoveItem does not shift rows not yet visited. The match in
        ' grdfields is a whole-cell, case-insensitive search. A checked row with no match stays in
        ' the list.
        For iMainRow = grIncludeExclude.Rows.Count - 1 To 1 Step -1
            If CBool(grIncludeExclude.Item(iMainRow, 0)) Then
                fieldname = CStr(grIncludeExclude.Item(iMainRow, "Field_Name"))
                iFieldRow = grdfields.FindRow(fieldname, 1, grdfields.Cols.IndexOf("Field_Name"), False, True, False)
                If iFieldRow > 0 Then
                    grdfields.Rows(iFieldRow).Visible = True
                    grIncludeExclude.RemoveItem(iMainRow)
                End If
            End If
        Next
        DoButtons()
    End Sub

    Private Sub btnviewfields_Click(sender As Object, e As EventArgs) Handles btnviewfields.Click
        Dim schematable As DataTable = Nothing
        Dim iRow, sourceindex As Integer
        ' The first checked source's schema is copied, and later ones are merged into it. If no
        ' source is checked, schematable stays Nothing and grdfields is left unbound.
        For iRow = 1 To grdSources.Rows.Count - 1
            If CBool(grdSources.Item(iRow, 0)) Then
                sourceindex = CInt(grdSources.Item(iRow, ""))
                If schematable Is Nothing Then
                    schematable = listofsources(CType(sourceindex, clRepBuilderSource.enumWhichDataSource)).ObjectSchema.Copy()
                Else
                    schematable.Merge(listofsources(CType(sourceindex, clRepBuilderSource.enumWhichDataSource)).ObjectSchema.Copy())
                End If
            End If
        Next
        With grdfields
            .DataSource = Nothing
            .DataSource = schematable
            .Cols(0).Caption = "Activated?"
            .Cols(0).DataType = GetType(Boolean)
            .AutoSizeCols()
        End With
    End Sub
End Class
End Namespace
