' Keeps a list of records, each holding a name, payroll category and unit count. Add appends
' records in call order, and RemoveEntry deletes one record only when all four fields match
' exactly. Each record can format its own name either surname-first or given-name-first.
Namespace WelroDex
Public Class clDBTSInfo
Inherits List(Of Entry)

    Public Class Entry
        Public LastName As String, FirstName As String, PayrollCategory As String, Units As Single
        Public Function FullName(SurnameFirst As Boolean) As String
            'Utility for composing a full name.
            If LastName = "" Then Return FirstName
            If FirstName = "" Then Return LastName
            If SurnameFirst Then
                Return LastName & ", " & FirstName
            Else
                Return FirstName & " " & LastName
            End If
        End Function
    End Class

    Public Overloads Sub Add(LastName As String, FirstName As String, PayrollCategory As String, Units As Single)
        'Adds LastName,FirstName,PayrollCategory,Units to the list
        Dim E As Entry
        E = New Entry
        ' The entry is stored before its fields are set; because Entry is a class, the assignments
        ' below still reach the stored item.
        MyBase.Add(E)
        With E
            .LastName = LastName
            .FirstName = FirstName
            .PayrollCategory = PayrollCategory
            .Units = Units
        End With
    End Sub

    ''' <summary>
    ''' Returns True after removing at most one entry, and Units is matched by exact Single
    ''' equality.
    ''' </summary>
    Public Function RemoveEntry(LastName As String, FirstName As String, PayrollCategory As String, Units As Single) As Boolean
        Dim IX As Integer, E As Entry
        IX = Me.Count - 1
        ' The scan runs from the end, so among duplicates the most recently added one is removed.
        Do While IX >= 0
            E = Me(IX)
            If E.LastName = LastName Then
                If E.FirstName = FirstName Then
                    If E.PayrollCategory = PayrollCategory Then
                        If E.Units = Units Then
                            Me.RemoveAt(IX)
                            Return True
                        End If
                    End If
                End If
            End If
            E = Nothing
            IX -= 1
        Loop
        '---Not found---
        Return False
    End Function

End Class
End Namespace
