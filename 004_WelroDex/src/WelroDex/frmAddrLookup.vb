' Lets the user get GPS coordinates and a location text for an address, which the caller reads
' from the public fields mGPSx, mGPSy and mLocationAddress once the dialog returns OK. The values
' come from one of three places: geocoding the typed address fields, parsing the page the embedded
' browser shows when its title changes, or a manual-entry dialog. Each of these overwrites the
' same three fields, so the last one to run wins. Done returns OK only when all three fields are
' non-empty.
Namespace WelroDex
Public Class frmAddrLookup

    ''' <summary>
    ''' Holds the longitude as text and mGPSy the latitude; both are kept as strings and only parsed
    ''' to Single for display formatting.
    ''' </summary>
    Public mGPSx As String = ""
    Public mGPSy As String = ""
    Public mLocationAddress As String = ""

    ''' <summary>
    ''' Map URL template; ProcessSearchClicked swaps two placeholder texts in it for the geocoded
    ''' longitude and latitude.
    ''' </summary>
    Public GoogleURL As String = StringTable.StringTable.GetMessageText(214740)


    ''' <summary>
    ''' Opens the browser on the start page at construction, before Load sets script-error
    ''' suppression.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GoogleLookup()

    End Sub

    ''' <summary>
    ''' With a non-empty address the search runs straight away, so the geocode result is ready
    ''' before the form is shown; an empty address falls back to the start page.
    ''' </summary>
    Public Sub New(ByVal Address As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Address <> "" Then
            txtAddress.Text = Address
            ProcessSearchClicked()
        Else
            GoogleLookup()
        End If


    End Sub

    ''' <summary>
    ''' Skipped in the designer, where the browser control must not be configured.
    ''' </summary>
    Private Sub frmAddrLookup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        wb.ScriptErrorsSuppressed = True
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Start page is a fixed prefix followed by the full name of the first entry in Sites, so at
    ''' least one site must exist.
    ''' </summary>
    Protected Sub GoogleLookup()
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Dim x As String = StringTable.StringTable.GetMessageText(214860) + _comodFiles.GarviDex.Sites(0).FullSiteName
        wb.Navigate(x)
    End Sub
    ''' <summary>
    ''' Runs after every completed navigation, including the map page opened by a search.
    ''' </summary>
    Public Sub PageReady(ByVal sender As Object, ByVal e As EventArgs) Handles wb.DocumentCompleted

        ' Display the URL of the page that just loaded
        txturl.Text = wb.Url.AbsoluteUri.ToString
    End Sub
    ''' <summary>
    ''' Any missing value, such as manual entry with no comma in its coordinates, closes with Cancel
    ''' instead.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        If mGPSx <> "" AndAlso mGPSy <> "" AndAlso mLocationAddress <> "" Then
            Me.DialogResult = DialogResult.OK
            Exit Sub
        End If
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub btnFindGPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindGPS.Click
        ProcessSearchClicked()
    End Sub
    Private Sub frmAddrLookup_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.WindowState = FormWindowState.Maximized
        ' Caps the form at the working area of its current screen, 20 pixels shorter than that
        ' area.
        Me.MaximumSize = New Size(Screen.FromControl(Me).WorkingArea.Width, Screen.FromControl(Me).WorkingArea.Height - 20)
    End Sub
    ''' <summary>
    ''' Enter in any of the four boxes starts a search, although the state box is not part of the
    ''' query.
    ''' </summary>
    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtState.KeyPress, txtPostcode.KeyPress, txtAddress.KeyPress, txtCountry.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr
                ProcessSearchClicked()
        End Select
    End Sub

    ''' <summary>
    ''' The query joins address, postcode and country with a separator text. The geocoder gets only
    ''' this single string, with the other arguments empty. Any exception shows a message but keeps
    ''' any fields already set before the failure.
    ''' </summary>
    Protected Sub ProcessSearchClicked()

        Dim header As String
        Dim URLstr As String

        Try

            If txtAddress.Text <> "" Then
                header = txtAddress.Text + StringTable.StringTable.GetMessageText(4832) + txtPostcode.Text + StringTable.StringTable.GetMessageText(4832) + txtCountry.Text
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(214926), MsgBoxStyle.OkOnly, Nothing)
                txtAddress.Focus()
                Exit Sub
            End If


            Dim TheAddress As GeoAddressLookup.GeocodeService.GeocodeResult
            ' Replaces each occurrence of one message text with the separator, then trims the
            ' ends.
            header = header.Replace(StringTable.StringTable.GetMessageText(25286), StringTable.StringTable.GetMessageText(4832))
            header = header.Trim()

            TheAddress =
                GeoAddressLookup.GeocodeService.MatchAddress(header, "", "", "", "")

            ' A Nothing result leaves the earlier coordinates and address untouched.
            If TheAddress Is Nothing Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(215044) + header + StringTable.StringTable.GetMessageText(215094), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            mGPSx = TheAddress.GetLongitude()
            lblGPSx.Text = "GPS Coord X: " & mGPSx

            mGPSy = TheAddress.GetLatitude()
            lblGPSy.Text = "GPS Coord Y: " & mGPSy

            ' The template is filled from the result's Longitude and Latitude members, not from
            ' the strings returned by GetLongitude and GetLatitude.
            URLstr = GoogleURL.Replace(StringTable.StringTable.GetMessageText(215018), TheAddress.Longitude).Replace(StringTable.StringTable.GetMessageText(215030), TheAddress.Latitude)

            wb.WebBrowserShortcutsEnabled = True
            wb.Navigate(New Uri(URLstr))
            wb.Visible = True

            ' The String to Single conversion uses the invariant culture; an empty value
            ' stays 0.
            Dim GPSx As Single = 0
            ' Invariant culture keeps a dot decimal separator, so "51.5" parses as 51.5 whatever
            ' the user's locale.
            If mGPSx <> "" Then
                GPSx = Single.Parse(mGPSx, System.Globalization.CultureInfo.InvariantCulture)
            End If
            Dim GPSy As Single = 0
            If mGPSy <> "" Then
                GPSy = Single.Parse(mGPSy, System.Globalization.CultureInfo.InvariantCulture)
            End If
            txtradd.Text = CompilerShims.RosterHelpers.FormatValuePair(GPSx, GPSy)
            ' The location text becomes the formatted coordinate pair, not the typed address.
            mLocationAddress = txtradd.Text

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Error: Failed to find location." & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Reads an address from the current URL and coordinates from the page text. It acts only when
    ''' the URL contains two marker texts and the page body contains two delimiter texts.
    ''' </summary>
    Private Sub wb_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles wb.DocumentTitleChanged
        Dim currentUrl As String
        Dim urlPrefix As String
        Dim addressText As String
        Dim pageText As String
        Dim coordsText As String
        Dim coordPart As String
        Dim parts() As String
        Dim markerPos As Integer
        Dim sepPos As Integer
        Dim startPos As Integer
        Dim endPos As Integer

        currentUrl = wb.Url.AbsoluteUri.ToString
        If currentUrl.Contains(StringTable.StringTable.GetMessageText(215244)) Then
            If currentUrl.Contains(StringTable.StringTable.GetMessageText(215316)) Then
                txturl.Text = currentUrl
                markerPos = currentUrl.IndexOf(StringTable.StringTable.GetMessageText(215316))
                ' Keeps the prefix length, markerPos minus 3, from going negative.
                If markerPos < 3 Then Exit Sub
                urlPrefix = currentUrl.Substring(0, markerPos - 3)
                ' Needs the prefix to be longer than 34 characters with the marker at or after
                ' position 35; otherwise the page is ignored.
                sepPos = urlPrefix.IndexOf(StringTable.StringTable.GetMessageText(105506))
                If sepPos < 35 Then Exit Sub
                ' Takes sepPos - 35 characters from index 34, which drops the character just
                ' before the separator; with sepPos 50 it covers positions 34 to 48.
                addressText = urlPrefix.Substring(34, sepPos - 35)
                addressText = addressText.Replace(StringTable.StringTable.GetMessageText(89182), StringTable.StringTable.GetMessageText(4832))
                pageText = wb.Document.Body.InnerText.ToString
                ' Strips two texts from the page body so the delimiter search works on the cleaned
                ' text.
                pageText = pageText.Replace(StringTable.StringTable.GetMessageText(4824), "")
                pageText = pageText.Replace(StringTable.StringTable.GetMessageText(215334), "")
                If pageText.Contains(StringTable.StringTable.GetMessageText(188550)) Then
                    If pageText.Contains(StringTable.StringTable.GetMessageText(215380)) Then
                        ' Coordinates lie between a point 7 characters past the start of the first
                        ' delimiter and the start of the second one.
                        startPos = pageText.IndexOf(StringTable.StringTable.GetMessageText(188550)) + 7
                        endPos = pageText.IndexOf(StringTable.StringTable.GetMessageText(215380))
                        ' Stops when the second delimiter comes before the start point, which
                        ' would give a negative length.
                        If endPos < startPos Then Exit Sub
                        coordsText = pageText.Substring(startPos, endPos - startPos)
                        ' Cleared first, so a page without parseable coordinates leaves both
                        ' fields empty and Done then returns Cancel.
                        mGPSx = ""
                        mGPSy = ""
                        If addressText.Length >= 4 Then
                            ' Anchors on the last four characters of the address inside the
                            ' coordinate text and takes everything after their first occurrence.
                            If coordsText.Contains(addressText.Substring(addressText.Length - 4, 4)) Then
                                coordPart = coordsText.Substring(coordsText.IndexOf(addressText.Substring(addressText.Length - 4, 4)) + 4, coordsText.Length - coordsText.IndexOf(addressText.Substring(addressText.Length - 4, 4)) - 4)
                                If coordPart.Contains(",") Then
                                    coordPart = coordPart.Replace(StringTable.StringTable.GetMessageText(105506), "")
                                    ' The comma check above guarantees at least two parts; any
                                    ' further parts are ignored.
                                    parts = coordPart.Split(","c)
                                    mGPSx = parts(0)
                                    mGPSy = parts(1)
                                End If
                            End If
                        End If
                        ' Runs even when no coordinates were parsed, in which case the labels show
                        ' empty values.
                        lblGPSx.Text = "GPS Coord X: " & mGPSx
                        lblGPSy.Text = "GPS Coord Y: " & mGPSy
                        txtradd.Text = addressText
                        mLocationAddress = txtradd.Text
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens one of two manual-entry dialogs depending on whether a capture is in progress. Both
    ''' branches handle the result the same way.
    ''' </summary>
    Private Sub btnManualInput_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnManualInput.Click

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim m As New frmNewLookManualAddressInput
            If m.ShowDialog(Me) = DialogResult.OK Then
                txtradd.Text = m.mAddress
                mLocationAddress = txtradd.Text

                ' coordinates
                If m.mCoordinates.Contains(",") = True Then
                    Dim xy() As String = m.mCoordinates.Split(","c)
                    mGPSx = xy(0)
                    mGPSy = xy(1)

                    lblGPSx.Text = "GPS Coord X: " & mGPSx
                    lblGPSy.Text = "GPS Coord Y: " & mGPSy

                End If

            End If
        Else
            Dim m As New frmManualAddressInput
            If m.ShowDialog(Me) = DialogResult.OK Then
                txtradd.Text = m.mAddress
                mLocationAddress = txtradd.Text

                ' coordinates
                If m.mCoordinates.Contains(",") = True Then
                    Dim xy() As String = m.mCoordinates.Split(","c)
                    mGPSx = xy(0)
                    mGPSy = xy(1)

                    lblGPSx.Text = "GPS Coord X: " & mGPSx
                    lblGPSy.Text = "GPS Coord Y: " & mGPSy
                End If
            End If
        End If
    End Sub

End Class
End Namespace
