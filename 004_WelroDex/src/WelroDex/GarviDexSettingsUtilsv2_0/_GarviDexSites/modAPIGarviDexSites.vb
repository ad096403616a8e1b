' Lookup helpers over a list of Site records. Linear searches return the first index whose short
' or full site name matches exactly, or -1 when none does, and GetFullSiteName uses IndexOf to map
' a short name to its full name. Another helper gathers the distinct, non-empty pay group batches.
Imports ObsaTo.Core

Namespace WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites
Public Module modAPIGarviDexSites

    Public Function IndexOf(ByVal GarviDexSites As List(Of Site), ByVal SiteName As String) As Integer
        For i As Integer = 0 To GarviDexSites.Count - 1
            If GarviDexSites(i).SiteName = SiteName Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function IndexOfFullSiteName(ByVal GarviDexSites As List(Of Site), ByVal FullSiteName As String) As Integer
        For i As Integer = 0 To GarviDexSites.Count - 1
            If GarviDexSites(i).FullSiteName = FullSiteName Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function GetFullSiteName(ByVal GarviDexSites As List(Of Site), ByVal SiteName As String) As String
        Dim indexOfSite As Integer = IndexOf(GarviDexSites, SiteName)
        If indexOfSite = -1 Then
            ' An unknown name yields this literal text instead of Nothing, so callers always get a
            ' string to display.
            Return "Could not recognize"
        Else
            Return GarviDexSites(indexOfSite).FullSiteName
        End If
    End Function

    Public Function GetPayGroupBatchNames(ByVal GarviDexSites As List(Of Site)) As List(Of String)
        Dim payGroupBatches As New List(Of String)
        For i As Integer = 0 To GarviDexSites.Count - 1
            ' Empty batches are skipped and Contains keeps each value once in first-seen order, so
            ' A, empty, A, B gives A, B.
            If GarviDexSites(i).PayGroupBatch <> "" AndAlso Not payGroupBatches.Contains(GarviDexSites(i).PayGroupBatch) Then
                payGroupBatches.Add(GarviDexSites(i).PayGroupBatch)
            End If
        Next

        Return payGroupBatches
    End Function

End Module
End Namespace
