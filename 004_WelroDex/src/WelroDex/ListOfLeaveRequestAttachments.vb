' Wraps a list of leave request attachment records in one class, whose Items list is created with
' each instance.
Namespace WelroDex
Public Class ListOfLeaveRequestAttachments
    Public Items As New List(Of LeaveRequestAttInfo)
End Class
End Namespace
