' Form code for a jobs-by-role view. Loading fills the site list, builds the grid and skins the
' form to the screen. A date change rebuilds the grid and refreshes only for a valid range.
' SiteInfo finds a site by name, and CopyGrid copies one grid into another through a temporary XML
' file.
Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    Dim IsLoaded As Boolean


    Private Sub HandleFormLoad(sender As Object, e As EventArgs)
        ' This switches off cross-thread checks for every control in the process, not only this
        ' form.
        Control.CheckForIllegalCrossThreadCalls = False
        Me.MaximizedBounds = Screen.GetWorkingArea(Me)
        LoadSiteList()
        SetupGrid()
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        IsLoaded = False

    End Sub

    Private Sub ValidateAndRefresh(sender As System.Object, e As System.EventArgs)
        SetupGrid()
        ' Equal start and end dates count as a valid range.
        If dtpStartDate.Value <= dtpEndDate.Value Then
            RefreshInfo()
        Else
            MsgBox("StartDate is After EndDate!")
        End If
    End Sub

    Public Function SiteInfo(ByVal Sitename As String) As clAccess.Site
        Dim SiteCount As Integer = -1
        Dim Found As Boolean = False

        ' SiteCount tracks the index, so the first matching name wins; no match or an empty list
        ' returns Nothing.
        For Each Site As clAccess.Site In _comodFiles.Access.Sites
            SiteCount = SiteCount + 1
            If Site.Name = Sitename Then
                Found = True
                Exit For
            End If
        Next
        If Found AndAlso SiteCount >= 0 Then
            Return _comodFiles.Access.Sites(SiteCount)
        End If
        Return Nothing

    End Function

    Public Sub CopyGrid(ByRef FromGrd As C1.Win.C1FlexGrid.C1FlexGrid,
                         ByRef toGrd As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim Util As New Utils
        Dim strSavefFile As String

        strSavefFile = System.Guid.NewGuid.ToString
        strSavefFile = Util.CreateHash(strSavefFile)
        ' A "/" would act as a path separator in the file name.
        strSavefFile = Replace(strSavefFile, "/", "_")

        strSavefFile = Util.DATATEMPFOLDER & strSavefFile & ".XML"


        FromGrd.WriteXml(strSavefFile)

        toGrd.ReadXml(strSavefFile)
        ' The file is deleted only after ReadXml succeeds; if either call throws, it stays in the
        ' temp folder.
        System.IO.File.Delete(strSavefFile)

    End Sub

End Class
End Namespace
