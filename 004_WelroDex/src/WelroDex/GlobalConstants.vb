Namespace WelroDex
''' <summary>
''' Names the leave screens share: the column names of the staff leave summary, and the kind of
''' request a new leave booking opens with.
''' </summary>
Public NotInheritable Class GlobalConstants
    Public Const CODE As String = "Code"
    Public Const NAME As String = "Name"
    Public Const STAFF_ID As String = "StaffID"
    Public Const LEAVES As String = "Leaves"

    ''' <summary>
    ''' The request kind that the other callers of the leave booking form pass for a new booking.
    ''' </summary>
    Public Shared ReadOnly Property NEW_LEAVE_ID As String
        Get
            Return StringTable.StringTable.GetMessageText(12132)
        End Get
    End Property
End Class
End Namespace
