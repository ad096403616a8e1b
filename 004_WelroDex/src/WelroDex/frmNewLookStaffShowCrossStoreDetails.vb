'---------------------------------------------------------------------------------------------------------
'Class :    frmNewLookStaffShowCrossStoreDetails
'This class is used to display the staff cross site information in a grid
'---------------------------------------------------------------------------------------------------------

Option Explicit On
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
''' <summary>
''' The form fills a grid with active payroll staff, one row each, showing the staff member's name
''' and then the full name of every site they are attached to. The Load handler passes over oStaff
''' twice with the same filter. The first pass finds the longest site list so that enough site
''' columns exist, and the second pass builds and adds the rows. GetFullSiteName converts each
''' stored site code into the text shown in a cell. Load reads oStaff and strSiteName, so both must
''' be set before the form loads.
''' </summary>
Public Class frmNewLookStaffShowCrossStoreDetails
    Dim oStaff As clStaff
    Dim strSiteName As String

#Region "Show Grid"

    Private Sub frmNewLookStaffShowCrossStoreDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iSiteIndex As Integer
        Dim iMaxSites As Integer
        Dim iStaffIndex As Integer
        Dim iColIdx As Integer
        Dim strCrossSiteName As String

        ' Starting at one means at least one site column is always created, even when no staff
        ' pass the filter.
        iMaxSites = 1
        'Find the maximum number of cross store sitings
        For iStaffIndex = 0 To oStaff.Count - 1
            If oStaff(iStaffIndex).IsNonPayrollEntry = False Then
                ' A staff member is included when no site filter is set, when they belong to
                ' strSiteName or the "???" placeholder, or when this location is not a payroll
                ' bureau; the filter at 46 must stay identical so rows never outgrow the columns.
                If strSiteName = "" OrElse oStaff(iStaffIndex).Sites.Contains(strSiteName) OrElse oStaff(iStaffIndex).Sites.Contains("???") OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    If oStaff(iStaffIndex).IsTerminated = False Then
                        If oStaff(iStaffIndex).Sites.Count > iMaxSites Then
                            iMaxSites = oStaff(iStaffIndex).Sites.Count
                        End If
                    End If
                End If
            End If
        Next
        'Add a column - Store and all cross store sitings.
        grdMain.usrColumns.Add(200, "Serial", uctGrid.enumType.TEXT, True, Nothing, Nothing)
        'Add the rest of the columns (one for each cross store siting)
        For iColIdx = 0 To iMaxSites - 1
            ' Headers run "#1", "#2", and so on; an iMaxSites of 3 gives three site columns.
            grdMain.usrColumns.Add(100, "#" & CStr(iColIdx + 1), uctGrid.enumType.TEXT, True, Nothing, Nothing)
        Next

        For iStaffIndex = 0 To oStaff.Count - 1
            If oStaff(iStaffIndex).IsNonPayrollEntry = False Then
                If strSiteName = "" OrElse oStaff(iStaffIndex).Sites.Contains(strSiteName) OrElse oStaff(iStaffIndex).Sites.Contains("???") OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    If oStaff(iStaffIndex).IsTerminated = False Then
                        Dim strItem(0) As Object
                        strItem(0) = oStaff(iStaffIndex).FullName(True, False, True, False)

                        For iSiteIndex = 0 To oStaff(iStaffIndex).Sites.Count - 1
                            If oStaff(iStaffIndex).Sites(iSiteIndex) <> "???" Then
                                strCrossSiteName = oStaff(iStaffIndex).Sites(iSiteIndex)
                            Else
                                ' A "???" entry is shown as the site being viewed.
                                strCrossSiteName = strSiteName
                            End If
                            ' The array grows by one for each site, so two sites give three items:
                            ' the name and then two site names.
                            ReDim Preserve strItem(strItem.Length)
                            strItem(strItem.Length - 1) = GetFullSiteName(strCrossSiteName)
                        Next
                        grdMain.usrRows.Add(oStaff(iStaffIndex), strItem)
                    End If
                End If
            End If
        Next

    End Sub
    Public Function GetFullSiteName(ByVal FromSiteName As String) As String
        Dim iNdx As Integer
        iNdx = _comodFiles.GarviDex.Sites.IndexOf(FromSiteName)
        If iNdx <> -1 Then
            Return _comodFiles.GarviDex.Sites(iNdx).FullSiteName
        ElseIf FromSiteName = Username Then
            Return _comodFiles.GarviDex.Sites(0).FullSiteName
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Close the form"

    Private Sub nbtClose_Click(sender As System.Object, e As System.EventArgs) Handles nbtClose.Click

        Me.Close()

    End Sub
#End Region

End Class
End Namespace
