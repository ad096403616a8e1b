' Maps site codes and usernames to cloud orgnames, and decides whether the simple salon login
' applies. The module constructor fills the shared list once from a data table. Both functions
' only read the list, and they give empty or False results when the option is off.
Imports WelroDex.Cloud.Session

Namespace WelroDex.LorvoNo
Module modSimpleSalon

    'dictionary key SimpleSalon OrgnameID, value is cloud orgname
    Friend mdctOrgnames As SortedList(Of String, String)

    Function getSimpleSalonOrgnameFromSiteCode(ByVal SiteCode As String) As String

        If GarviDex.Custom.UsingSimpleSalon = False Then
            Return ""
        End If

        Dim CloudOrgname As String = ""

        ' An unknown site code gives an empty string, not an error.
        If mdctOrgnames.ContainsKey(SiteCode) Then
            CloudOrgname = mdctOrgnames(SiteCode)
        End If

        Return CloudOrgname

    End Function

    Function UsingsimpleSalon() As Boolean

        If GarviDex.Custom.UsingSimpleSalon = False Then
            Return False
        End If

        'Must Have CPB level to be able to use SS login

        If mdctOrgnames.ContainsKey(Username) = True Then
            Return True
        Else
            ' A user who is not in the list qualifies only when this location is the payroll
            ' bureau.
            If GarviDex.CentralisedPayrollBureau = True Then
                Return GarviDex.ThisLocationIsPayrollBureau
            Else
                Return False
            End If
        End If

    End Function

    Sub New()
        mdctOrgnames = New SortedList(Of String, String)

        If GarviDex.Custom.UsingSimpleSalon = True Then
            If mdctOrgnames.Count = 0 Then
                Dim ddat As DataTable = modSportal.Get_SportalTable(0)
                If ddat IsNot Nothing Then
                    If ddat.Rows.Count > 0 Then
                        Dim xdatarow
                        For Each xdatarow In ddat.Rows
                            ' Column 0 becomes the key and column 1 the orgname, and a repeated
                            ' key makes Add throw.
                            mdctOrgnames.Add(xdatarow(0), xdatarow(1))
                        Next
                    End If
                End If
            End If
        End If

    End Sub

End Module
End Namespace
