' Holds import state: three sorted lookups from string keys to staff entry lists, plus staff,
' settings and utility references.
Namespace WelroDex
    Partial Public Class clsGenericAccrImport
        Partial Private Class ImportState
            ''' <summary>
            ''' Each key maps to a list, so several entries can share one key.
            ''' </summary>
            Private _entriesByNameKey As SortedList(Of String, List(Of clStaff.Entry))
            Private _entriesByPayrollCode As SortedList(Of String, List(Of clStaff.Entry))
            Private _entriesByCode As SortedList(Of String, List(Of clStaff.Entry))
            Private _staff As clStaff
            Private _settings As clGarviDexSettings
            Private _utils As Utils
        End Class
    End Class
End Namespace
