' Plain data-holder classes nested inside the import form describe accrual records, entitlement
' names and employees. The classes have no behaviour: each parameterised constructor only copies
' its arguments into public fields of the same names, and nothing checks ranges or duplicates.
Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    Partial Public Class EmpAccrual
        Partial Public Class clEmpAccruals

        End Class

        ''' <summary>
        ''' Holds one hours figure for one entitlement and one card record. Nothing stops two
        ''' entries for the same pair.
        ''' </summary>
        Public Class EmployeeAccrualList
            Public EntitlementID As Integer
            Public CardRecordID As Integer
            Public Hours As Double

            Public Sub New(ByVal EntitlementID As Integer, ByVal CardRecordID As Integer, ByVal Hours As Double)
                Me.EntitlementID = EntitlementID
                Me.CardRecordID = CardRecordID
                Me.Hours = Hours
            End Sub
        End Class

        Public Class AccrualList
            Public EntitlementID As Integer
            Public EntitlementName As String

            Public Sub New(ByVal EntitlementID As Integer, ByVal EntitlementName As String)
                Me.EntitlementID = EntitlementID
                Me.EntitlementName = EntitlementName
            End Sub
        End Class

        Public Class EmployeeList
            Public EmployeeID As Integer
            Public LastName As String
            Public FirstName As String
            ''' <summary>
            ''' The inactive flag is stored as text rather than a Boolean, and any string passed in
            ''' is kept unchanged.
            ''' </summary>
            Public IsInactive As String

            Public Sub New(ByVal EmployeeID As Integer, ByVal LastName As String, ByVal FirstName As String, ByVal IsInactive As String)
                Me.EmployeeID = EmployeeID
                Me.LastName = LastName
                Me.FirstName = FirstName
                Me.IsInactive = IsInactive
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' LeaveID is a String and Hours a Single, unlike the Integer EntitlementID and Double Hours
    ''' above, so copying Hours between these classes can lose precision.
    ''' </summary>
    Public Class XeroAccrualList
        Public AccrualName As String
        Public LeaveID As String
        Public Hours As Single

        ''' <summary>
        ''' Leaves both strings as Nothing and Hours at 0 until the fields are set.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal AccrualName As String, ByVal LeaveID As String, ByVal Hours As Single)
            Me.AccrualName = AccrualName
            Me.LeaveID = LeaveID
            Me.Hours = Hours
        End Sub
    End Class
End Class
End Namespace
