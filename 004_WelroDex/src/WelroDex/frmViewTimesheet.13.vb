' Collects per-staff minute differences across fourteen day slots and folds them into column
' totals. A StaffDayGrid keeps one list of ColumnDifference entries per slot. BuildEntryTotals
' walks every slot and adds each entry's original minutes under its Key and its new minutes under
' its Label.
Imports ObsaTo.Core
Imports ObsaTo.Cloud.Iface
Imports C1.C1Zip
Imports C1.C1Pdf
Imports MemCompressor.Core
Imports System.ComponentModel
Imports System.ServiceModel

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits Form

    Private Class ColumnDifference
        Public Key As String
        Public Label As String
        Public OriginalMinutes As Long
        Public NewMinutes As Long

        Sub New(ByVal Key As String, ByVal Label As String, ByVal OriginalMinutes As Long, ByVal NewMinutes As Long)
            Me.Key = Key
            Me.Label = Label
            Me.OriginalMinutes = OriginalMinutes
            Me.NewMinutes = NewMinutes
        End Sub

        ''' <summary>
        ''' Returns Label only when Key is empty; otherwise Key wins, even if Label is also set.
        ''' </summary>
        Function ResolveLabel() As String
            If Key = "" Then
                Return Label
            Else
                Return Key
            End If
        End Function
    End Class

    Private Class StaffDayGrid
        Public StaffId As String
        Public DisplayName As String
        Public Ords As List(Of ColumnDifference)()

        Sub New(ByVal Staff As clStaff, ByVal Shift As String)
            ' ReDim Ords(13) gives indices 0 to 13, which is fourteen slots. Each slot gets an
            ' empty list below, so callers can add to it without null checks.
            ReDim Ords(13)
            Me.StaffId = Shift
            DisplayName = _comodMain.StaffName(Staff, True, _
                               LocOpts.ShowSurnameLast, Shift, False, False, "", False)
            For TD = 0 To 13
                Ords(TD) = New List(Of ColumnDifference)
            Next
        End Sub

        Function BuildEntryTotals() As ColumnTotals
            Dim SubClasse As New ColumnTotals
            Dim MaxI As Integer
            For TD = 0 To 13
                MaxI = Ords(TD).Count - 1
                For I = 0 To MaxI
                    With Ords(TD)(I)
                        ' For example, Key "A" with 30 original minutes and Label "B" with 45 new
                        ' minutes add (A, 30, 0) and (B, 0, 45). Zero minutes or blank names add
                        ' nothing.
                        If .Key <> "" AndAlso .OriginalMinutes <> 0 Then
                            SubClasse.Add(.Key, .OriginalMinutes, 0)
                        End If
                        If .Label <> "" AndAlso .NewMinutes <> 0 Then
                            SubClasse.Add(.Label, 0, .NewMinutes)
                        End If
                    End With
                Next
            Next
            Return SubClasse
        End Function

    End Class

End Class
End Namespace
