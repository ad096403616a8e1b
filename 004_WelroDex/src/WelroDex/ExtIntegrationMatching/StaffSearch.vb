' Indexes staff entries by site code and then by a name key, and finds them again by site, company
' and name. Add stores each entry under two keys from BuildSeparatedString, with its last argument
' False and then True. FindOperators tries the False key first, and the True key only if allowed
' and nothing matched. Both methods share mList, so entries must be added before searching.
Imports WelroDex.ExtIntegrationMatching
Imports BridaToSync

Namespace WelroDex.ExtIntegrationMatching
Public Class StaffSearch


    Public Class cgsearch
        Public CompanyIDOrSiteCode As String
        Public Code As String


        Public Sub New()
            CompanyIDOrSiteCode = ""
        End Sub


    End Class


    ''' <summary>
    ''' Outer key is the site code and inner key a name key; Add creates missing levels as needed.
    ''' </summary>
    Private mList As New SortedList(Of String, SortedList(Of String, List(Of cgsearch)))


    Public Sub Add(Sitecode As String, CompanyId As String, FirstName As String, LastName As String, StaffCodeOrOperatorId As String)
        Const maxNameLookup As Integer = 1
        Dim ctr As Integer
        Dim nameLookup As String
        Dim cg As cgsearch
        Dim blnAddNew As Boolean
        ' Runs twice (ctr 0 and 1), so each entry is stored under both key forms; if both forms
        ' give the same string, the dupe check keeps one copy.
        For ctr = 0 To maxNameLookup

            nameLookup = BridaToSync.RosterSync2.BuildSeparatedString(FirstName, LastName, ctr = 1)

            If mList.ContainsKey(Sitecode) = False Then
                mList.Add(Sitecode, New SortedList(Of String, List(Of cgsearch)))

            End If
            If mList(Sitecode).ContainsKey(nameLookup) = False Then

                mList(Sitecode).Add(nameLookup, New List(Of cgsearch))
            End If

            cg = New cgsearch
            cg.CompanyIDOrSiteCode = CompanyId
            cg.Code = StaffCodeOrOperatorId

            'check for dupes
            blnAddNew = True
            ' An entry is a duplicate only when both Code and CompanyIDOrSiteCode match; the same
            ' code under another company is kept.
            If mList(Sitecode)(nameLookup).Count > 0 Then
                For n = 0 To mList(Sitecode)(nameLookup).Count - 1
                    With mList(Sitecode)(nameLookup)(n)
                        If .Code = cg.Code AndAlso .CompanyIDOrSiteCode = cg.CompanyIDOrSiteCode Then
                            blnAddNew = False
                            Exit For
                        End If
                    End With
                Next
            End If

            If blnAddNew Then
                mList(Sitecode)(nameLookup).Add(cg)
            End If
        Next
    End Sub


    Public Function FindOperators(SiteCode As String, CompanyId As String, Firstname As String, Lastname As String, TryPartialMatchOnFailure As Boolean) As List(Of ExtIntegrationMatching.StaffSearch.cgsearch)
        Dim ret As New List(Of ExtIntegrationMatching.StaffSearch.cgsearch)
        Dim name As String = BridaToSync.RosterSync2.BuildSeparatedString(Firstname, Lastname, False)
        Dim secondAttempt As Boolean = False

ReDo:

        If mList.ContainsKey(SiteCode) AndAlso mList(SiteCode).ContainsKey(name) Then

            For n = 0 To mList(SiteCode)(name).Count - 1
                ' A name found under a different company does not count as a match.
                If mList(SiteCode)(name)(n).CompanyIDOrSiteCode = CompanyId Then
                    ret.Add(mList(SiteCode)(name)(n))

                End If
            Next

        End If

        ' secondAttempt limits the retry to one pass, so the GoTo cannot loop.
        If ret.Count = 0 AndAlso secondAttempt = False AndAlso TryPartialMatchOnFailure Then
            name = BridaToSync.RosterSync2.BuildSeparatedString(Firstname, Lastname, True)
            secondAttempt = True
            GoTo ReDo
        End If

        ' When nothing matches, an empty list is returned, not Nothing.
        Return ret
    End Function

    Public Sub Clear()
        mList.Clear()
    End Sub


End Class
End Namespace
