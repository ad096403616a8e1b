' Keeps a serializable list of finalised roster records. Each record is either a start date with
' an empty TemplateName or a named template. Lookups scan the whole list.
Namespace WelroDex
<Serializable()> _
Public Class clFinalisedRosters
    Inherits List(Of clFinalisedRosters.Dates)

    <Serializable()> _
    Public Class Dates
        Public RosterStartDate As Date
        Public TemplateName As String

        Public Sub New()
            TemplateName = ""
        End Sub
    End Class

    Public Function ContainsDate(ByVal tDate As Date) As Boolean
        Dim x As Integer
        For x = 0 To Me.Count - 1
            ' Only untemplated entries count. The Date compare includes time, so midnight won't
            ' match the same day at 09:00.
            If Me(x).TemplateName <> "" OrElse Me(x).RosterStartDate <> tDate Then Continue For

            ContainsDate = True
            Exit Function
        Next x

        ContainsDate = False
    End Function

    Public Function ContainsTemplate(ByVal TemplateName As String) As Boolean
        Dim x As Integer
        For x = 0 To Me.Count - 1
            If Me(x).TemplateName <> TemplateName Then Continue For

            ContainsTemplate = True
            Exit Function
        Next x

        ContainsTemplate = False
    End Function

    Public Overloads Function Add() As clFinalisedRosters.Dates
        Dim b As New clFinalisedRosters.Dates

        ' The record is already in the list when it is returned, and it counts as a date entry
        ' until it is named.
        MyBase.Add(b)
        Return b
    End Function

End Class
End Namespace
