' Nested helper types for the timesheet view that total minutes per column, group per-staff day
' grids, merge those groups and sort rows by staff name. A StaffRowGroup pairs a clStaff with
' StaffDayGrid rows whose Ords hold fourteen lists of ColumnDifference entries, and it can drop
' rows with no entries or list the distinct Key and Label strings in use. StaffTimesheetSet folds
' several groups into one set, joining rows by StaffId and entries by ResolveLabel. RowSorter
' orders StaffDayGrid rows by the name StaffName builds for each StaffId.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports WelroDex.BridaToCloudService
Imports WelroDex._comodMain
Imports WelroDex._comodFiles
Imports C1.C1Preview

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits Form

#Region " Designer varis "

#End Region

#Region " Main Varis "

    Private Class ColumnEntry

        Public Name As String
        Public OriginalMinutes As Long
        Public NewMinutes As Long

        ''' <summary>
        ''' Returns new minus original, converted to Single; for example NewMinutes 5000 and
        ''' OriginalMinutes 3000 give 2000.
        ''' </summary>
        Public Function GetDifference() As Single

            Return NewMinutes - OriginalMinutes
        End Function
    End Class

    Private Class ColumnTotals

        Public Entries As New System.Collections.Generic.List(Of ColumnEntry)

        ''' <summary>
        ''' Linear scan by exact, case-sensitive name that returns the first match, or -1 when no
        ''' entry has that name.
        ''' </summary>
        Public Function IndexOf(ColName As String) As Integer
            Dim Found As Integer = -1
            For I1 As Integer = 0 To Entries.Count - 1
                If Entries(I1).Name = ColName Then
                    Found = I1
                    Exit For
                End If
            Next
            Return Found
        End Function

        ''' <summary>
        ''' Sums into the existing entry with the same name, otherwise appends one, so names stay
        ''' unique as long as entries are only added here; Add("A",1000,2000) then Add("A",500,0)
        ''' leaves one entry with 1500 and 2000.
        ''' </summary>
        Public Sub Add(ColName As String, OrigMinsTimes1000 As Long, NewMinsTimes1000 As Long)
            Dim tmT As ColumnEntry
            If Entries.Count <> 0 Then
                For I2 As Integer = 0 To Entries.Count - 1
                    If Entries(I2).Name = ColName Then
                        Entries(I2).OriginalMinutes += OrigMinsTimes1000
                        Entries(I2).NewMinutes += NewMinsTimes1000
                        Exit Sub
                    End If
                Next
            End If

            tmT = New ColumnEntry
            tmT.Name = ColName
            tmT.OriginalMinutes = OrigMinsTimes1000
            tmT.NewMinutes = NewMinsTimes1000
            Entries.Add(tmT)

        End Sub

    End Class

#End Region

#Region " Nested Classes "

    Private Class StaffRowGroup

        Public Rows As List(Of StaffDayGrid)
        Public Staff As clStaff
        Public Sub New(ByVal s1 As clStaff)
            Staff = s1
            Rows = New List(Of StaffDayGrid)
        End Sub

        Public Sub RemoveEmptyRows()

            Dim HasEntries As Boolean
            ' Walks backwards so RemoveAt does not shift rows that are still to be checked.
            For I2 As Integer = Rows.Count - 1 To 0 Step -1

                HasEntries = False
                ' Each row has fourteen Ords slots, 0 to 13, and it is kept if any slot holds at
                ' least one entry.
                For I3 As Integer = 0 To 13
                    If Rows(I2).Ords(I3).Count > 0 Then
                        HasEntries = True
                        Exit For
                    End If
                Next

                If HasEntries = False Then Rows.RemoveAt(I2)

            Next

        End Sub

        ''' <summary>
        ''' Collects non-empty Key and Label values from every entry in first-seen order, and a
        ''' string used as a Key in one place and a Label in another is listed once.
        ''' </summary>
        Public Function GetDistinctNames() As List(Of String)

            Dim stT As List(Of String)
            stT = New List(Of String)

            For I1 As Integer = 0 To Rows.Count - 1
                For I2 As Integer = 0 To 13
                    For I3 As Integer = 0 To Rows(I1).Ords(I2).Count - 1
                        With Rows(I1).Ords(I2)(I3)
                            If .Key <> "" AndAlso stT.Contains(.Key) = False Then stT.Add(.Key)
                            If .Label <> "" AndAlso stT.Contains(.Label) = False Then stT.Add(.Label)
                        End With
                    Next
                Next
            Next

            Return stT

        End Function

    End Class

    Private Class StaffTimesheetSet

        Public Rows As List(Of StaffDayGrid)
        Public Staff As clStaff
        ''' <summary>
        ''' Staff from all groups are gathered once per Code, and rows sharing a StaffId across
        ''' groups collapse into one grid whose fourteen slots are merged from each source row in
        ''' turn.
        ''' </summary>
        Public Sub New(ByVal List1 As List(Of StaffRowGroup))
            Dim RowIndex As Integer
            Rows = New List(Of StaffDayGrid)
            Staff = New clStaff
            For I1 As Integer = 0 To List1.Count - 1
                For I2 As Integer = 0 To List1(I1).Staff.Count - 1
                    If Staff.IndexOf(List1(I1).Staff(I2).Code, True) = -1 Then Staff.AddWithExistingStaffCode(List1(I1).Staff(I2), False)
                Next
                For I4 As Integer = 0 To List1(I1).Rows.Count - 1
                    RowIndex = -1
                    For I5 As Integer = 0 To Rows.Count - 1
                        If List1(I1).Rows(I4).StaffId = Rows(I5).StaffId Then
                            RowIndex = I5
                            Exit For
                        End If
                    Next
                    If RowIndex = -1 Then
                        ' A grid first seen in this group is created with this group's Staff and
                        ' the row's StaffId before its entries are merged in.
                        Rows.Add(New StaffDayGrid(List1(I1).Staff, List1(I1).Rows(I4).StaffId))
                        RowIndex = Rows.Count - 1
                    End If
                    With Rows(RowIndex)
                        For I3 As Integer = 0 To 13
                            MergeEntries(.Ords(I3), List1(I1).Rows(I4).Ords(I3))
                        Next
                    End With
                Next
            Next
        End Sub

        ''' <summary>
        ''' Entries are matched by ResolveLabel and their minutes summed; unmatched ones are added
        ''' as new ColumnDifference objects, so later sums change State1's objects and not List2's.
        ''' </summary>
        Private Sub MergeEntries(ByRef State1 As List(Of ColumnDifference), List2 As List(Of ColumnDifference))

            Dim Found As Boolean
            Dim NewEntry As ColumnDifference
            For I2 As Integer = 0 To List2.Count - 1
                Found = False
                For I1 As Integer = 0 To State1.Count - 1
                    ' Only the first entry with an equal label receives the minutes, because the
                    ' loop exits on that match.
                    If State1(I1).ResolveLabel() = List2(I2).ResolveLabel() Then
                        State1(I1).OriginalMinutes += List2(I2).OriginalMinutes
                        State1(I1).NewMinutes += List2(I2).NewMinutes
                        Found = True
                        Exit For
                    End If
                Next
                If Found = False Then
                    NewEntry = New ColumnDifference(List2(I2).Key, List2(I2).Label, List2(I2).OriginalMinutes, List2(I2).NewMinutes)
                    State1.Add(NewEntry)
                End If
            Next

        End Sub

    End Class

    <Serializable()>
    Private Class RowSorter
        Implements IComparer(Of StaffDayGrid)

        Private mStaff As clStaff

        Public Sub New(ByVal stfUse As clStaff)
            ' Keeps the result of _comodMain.Clone, and names are looked up in it on every
            ' comparison.
            mStaff = _comodMain.Clone(stfUse)
        End Sub

        Public Function Compare(x As StaffDayGrid, y As StaffDayGrid) As Integer Implements IComparer(Of StaffDayGrid).Compare
            ' Orders rows by the names StaffName gives for each StaffId, with
            ' LocOpts.SortTimesheetsbyFirst passed in, using String.Compare with its default
            ' case-sensitive, culture-aware rules.
            Return String.Compare(StaffName(mStaff, False, LocOpts.SortTimesheetsbyFirst, x.StaffId, False, False, "", False), StaffName(mStaff, False, LocOpts.SortTimesheetsbyFirst, y.StaffId, False, False, "", False))
        End Function

    End Class


#End Region

End Class
End Namespace
