' Copies a DataTable into a FlexGrid and gives e-mail addresses a quick structural check. The grid
' loader sizes the grid to the table plus its fixed header rows and columns. It then names and
' types each column from the table, writes every cell through DBValue and autosizes the columns.
' All of this runs between BeginUpdate and EndUpdate, so the grid redraws once.
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf
Imports C1.Win.C1SuperTooltip


Namespace WelroDex
Partial Public Class Utils

#Region "more grid stuff"

    ' _do_not_use_LoadC1GridFromDatatable ' only used in some shared modules
    ' better to write to grid one row at a time using your own loop
    ' has a fence to ensure if datatable is out of sync with the grid that a crash does not occur
    Public Sub _do_not_use_LoadC1GridFromDatatable(WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, UsingTable As DataTable)
        With WhichGrid
            .BeginUpdate()
            Dim startrow As Integer = .Rows.Fixed
            Dim startcol As Integer = .Cols.Fixed
            Dim c As Integer = 0
            Dim r As Integer = 0
            Dim t As Type = Nothing

            ' Counts include the fixed area, so 5 table rows under 1 fixed row give 6 grid rows.
            .Rows.Count = UsingTable.Rows.Count + startrow
            .Cols.Count = UsingTable.Columns.Count + startcol

            For c = 0 To UsingTable.Columns.Count - 1
                Dim cx As Integer = .Cols.Fixed + c
                .Cols(cx).Name = UsingTable.Columns(c).ColumnName
                .Cols(cx).Caption = UsingTable.Columns(c).ColumnName
                t = UsingTable.Columns(c).DataType

                If t = GetType(System.Boolean) Then
                    .Cols(cx).DataType = GetType(System.Boolean)
                ElseIf t = GetType(System.DateTime) Then
                    .Cols(cx).DataType = GetType(System.DateTime)
                ElseIf t = GetType(System.Int32) OrElse t = GetType(System.Int16) OrElse t = GetType(System.Int64) Then
                    .Cols(cx).DataType = GetType(System.Int32)
                ElseIf t Is GetType(System.Decimal) OrElse t = GetType(System.Double) OrElse t = GetType(System.Single) Then
                    .Cols(cx).DataType = GetType(System.Double)
                ElseIf t = GetType(System.String) Then
                    .Cols(cx).DataType = GetType(System.String)
                End If
            Next

            For r = 0 To UsingTable.Rows.Count - 1
                ' Adds one more row if the grid is still too short for table row r.
                If startrow + r > .Rows.Count - 1 Then
                    .Rows.Count += 1
                End If
                For c = 0 To UsingTable.Columns.Count - 1
                    ' Each raw table value passes through DBValue before it reaches the grid cell.
                    Dim cellvalue As Object = DBValue(UsingTable.Rows(r).Item(c))
                    .Item(startrow + r, startcol + c) = cellvalue
                Next
            Next

            .AutoSizeCols()
            .EndUpdate()
        End With
    End Sub

#End Region

#Region "Email Validation"
    Public Shared Function ValidEmail(email As String, Optional BlankIsValid As Boolean = True) As Boolean
        Dim Valid As Boolean = False
        Dim EmailParts As String()

        ' A blank or whitespace-only address returns True only when BlankIsValid is set; otherwise
        ' it reaches the False branch below.
        If BlankIsValid Then
            If email.Trim() = "" Then
                Return True
            End If
        End If
        email = email.ToLower()
        email = email.ToLower().Trim()

        Valid = True

        If email <> "" Then
            EmailParts = email.Split("@"c)

            If EmailParts.Length = 2 Then
                'QUICK VALIDATION
                ' We want something@something.something
                ' This ensures atleast one "@", and at least one "." after the "@"
                Valid = Valid And Not EmailParts(0).Contains("..") AndAlso Not EmailParts(1).Contains("..")
                Valid = Valid And EmailParts(1).Contains(".")
            Else
                Valid = False
            End If
        Else
            Valid = False
        End If

        Return Valid
    End Function

#End Region

End Class
End Namespace
