' Keeps running accrual hour totals in a list, one entry per pair of card record ID and
' entitlement ID. Callers get an index from FindOrCreate, then call AddAccrual on that entry to
' add hours; IndexOf only looks up. The nested connection class holds four strings that start
' empty.
Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    Private Class SftpConnectionInfo
        Public LookupValueA As String = ""
        Public LookupValueB As String = ""
        Public LookupValueC As String = ""
        Public LookupValueD As String = ""
    End Class


    Public Class EmpAccrual
        Public EmpAccruals As List(Of clEmpAccruals)

        Public Sub New()

            EmpAccruals = New List(Of clEmpAccruals)

        End Sub

        ''' <summary>
        ''' A linear scan that returns the index of the first entry matching both IDs. It returns -1
        ''' when nothing matches, including when the list is empty.
        ''' </summary>
        Public Function IndexOf(EntitlementID As Integer, CardRecordID As Integer) As Integer

            For X = 0 To EmpAccruals.Count - 1

                If EmpAccruals(X).CardRecordID = CardRecordID Then
                    If EmpAccruals(X).EntitlementID = EntitlementID Then
                        Return X
                    End If
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Uses the same scan as IndexOf. On a miss it appends a new entry with zero hours and
        ''' returns its index, so a list of 3 yields 3.
        ''' </summary>
        Public Function FindOrCreate(EntitlementID As Integer, CardRecordID As Integer) As Integer

            For X = 0 To EmpAccruals.Count - 1

                If EmpAccruals(X).CardRecordID = CardRecordID Then

                    If EmpAccruals(X).EntitlementID = EntitlementID Then
                        Return X
                    End If

                End If

            Next

            Dim Item As New clEmpAccruals

            Item.CardRecordID = CardRecordID
            Item.EntitlementID = EntitlementID

            EmpAccruals.Add(Item)

            Return EmpAccruals.Count - 1

        End Function


        Public Class clEmpAccruals
            Public EntitlementID As Integer
            Public CardRecordID As Integer
            ''' <summary>
            ''' Starts at 0 and grows only through AddAccrual.
            ''' </summary>
            Public AccrualHours As Double

            Public Sub AddAccrual(Hours As Double)

                ' Adds to the stored hours, so after two calls both values are summed.
                AccrualHours += Hours

            End Sub

        End Class


    End Class

End Class

End Namespace
