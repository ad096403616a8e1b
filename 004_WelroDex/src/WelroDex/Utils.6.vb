' Fills list controls and turns durations into display text. FormatTimeSpan fills a localized
' template by replacing placeholder tokens and cutting out the parts for units that are zero. The
' list loaders take their rows from one of three sources: a SqlConnection read directly, a
' DataTable bound from GetDataSet, or value and name pairs built from an enum. Enum names have
' their underscores turned into dots, and the pairs go to a ComboBox data source, a standalone
' DataTable or a C1FlexGrid column data map.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class Utils

    ''' <summary>
    ''' Works on template string 32036, which is expected to hold XDaysX, XHoursX, XMinutesX and
    ''' AndXSecondsX in that order; each zero unit is removed together with its surrounding text.
    ''' </summary>
    Public Function FormatTimeSpan(ByVal X As TimeSpan) As String
        Dim R As String
        R = GetStringById(32036)

        If X.Days >= 1 Then
            R = Replace(R, "XDaysX", X.Days)
        Else
            ' With no days, everything through the word Days plus one more character is dropped,
            ' so the text starts at the hours part.
            R = Mid(R, InStr(R, "Days") + 5)
        End If

        If X.Hours >= 1 Then
            R = Replace(R, "XHoursX", X.Hours)
        Else
            ' With zero hours, the text before XHoursX is kept only if days were shown. Math.Max
            ' turns a missing token (InStr returning 0) into an empty prefix. The text resumes
            ' after the word Hours and one more character.
            R = If(X.Days >= 1, Left(R, Math.Max(InStr(R, "XHoursX") - 1, 0)), "") & Mid(R, InStr(R, "Hours") + 6)
        End If

        If X.Minutes >= 1 Then
            R = Replace(R, "XMinutesX", X.Minutes)
        Else
            ' Same cut for minutes, keeping the prefix only when days or hours were shown; for
            ' example, 0 days, 0 hours and 5 minutes gives text starting at the minutes part.
            R = If(X.Days >= 1 OrElse X.Hours >= 1, Left(R, Math.Max(InStr(R, "XMinutesX") - 1, 0)), "") & Mid(R, InStr(R, "Minutes") + 8)
        End If

        ' Seconds are always written, so a zero-second span still shows 0.
        R = Replace(R, "AndXSecondsX", X.Seconds)

        FormatTimeSpan = R

    End Function

    ''' <summary>
    ''' Adds one string per result row; any connection that is not a SqlConnection returns at once
    ''' and leaves the list unchanged.
    ''' </summary>
    Public Sub LoadCheckedListBox(ByVal ParentForm As Form, ByVal CombBox As CheckedListBox, ByVal Sql As String, ByVal DbCon As Object)

        Try

            If Not TypeOf DbCon Is SqlConnection Then Exit Sub
            Dim Comm As New SqlCommand
            Comm.Connection = DbCon
            Comm.CommandText = Sql
            Dim R As SqlDataReader = Comm.ExecuteReader
            Try
                Dim I As Integer
                Dim OG As String
                Dim LstCt As Integer

                CombBox.Items.Clear()

                Do While R.Read = True
                    OG = ""
                    LstCt = R.FieldCount - 1

                    For I = 0 To LstCt
                        ' Null columns are skipped, and if the first column is null, OG stays
                        ' empty and every later column is ignored. Example: the row (A, B, C)
                        ' becomes A, then string 5448, B, a dot and C.
                        If Not IsDBNull(R(I)) Then
                            If I = 0 Then
                                OG = R(I)
                            ElseIf I = 1 And OG <> "" Then
                                OG = (OG & GetStringById(5448)) + R(I)
                            ElseIf OG <> "" Then
                                OG = (OG & ".") + R(I)
                            End If
                        End If
                    Next I

                    CombBox.Items.Add(OG)
                Loop

            Finally
                ' The Finally block releases the reader and command even when reading fails; the
                ' error then reaches the outer Catch.
                R.Close()
                R = Nothing
                Comm.Dispose()
                Comm = Nothing
            End Try

        Catch ex As Exception
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message & " Caught error in LoadCheckedListBox - Unable to load requested List Items for " & CombBox.Name & " / " & Sql, MsgBoxStyle.OkOnly, Nothing)
        End Try

    End Sub

    Public Sub LoadCombDt(ByVal ParentForm As Form, ByVal CombBox As Object, ByVal Sql As String, ByVal DbCon As Object, ByVal ClearList As Boolean)

        Dim dt As DataTable

        Dim Combo As ComboBox

        dt = GetDataSet(ParentForm, Sql, DbCon).Tables(0)
        Combo = CombBox

        ' The binding is cleared before Items.Clear, because Items cannot be changed while a
        ' DataSource is set.
        Combo.DataSource = Nothing
        Combo.Items.Clear()
        Combo.ValueMember = dt.Columns(0).ColumnName

        ' A one-column result uses that column for both value and display.
        If dt.Columns.Count > 1 Then
            Combo.DisplayMember = dt.Columns(1).ColumnName
        Else
            Combo.DisplayMember = dt.Columns(0).ColumnName
        End If

        Combo.DataSource = dt
        Combo = Nothing

    End Sub

    Public Sub LoadCombo(ByVal ParentForm As Form, ByVal CombBox As Object, ByVal Sql As String, ByVal DbCon As Object)
        ' Forwards to the five-argument overload with True as the last argument.
        LoadCombo(ParentForm, CombBox, Sql, DbCon, True)
    End Sub


    ''' <summary>
    ''' Gives one row per value from Enum.GetValues, keeping the raw enum value; for example, a
    ''' member Ver_2 shows as Ver.2.
    ''' </summary>
    Public Shared Function EnumToDT(ByVal EnType As Type) As DataTable

        Dim dt As New DataTable
        Dim A As Array

        dt.Columns.Add("EnumValue", GetType(Object))
        dt.Columns.Add("StringValue", GetType(String))

        A = [Enum].GetValues(EnType)

        For I As Integer = 0 To A.Length - 1
            Dim AVal = A(I)
            Dim SVal As String = [Enum].GetName(EnType, A(I)).Replace("_", ".")
            Dim drEntry As DataRow = dt.NewRow()

            drEntry("EnumValue") = AVal
            drEntry("StringValue") = SVal
            dt.Rows.Add(drEntry)
        Next

        Return dt

    End Function

    ''' <summary>
    ''' Replaces the items with the list's strings in list order.
    ''' </summary>
    Public Sub LoadCombo(ByRef Combo As ComboBox, ByVal Items As List(Of String))

        Combo.Items.Clear()

        For I As Integer = 0 To Items.Count - 1
            Combo.Items.Add(Items(I))
        Next

    End Sub

    Public Sub LoadCombo(ByRef CombBox As ComboBox, ByVal EnType As Type)

        Dim RTk As New DataTable
        Dim EnumArray As Array
        Dim CB As Integer
        Dim C As Integer
        Dim OutString As String

        RTk.Columns.Add("Val", GetType(Object))
        RTk.Columns.Add("StringDesc", GetType(String))

        EnumArray = [Enum].GetValues(EnType)

        CB = EnumArray.Length - 1

        For C = 0 To CB

            Dim Env = EnumArray(C)
            OutString = [Enum].GetName(EnType, EnumArray(C)).Replace("_", ".")

            Dim Dr As DataRow = RTk.NewRow()
            Dr("Val") = Env
            Dr("StringDesc") = OutString

            RTk.Rows.Add(Dr)

        Next C

        ' Unbinding first means the new member names are set before the new table is bound.
        CombBox.DataSource = Nothing
        CombBox.DisplayMember = "StringDesc"
        CombBox.ValueMember = "Val"
        CombBox.DataSource = RTk

    End Sub

    ''' <summary>
    ''' The DataMap makes the grid show the dotted name for each enum value stored in the column.
    ''' </summary>
    Public Sub LoadC1ComboDMAP(ByRef C1Col As C1.Win.C1FlexGrid.Column, ByVal EnType As Type)

        Dim DMap As New ListDictionary
        Dim EnumArray = [Enum].GetValues(EnType)
        Dim CB As Integer
        Dim C As Integer

        CB = EnumArray.Length - 1

        For C = 0 To CB

            DMap.Add(EnumArray(C), [Enum].GetName(EnType, EnumArray(C)).Replace("_", "."))

        Next

        C1Col.DataType = EnType
        C1Col.DataMap = DMap

    End Sub

End Class

End Namespace
