' Orders SimpleSalon site records so that the master site sorts ahead of the others, which are
' then compared by uppercased name through shared string helpers.
Namespace WelroDex
    Partial Public Class frmSimpleSalonIntegration
        Inherits System.Windows.Forms.Form

        Partial Friend NotInheritable Class ComparisonCache

            Private Shared [Shared] As ComparisonCache

            ' Master site first, then the other sites by name, ignoring case.
            Friend Function CompareSites(a As SimpleSalonAPI.SimpleSalonSiteInfo, b As SimpleSalonAPI.SimpleSalonSiteInfo) As Integer
                If a.IsMasterSite <> b.IsMasterSite Then
                    ' Returning -1 puts a first: if a is the master and b is not, the result is
                    ' -1, and the reverse gives 1.
                    Return If(a.IsMasterSite, -1, 1)
                End If
                ' Both names must be non-null strings. ToUpper and CompareTo use the current
                ' culture, and a null name throws.
                Return CompareNames(ToUpperName(a.SiteName), ToUpperName(b.SiteName))
            End Function

            Friend Shared Function ToUpperName(a As Object) As Object
                Return DirectCast(a, String).ToUpper()
            End Function

            Friend Shared Function CompareNames(a As Object, b As Object) As Integer
                Return DirectCast(a, String).CompareTo(DirectCast(b, String))
            End Function

        End Class

    End Class
End Namespace
