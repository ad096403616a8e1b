' Sorts accrual adjustments by effective date, but moves each IsSetTo adjustment to 23:59:59 on
' its effective day so that it sorts after other adjustments dated earlier that day.
' SortAdjustments reorders the caller's list in place through the private EffectiveDateComparer.
Imports clAccruals
Imports clAPI
Imports clRoles
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.AccrualUtilsv2_0
Imports System.math

Namespace WelroDex.AccrualUtilsv2_0._Accrual
Public Module modAPIAccrual
     
    Public Sub SortAdjustments(ByRef AccrualItems As List(Of AccrualAdjustment))
        AccrualItems.Sort(New EffectiveDateComparer)
    End Sub
 
    
    Private Class EffectiveDateComparer
        Implements IComparer(Of AccrualAdjustment)
        
        Public Function Compare(ByVal x As AccrualAdjustment, ByVal y As AccrualAdjustment) As Integer Implements IComparer(Of AccrualAdjustment).Compare
            Dim xdate As Date
            Dim ydate As Date
            ' For example, an IsSetTo item effective 1 March 09:00 compares as 1 March 23:59:59,
            ' so a plain item at 1 March 17:00 sorts before it. List.Sort is not stable, so items
            ' with equal keys may swap.
            If x.IsSetTo Then
                xdate = New Date(x.Effective.Year, x.Effective.Month, x.Effective.Day, 23, 59, 59)
            Else
                xdate = x.Effective
            End If

            If y.IsSetTo Then
                ydate = New Date(y.Effective.Year, y.Effective.Month, y.Effective.Day, 23, 59, 59)
            Else
                ydate = y.Effective
            End If

            Return xdate.CompareTo(ydate)

        End Function
    End Class

 
End Module
End Namespace
