' Shows a dialog of region buttons for downloading public holiday definitions. A button click
' loads a stored JSON blob named after the button's Tag, deserialises it into retPH, and then asks
' the user to confirm. The caller reads retPH and retCancelled after the form closes. retCancelled
' starts as True and becomes False only when the user confirms with OK.
Namespace WelroDex
Public Class frmPubHolsDownload

    Public retPH As clPubHols
    Public retCancelled As Boolean = True

    Protected Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(Area As String)
        MyBase.New()
        InitializeComponent()
        Initialise(Area)
    End Sub
    ''' <summary>
    ''' Sets the window title, adding the area name only when one is given.
    ''' </summary>
    Protected Sub Initialise(Area As String)
        If Area <> "" Then
            Me.Text = "Download Public Holidays - " & Area
            Exit Sub
        End If
        Me.Text = "Download Public Holidays"
        Exit Sub
    End Sub
    ''' <summary>
    ''' Despite its name, this handles the Cancel button and closes the form with retCancelled still
    ''' True.
    ''' </summary>
    Private Sub onOK(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnACT.Click, btnNSW.Click, btnNTAlice.Click, btnNTTennant.Click, btnNZ.Click, btnQLDExclShow.Click, btnQLDInclShow.Click, btnSA.Click, btnTasExclRegatta.Click, btnTasInclRegatta.Click, btnVic.Click, btnWAPHWeekday.Click, btnWAPHWeekend.Click
        Dim sData As String = ""
        ' The blob name comes from the clicked button's Tag, so a Tag of "X" would request
        ' "PublicHolidayData_X".
        Dim sPHName As String = "PublicHolidayData_" & sender.Tag
        Dim Msg As String
        modSportal.GetSetBlobData(clsSportalAPI_Base.eBlobactions.GetData, sPHName, sData)
        ' retPH is replaced here, before the user confirms, so it holds the new data even if the
        ' dialog is later declined.
        retPH = ObsaTo.Core.JSONDeserialise(Of clPubHols)(sData)
        Msg = "Public Holiday definitions downloaded." & vbCrLf
        Msg &= "If you would like to edit the downloaded " & vbCrLf
        Msg &= "definitions, use Master-Files, Public Holidays." & vbCrLf
        Msg &= "Also - Forgive me for not updating this, I'm sure" & vbCrLf
        Msg &= "you can find updated Public Holiday Lists from either," & vbCrLf
        ' While a capture is in progress, the message ends without the example web addresses.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Msg &= "the Fair Work Commission or FWC Ombudsman (awards.fwc.gov.au/gol/gol.do) or" & vbCrLf
            Msg &= "the relevant State Department of Premier and Cabinet"
        Else
            Msg &= "the Fair Work Commission or FWC Ombudsman (awards.fwc.gov.au/gol/gol.do) or" & vbCrLf & "the relevant State Department of Premier and Cabinet" & vbCrLf
            Msg &= "(eg: http://publicholidays.vic.gov.au/lists)" & vbCrLf & "(eg: www.parliament.nsw.gov.au/publicholidays)" & vbCrLf & "(eg: http://www.cirtnt.gov.au/contact-us)" & vbCrLf & "(eg: http://www.qld.gov.au/community/licensing-permits-event/public-holidays/)"
        End If

        ' DefaultButton2 makes Cancel the default. Any result other than OK leaves the form open
        ' and retCancelled True.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, Msg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then
            Exit Sub
        End If
        retCancelled = False
        Me.Close()
    End Sub

    Private Sub onLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Skinning is skipped inside the designer so design-time rendering is unaffected.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Dim frm As Form = Me
            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        End If
    End Sub

End Class
End Namespace
