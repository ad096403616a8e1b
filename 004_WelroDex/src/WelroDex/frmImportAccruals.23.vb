#Region " Imports "


#End Region

Namespace WelroDex

    Partial Public Class frmImportAccruals
        Inherits System.Windows.Forms.Form

#Region " Class Accrual Emp Key TESTING "

        ' Repeats the class EmpAccrual of frmImportAccruals.24.vb (line 13), the copy that is built.
#If False Then
        ''' <summary>
        ''' Holds one employee's accrual entries, one per entitlement and leave-type pair.
        ''' </summary>
        Private Class EmpAccrual

            Public Key As String                'External ID
            Public StaffName As String          'External Name, For descriptive purposes only
            Public CardRecFound As Boolean

            Public Sub New(ByVal Emp As clsGenericEmp)
                Me.Key = Emp.Key
                Me.StaffName = Emp.StaffName
            End Sub

            Private List As New List(Of EmpAccrualDetailed)

            ''' <summary>
            ''' Returns the index of the entry matching both IDs, so a leave type shared by several
            ''' paycodes gets one entry per paycode.
            ''' </summary>
            Public Function FindOrCreate(ByVal EntitlementID As Integer, ByVal CardRecordID As Integer) As Integer

                For iEnt As Integer = 0 To Me.List.Count - 1
                    If Me.List(iEnt).EntitlementID = EntitlementID AndAlso Me.List(iEnt).CardRecordID = CardRecordID Then
                        Return iEnt
                    End If
                Next

                ' A new entry starts with Taken and Accrued at zero and no EntitlementName.
                Me.List.Add(New EmpAccrualDetailed With {.EntitlementID = EntitlementID, .CardRecordID = CardRecordID})
                Return Me.List.Count - 1

            End Function

        End Class
#End If

        Private Class EmpAccrualDetailed
            Public EntitlementName As String            'Text Name, for descriptive purposes
            Public EntitlementID As Integer             'Paycode ID, will be unique in the database
            Public CardRecordID As Integer              'Leave type record ID, will be unique to staff memeber but may be shared across multiple paycodes.

            'Import Aggregate Taken & Accrued
            Public Taken As Single
            Public Accrued As Single
        End Class

#End Region

    End Class

End Namespace
