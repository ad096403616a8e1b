' Assembles a summary page for the request selected in grdRequests and shows it in wbAnalyse. The
' page joins the requester's full name, that row's visible headings and cells, each row of
' grdEmails and grdbookings, and the text shown in wbXml. DoAnalyse looks the requester up in
' _staff, so it finds a name only after LoadStaffList has filled that list from the site staff
' list. Another handler copies wbXml's text to the clipboard.
Imports WelroDex.Cloud.modCode
Imports WelroDex.Cloud.Session
Imports C1.Framework
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Namespace WelroDex
Partial Public Class frmLeaveRequestEnquiry
    Inherits System.Windows.Forms.Form

    Sub DoAnalyse()
        Dim sHTML As String = ""
        Dim rHeader As Row = grdRequests.Rows(0)
        ' Stops when the current row is a fixed heading row or past the last row. For example, Row
        ' 0 with one fixed row exits here.
        If grdRequests.Row < grdRequests.Rows.Fixed OrElse grdRequests.Row >= grdRequests.Rows.Count Then Exit Sub
        Dim rSelected As Row = grdRequests.Rows(grdRequests.Row)
        Dim sName As String = ""
        Dim sStaffKey As String = CStr(rSelected(""))
        Dim iStaff As Integer = _staff.IndexOf(sStaffKey, True)
        ' A staff key that is not in _staff ends the analysis, and nothing is shown.
        If iStaff < 0 Then Exit Sub
        sName = _staff(iStaff).FullName(False, False, False, False)
        sHTML = "" & sName & ""

        For i = 0 To grdRequests.Cols.Count - 1
            If grdRequests.Cols(i).Visible Then
                sHTML &= "" & rHeader(i) & ""
            End If
        Next
        sHTML &= ""

        ' This uses the same visibility test as the heading loop, so each value lines up with its
        ' heading.
        For i = 0 To grdRequests.Cols.Count - 1
            If grdRequests.Cols(i).Visible Then
                ' DBNull cells become empty text so they can be joined like any other value.
                Dim sValue As String = If(IsDBNull(rSelected(i)), "", rSelected(i))
                sHTML &= "" & Replace(sValue, "", "") & ""
            End If
        Next
        sHTML &= ""
        sHTML &= ""

        For iRow = 0 To grdEmails.Rows.Count - 1
            For iCol = 0 To grdEmails.Cols.Count - 1
                If grdEmails.Cols(iCol).Visible Then
                    ' Row 0 of each grid is handled apart from the data rows beneath it.
                    If iRow = 0 Then
                        sHTML &= "" & grdEmails.Rows(iRow)(iCol) & ""
                    Else
                        sHTML &= "" & grdEmails.Rows(iRow)(iCol) & ""
                    End If
                End If
            Next
            sHTML &= ""
        Next
        sHTML &= ""
        sHTML &= ""

        For iRow = 0 To grdbookings.Rows.Count - 1
            For iCol = 0 To grdbookings.Cols.Count - 1
                If grdbookings.Cols(iCol).Visible Then
                    If iRow = 0 Then
                        sHTML &= "" & grdbookings.Rows(iRow)(iCol) & ""
                    Else
                        sHTML &= "" & grdbookings.Rows(iRow)(iCol) & ""
                    End If
                End If
            Next
            sHTML &= ""
        Next
        sHTML &= ""
        sHTML &= ""
        sHTML &= ""
        sHTML &= Replace(wbXml.DocumentText, "", "")
        sHTML = "" & sHTML & ""

        ' The browser is reset to a blank page before the new text is assigned.
        wbAnalyse.Navigate("about:blank")
        wbAnalyse.DocumentText = sHTML
    End Sub

    Private Sub LoadStaffList(sender As Object, e As EventArgs)
        Dim p = New clsSiteFiles(Username, _comodFiles.GarviDex, _comodFiles.Access, Me)
        ' Replaces _staff wholesale with the converted site list.
        _staff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(p.Site_Stafflist())
    End Sub

    Private Sub CopyTextToClipboard(sender As Object, e As EventArgs)
        ' Empty text is skipped because Clipboard.SetText rejects an empty string.
        If String.IsNullOrEmpty(wbXml.DocumentText) Then Exit Sub
        Windows.Forms.Clipboard.SetText(wbXml.DocumentText)
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
End Class
End Namespace
