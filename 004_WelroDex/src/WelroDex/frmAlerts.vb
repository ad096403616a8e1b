' Shows a list of staff alerts in a list view and can print that list. A caller passes the alerts
' to the public constructor, which stores them. The Load handler then builds one row per alert,
' drops the third column when no alert has a site, and sizes the columns. The Print handler reads
' back the list view itself, not the stored list, in on-screen column order. It builds print data
' whose row heights come from TextHeight, then opens a print dialog. The alert list must be set
' before the form loads.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmAlerts
    ''' <summary>
    ''' Set only through Initialise and read by Load, so it must not be Nothing when the form is
    ''' shown outside the designer.
    ''' </summary>
    Private lstAlerts As List(Of modAlert.clsAlertDetail)

    ''' <summary>
    ''' Parameterless constructor for the designer and subclasses; a subclass using it should call
    ''' Initialise before the form loads.
    ''' </summary>
    Protected Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal Alerts As List(Of modAlert.clsAlertDetail))
        InitializeComponent()
        Initialise(Alerts)
    End Sub

    ''' <summary>
    ''' Protected so that subclasses built through the parameterless constructor can supply the
    ''' list; it keeps the caller's list reference.
    ''' </summary>
    Protected Sub Initialise(ByVal Alerts As List(Of modAlert.clsAlertDetail))
        Me.lstAlerts = Alerts
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmAlerts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lviItem As ListViewItem
        Dim i As Integer
        Dim intCol As Integer
        Dim s As String
        Dim bType As modAlert.enmAlertType
        Dim strName As String
        Dim intMaxCol As Integer
        Dim bAddType As Boolean
        Dim fmMe As Form

        ' Skips data loading when hosted by the designer, where no alert list has been supplied.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        ' The site column is kept only if at least one alert has a non-empty Site. If every Site
        ' is "", column index 2 is removed and each row also skips its site sub-item, so the
        ' sub-items stay aligned with the remaining columns.
        bAddType = False
        For intCol = 0 To Me.lstAlerts.Count - 1
            If Me.lstAlerts(intCol).Site <> "" Then
                bAddType = True
                Exit For
            End If
        Next

        If Not bAddType Then
            Me.lvwAlerts.Columns.RemoveAt(2)
        End If

        For i = 0 To Me.lstAlerts.Count - 1
            strName = Me.lstAlerts(i).StaffName
            ' When the alert carries no name, the name is looked up from the alert's staff code
            ' through the staff API.
            If strName = "" Then
                strName = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.StaffName(WelroDex.Cloud.Session.modSession.Username, _comodFiles.StaffAPI, True, _comodFiles.LocOpts.ShowSurnameLast, Me.lstAlerts(i).StaffCode, False, False, True, False, "", False, False)
            End If

            lviItem = Me.lvwAlerts.Items.Add(strName)
            bType = Me.lstAlerts(i).Type
            ' The type cell text has three cases: value 0, QUALIFICATION, and every other value,
            ' each mapped to a different message text.
            If bType = 0 Then
                lviItem.SubItems.Add(StringTable.StringTable.GetMessageText(676450))
            ElseIf bType = modAlert.enmAlertType.QUALIFICATION Then
                lviItem.SubItems.Add(StringTable.StringTable.GetMessageText(303272))
            Else
                lviItem.SubItems.Add(StringTable.StringTable.GetMessageText(619104))
            End If
            If bAddType Then
                lviItem.SubItems.Add(Me.lstAlerts(i).Site)
            End If
            lviItem.SubItems.Add(Me.lstAlerts(i).StaffAlert)
            ' Joins the roster dates with commas and no spaces, so three dates give "d1,d2,d3"; an
            ' alert with no dates gets an empty cell.
            s = ""
            For intMaxCol = 0 To Me.lstAlerts(i).RosterDates.Count - 1
                If s <> "" Then
                    s = s & ","
                End If
                s = s & Me.lstAlerts(i).RosterDates(intMaxCol)
            Next
            lviItem.SubItems.Add(s)
        Next

        ' During capture the columns are not auto-sized and the width is nudged by one pixel
        ' instead. Otherwise columns fit their content when there are rows, or fit their headers
        ' when the list is empty.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.lvwAlerts.Width = Me.lvwAlerts.Width + 1
        ElseIf Me.lvwAlerts.Items.Count <> 0 Then
            lvwAlerts.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Else
            lvwAlerts.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        End If

        fmMe = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(fmMe, True)

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim lstBreaks As List(Of Integer)
        Dim pData As clPrintData
        Dim sect As clPrintData.SectionDetail
        Dim heading As clPrintData.HeadingRowDetail
        Dim i As Integer
        Dim intMaxCol As Integer
        Dim r As clPrintData.RowDetail
        Dim iHeight As Integer
        Dim y As Integer
        Dim iCurrWidth As Integer
        Dim t As Integer

        ' Entry n of lstBreaks is the index of the column shown at display position n, so printing
        ' follows the order the user sees. For example, if column 3 was dragged to the front, the
        ' list starts with 3.
        lstBreaks = New List(Of Integer)

        'sort out what columns there are
        Do While lstBreaks.Count < Me.lvwAlerts.Columns.Count
            For t = 0 To Me.lvwAlerts.Columns.Count - 1
                If Me.lvwAlerts.Columns(t).DisplayIndex = lstBreaks.Count Then
                    lstBreaks.Add(t)
                End If
            Next
        Loop

        pData = New clPrintData

        sect = New clPrintData.SectionDetail("Alerts", 20, 28, 100, False)
        heading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        For i = 0 To Me.lvwAlerts.Columns.Count - 1
            ' A column titled "Site" is printed only when LoadAllSites is set. The data cells
            ' below use the same test, so headings and cells stay aligned.
            If _comodFiles.Access.LoadAllSites OrElse Me.lvwAlerts.Columns(lstBreaks(i)).Text <> "Site" Then
                heading.Cells.AddText(Me.lvwAlerts.Columns(lstBreaks(i)).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            End If
        Next

        sect.HeadingRows.Add(heading)

        ' Fixed wrapping width used when measuring every cell.
        iCurrWidth = 195

        'now loop through the records 
        For intMaxCol = 0 To Me.lvwAlerts.Items.Count - 1
            r = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            ' The first display column is always added and sets the starting height, with no
            ' padding.
            r.Cells.AddText(Me.lvwAlerts.Items(intMaxCol).SubItems(lstBreaks(0)).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            iHeight = TextHeight(Me.lvwAlerts.Items(intMaxCol).SubItems(lstBreaks(0)).Text, r.Cells(r.Cells.Count - 1).Body.Font, iCurrWidth)

            For y = 1 To Me.lvwAlerts.Columns.Count - 1
                If _comodFiles.Access.LoadAllSites OrElse Me.lvwAlerts.Columns(lstBreaks(y)).Text <> "Site" Then
                    r.Cells.AddText(Me.lvwAlerts.Items(intMaxCol).SubItems(lstBreaks(y)).Text, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                    ' A later cell replaces the row height only when it measures taller, and 10 is
                    ' then added. Heights 20, 35 and 30 give 45 (35 + 10), while 20 and 15 keep
                    ' 20.
                    iHeight = If(TextHeight(Me.lvwAlerts.Items(intMaxCol).SubItems(lstBreaks(y)).Text, r.Cells(r.Cells.Count - 1).Body.Font, iCurrWidth) > iHeight, TextHeight(Me.lvwAlerts.Items(intMaxCol).SubItems(lstBreaks(y)).Text, r.Cells(r.Cells.Count - 1).Body.Font, iCurrWidth) + 10, iHeight)
                End If
            Next
            r.Height = iHeight
            sect.Rows.Add(r)
        Next

        pData.Sections.Add(sect)

        ' Both branches pass the same arguments; capture mode shows the print options form instead
        ' of the roster print form.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim frmOptions As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, "Alerts", StringTable.StringTable.GetMessageText(676482), StringTable.StringTable.GetMessageText(676496) & Format(Now, StringTable.StringTable.GetMessageText(226916)), pData, True, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
            frmOptions.ShowDialog(Me)
        Else
            Dim frmPrint As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, "Alerts", StringTable.StringTable.GetMessageText(676482), StringTable.StringTable.GetMessageText(676496) & Format(Now, StringTable.StringTable.GetMessageText(226916)), pData, True, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
            frmPrint.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Measures the height of text wrapped to the given width on a scratch 500x500 bitmap, and CInt
    ''' rounds the result to whole units.
    ''' </summary>
    Private Function TextHeight(ByVal s As String, ByVal f As Font, ByVal width As Integer) As Integer
        Dim g As Graphics = Graphics.FromImage(New Bitmap(500, 500))
        Dim result As New SizeF
        result = g.MeasureString(s, f, width)
        Return CInt(result.Height)
    End Function
End Class
End Namespace
