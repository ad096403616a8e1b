' Declares a form derived from frmRGRosteredHours that holds name-keyed lookups of groups and
' staff lists, plus a shared helper that fetches message text by numeric id from the global string
' table.
Imports C1.C1Report
Imports ObsaTo.API_1_0.StaffListService
Imports ObsaTo.API_1_0.System.StaffService
Imports ObsaTo.API_2.RosterService
Imports WelroDex.clGRidActions
Imports ObsaTo.API_2.UserService
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGHourlystaffCounts
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' SortedList keeps its names in order and rejects duplicate keys.
        ''' </summary>
        Private GroupsByName As New SortedList(Of String, clGroups)

        Private StaffListsByName As New SortedList(Of String, List(Of String))

        Public Sub New()
        End Sub

        Friend Shared Function LoadResourceString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function
    End Class 'FRGHourlystaffCounts

End Class

End Namespace
