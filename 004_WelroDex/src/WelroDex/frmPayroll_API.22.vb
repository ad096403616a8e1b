' Nested class that pairs a person's first name and surname with two hourly rates, BaseHourlyRate
' and XeroBaseHourlyRate, set either all at once or one by one after the empty constructor.
Imports SolriNia
Imports ObsaTo
Imports C1.C1Pdf

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Partial Protected Class PayRateDifferences

        ''' <summary>
        ''' Sets nothing itself, so callers can assign the values one at a time.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal FirstName As String, _
                    ByVal Surname As String, _
                    ByVal BaseHourlyRate As Single, _
                    ByVal XeroBaseHourlyRate As Single)
            ' The parameters share the members' names, so Me. is needed to reach the members
            ' instead of the parameters.
            Me.FirstName = FirstName
            Me.Surname = Surname
            Me.BaseHourlyRate = BaseHourlyRate
            Me.XeroBaseHourlyRate = XeroBaseHourlyRate
        End Sub
    End Class
End Class
End Namespace
