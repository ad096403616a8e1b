' Keeps two serializable lists of qualification records, each identified by an InternalCode
' string. AddIfNew returns the index of the record whose code matches. Otherwise it appends a
' record whose code comes from its name, made unique with leading underscores, and passes that
' code back through the ByRef argument. CheckAddCode works out the same code without adding
' anything. The lookup methods scan the list in order and return -1 or an empty string when
' nothing matches.
Imports System.Collections.Generic

Namespace WelroDex
<Serializable>
Public Class clQualification
    Inherits List(Of clQualification.clQualifications)

    Public CentralControl As Boolean
    Public Audit As New clAudit

    <Serializable>
    Public Class clQualifications

        Public InternalCode As String
        Public Name As String
        Public RequiresRenewal As Boolean
        Public ShowNotification As Boolean
        Public NotificationDays As Integer

    End Class

    ''' <summary>
    ''' An empty Code always creates a new entry. A non-empty Code that matches nothing is replaced
    ''' by the derived code, so callers should read Code back after the call.
    ''' </summary>
    Function AddIfNew(ByRef Code As String, Name As String) As Integer
        Dim NewCode As String
        Dim i As Integer
        Dim qn As clQualifications

        If Code <> "" Then
            For i = 0 To Count - 1
                If Me(i).InternalCode = Code Then
                    Return i
                End If
            Next
        End If
        NewCode = Name
        ' Setting i to -1 makes Next restart the scan at 0, so each added underscore is checked
        ' again against every code. For example, the name "Forklift" with "Forklift" and
        ' "_Forklift" already present gives "__Forklift".
        For i = 0 To Count - 1
            If Me(i).InternalCode = NewCode Then
                NewCode = "_" & NewCode
                i = -1
            End If
        Next
        qn = New clQualifications()
        qn.InternalCode = NewCode
        qn.Name = Name
        Code = NewCode
        Add(qn)
        AddIfNew = Count - 1
    End Function

    ''' <summary>
    ''' Uses the same lookup and code derivation as AddIfNew but leaves the list unchanged, so two
    ''' calls made before any Add can return the same code.
    ''' </summary>
    Function CheckAddCode(Code As String, Name As String) As String
        Dim NewCode As String

        If Code <> "" Then
            For i As Integer = 0 To Count - 1
                If Me(i).InternalCode = Code Then
                    Return Me(i).InternalCode
                End If
            Next
        End If
        NewCode = Name
        For i As Integer = 0 To Count - 1
            If Me(i).InternalCode = NewCode Then
                NewCode = "_" & NewCode
                i = -1
            End If
        Next
        Return NewCode
    End Function

    Function IndexOf(Code As String) As Integer
        Dim r As Integer

        If Code = "" Then
            IndexOf = -1
            Exit Function
        End If
        For i As Integer = 0 To Count - 1
            ' The While body returns at once, so it acts as a single If test.
            While Me(i).InternalCode = Code
                r = i
                Return r
            End While
        Next
        r = -1
        Return r
    End Function

    Function QualificationNameFromCode(Code As String) As String
        ' Returns "" when no code matches; if codes repeat, the first match wins.
        For i As Integer = 0 To Count - 1
            If Me(i).InternalCode = Code Then
                Return Me(i).Name
            End If
        Next
        Return ""
    End Function

End Class

<Serializable>
Public Class clQualifications
    Inherits List(Of clQualifications.clQualification)

    Public Audit As New clAudit

    <Serializable>
    Public Class clQualification

        Public InternalCode As String
        Public Name As String
        Public PayLevel As String
        Public Entries As List(Of clQualificationEntry)

        <Serializable>
        Public Class clQualificationEntry
            Public SetTo As String
            Public MonthToChange As Integer

        End Class
    End Class

    Function AddIfNew(ByRef Code As String, Name As String, PayLevel As String) As Integer
        Dim c As String
        Dim i As Integer
        Dim q As clQualification

        If Code <> "" Then
            For i = 0 To Count - 1
                If Me(i).InternalCode = Code Then
                    AddIfNew = i
                    Exit Function
                End If
            Next
        End If
        c = Name
        For i = 0 To Count - 1
            If Me(i).InternalCode = c Then
                c = "_" & c
                i = -1
            End If
        Next
        q = New clQualification()
        q.InternalCode = c
        q.PayLevel = PayLevel
        q.Name = Name
        ' Entries is only created here; records added directly through Add keep Entries as Nothing
        ' until something sets it.
        q.Entries = New List(Of clQualification.clQualificationEntry)
        Code = c
        Add(q)
        AddIfNew = Count - 1
    End Function

    ''' <summary>
    ''' Returns -1 for an empty or unmatched code, otherwise the index of the first match.
    ''' </summary>
    Function IndexOf(Code As String) As Integer
        If Code = "" Then
            IndexOf = -1
            Exit Function
        End If
        For i As Integer = 0 To Count - 1
            If Me(i).InternalCode = Code Then
                Return i
            End If
        Next
        Return -1
    End Function

    Function GetQualificationNameFromCode(Code As String) As String
        For i As Integer = 0 To Count - 1
            If Me(i).InternalCode = Code Then
                Return Me(i).Name
            End If
        Next
        Return ""
    End Function


End Class
End Namespace
