Imports System.Runtime.CompilerServices

Namespace WelroDex
''' <summary>
''' Site names with a special meaning in a staff member's site list: DEVELOPERONLY marks staff
''' kept for developers, who count as belonging to whichever site is signed in to.
''' </summary>
Public Enum enmSiteName_Dev
    DEVELOPERONLY
End Enum

Public Module enmSiteName_DevExtensions

    ''' <summary>The text the site name is stored as in a staff member's Sites: the member's name.</summary>
    <Extension()>
    Public Function Sanitise(ByVal SiteName As enmSiteName_Dev) As String
        Return [Enum].GetName(GetType(enmSiteName_Dev), SiteName)
    End Function

End Module
End Namespace
