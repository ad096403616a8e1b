' Turns coordinate pairs into address text and address parts into coordinates by calling remote
' web services, and keeps coordinate-to-address answers in the shared
' CompilerShims.RosterHelpers.Values store. The module functions build a key from the latitude
' text, a table separator and the longitude text, and return a stored entry when there is one.
' Otherwise LookupAddress posts up to three request bodies in turn, then falls back to
' ParseResponse, which downloads a reply and cuts the address out of it. GeocodeMatcher keeps a
' mutable Level that narrows its provider list to GeocodeClient, AddressGeocoder, or both tried in
' that order. Errors raised inside the Try blocks of the provider calls are caught and turned into
' empty, default or coordinate-text results.
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Text

Namespace GeoAddressLookup
    Partial Module GeocodeService

        ''' <summary>
        ''' Returns the address for a coordinate pair from the cache, or by posting three
        ''' alternative request bodies to one URL, one at a time. A success stores the formatted
        ''' reply under the key and ends the loop. An error whose message contains either of two
        ''' table texts moves on to the next body, and after the third such error the work passes to
        ''' ParseResponse. Any other error returns the key followed by a table suffix, and that text
        ''' is not cached.
        ''' </summary>
        Public Function LookupAddress(ByVal latitude As String, ByVal longitude As String) As String
            Dim result As String
            Dim utils As New WelroDex.Utils()
            ' apiUrl is read once and every attempt posts to it; only the body changes between
            ' attempts.
            Dim apiUrl As String = StringTable.StringTable.GetMessageText(248550)
            Dim requests As New List(Of String)()
            Dim responseText As String = ""
            ' The key joins the two texts exactly as passed, so "-27.5" and "-27.50" are different
            ' keys with separate cache entries. ParseResponse and GetCachedAddress build the key
            ' the same way, which lets all three share entries.
            Dim key As String = latitude & StringTable.StringTable.GetMessageText(21468) & longitude
            ' Each body is a table template whose two placeholder texts are replaced by the
            ' latitude and longitude. All three templates use the same placeholders, and the order
            ' in which they are added to the list is the order in which they are tried.
            Dim firstRequest As String = StringTable.StringTable.GetMessageText(248662).Replace(StringTable.StringTable.GetMessageText(248724), latitude).Replace(StringTable.StringTable.GetMessageText(248738), longitude)
            Dim secondRequest As String = StringTable.StringTable.GetMessageText(248752).Replace(StringTable.StringTable.GetMessageText(248724), latitude).Replace(StringTable.StringTable.GetMessageText(248738), longitude)
            Dim thirdRequest As String = StringTable.StringTable.GetMessageText(248910).Replace(StringTable.StringTable.GetMessageText(248724), latitude).Replace(StringTable.StringTable.GetMessageText(248738), longitude)
            requests.Add(firstRequest)
            requests.Add(secondRequest)
            requests.Add(thirdRequest)

            'answers already known come from the cache
            If CompilerShims.RosterHelpers.Values.ContainsKey(key) Then
                result = CompilerShims.RosterHelpers.Values(key)
                Return result
            End If

            ' One WebClient serves every attempt. index selects the body to send and advances only
            ' on the two recognised error messages.
            Dim client As New WebClient()
            Dim index As Integer = 0
            Do
                Try
                    client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                    ' UploadString sends the body with the table method text, and the reply is
                    ' deserialised as a late-bound Object. Any error in the member lookups below
                    ' therefore lands in the Catch, just like a network error.
                    Dim response As Object = WelroDex.JSONUtils.JSON_Deserialise(Of Object)(client.UploadString(New Uri(apiUrl), StringTable.StringTable.GetMessageText(15884), requests(index)))
                    responseText = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249084)))
                    ' The address is built from six fields of one nested reply object. With the
                    ' fields written A to F and the separators s and t, the text is A s B' s C' t
                    ' D' s E s F, where a prime marks a field passed through utils.FormalCase.
                    responseText = CStr(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249114))) & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249140)))) & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249164)))) & StringTable.StringTable.GetMessageText(16830) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249188)))) & (StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249204)))) & (StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249218)))

                    ' Add runs only when the key is absent, and SyncFiles(False) follows only that
                    ' Add. The Else branch overwrites the entry through the indexer and does not
                    ' call SyncFiles.
                    If Not CompilerShims.RosterHelpers.Values.ContainsKey(key) Then
                        CompilerShims.RosterHelpers.Values.Add(key, responseText)
                        CompilerShims.RosterHelpers.SyncFiles(False)
                    Else
                        CompilerShims.RosterHelpers.Values(key) = responseText
                    End If
                    ' Exit Do is the only way out after a success; without it the unconditional Do
                    ' would post the same body again.
                    Exit Do
                Catch ex As Exception
                    ' Retryability is decided by matching text in the exception message, not by
                    ' the exception type.
                    If ex.Message.Contains(StringTable.StringTable.GetMessageText(249238)) OrElse ex.Message.Contains(StringTable.StringTable.GetMessageText(249288)) Then
                        ' index counts from 0, so with three bodies the third recognised failure
                        ' (index 2 = Count - 1) returns ParseResponse's answer directly and skips
                        ' the Trim below.
                        If index >= requests.Count - 1 Then
                            result = ParseResponse(latitude, longitude)
                            Return result
                        End If
                        index += 1
                    Else
                        ' This error text goes through Trim below but is never cached, so the next
                        ' call for the same pair tries the network again.
                        responseText = key & StringTable.StringTable.GetMessageText(249302)
                        Exit Do
                    End If
                End Try
            Loop

            ' The entry stored in the cache above is the untrimmed text; only this call's return
            ' value is trimmed.
            responseText = responseText.Trim()
            result = responseText
            Return result
        End Function

        ''' <summary>
        ''' Fallback lookup that downloads one table URL with the coordinates substituted and cuts
        ''' the address out of the raw reply by searching for marker texts. It checks the same cache
        ''' first and adds the extracted text only when the key is still absent.
        ''' </summary>
        Public Function ParseResponse(ByVal latitude As String, ByVal longitude As String) As String
            Dim result As String
            ' The URL template uses the same two placeholder texts as the request bodies in
            ' LookupAddress.
            Dim address As String = StringTable.StringTable.GetMessageText(249334)
            Dim client As New WebClient()
            Dim responseText As String = ""
            Dim key As String = latitude & StringTable.StringTable.GetMessageText(21468) & longitude

            'answers already known come from the cache
            If CompilerShims.RosterHelpers.Values.ContainsKey(key) Then
                result = CompilerShims.RosterHelpers.Values(key)
                Return result
            End If

            address = address.Replace(StringTable.StringTable.GetMessageText(248724), latitude).Replace(StringTable.StringTable.GetMessageText(248738), longitude)
            ' DownloadData sits outside the Try, so a download error propagates to the caller.
            ' When the caller is LookupAddress or a GeocodeClient method, the error is raised from
            ' inside their Catch blocks and leaves them too.
            Dim data As Byte() = client.DownloadData(address)

            ' The extraction runs only when the runtime type name of data equals a table text.
            ' Otherwise responseText stays empty, and an empty string is returned and not cached.
            If data.GetType().Name = StringTable.StringTable.GetMessageText(73180) Then
                ' The bytes are copied into a MemoryStream and read back whole with ToArray before
                ' being decoded as UTF-8.
                Dim stream As New MemoryStream()
                stream.Write(data, 0, data.Length)
                stream.Flush()
                stream.Position = 0

                responseText = Encoding.UTF8.GetString(stream.ToArray())
                ObsaTo.modJSONParser.ConvertToJSONObject(responseText)

                Try
                    ' InStr is 1-based and returns 0 when the text is absent. startIndex is the
                    ' position just after the opening marker: a marker at 5 with length 3 gives 8.
                    ' endIndex searches for the closing marker from there, and Mid takes endIndex
                    ' - startIndex characters, so a closing marker at 20 yields the 12 characters
                    ' 8 to 19.
                    Dim startIndex As Integer = InStr(responseText, StringTable.StringTable.GetMessageText(249496)) + Len(StringTable.StringTable.GetMessageText(249496))
                    Dim endIndex As Integer = InStr(startIndex, responseText, StringTable.StringTable.GetMessageText(249534))
                    ' If the closing marker is missing, endIndex is 0, the length is negative and
                    ' Mid throws, which sends control to the Catch.
                    Dim section As String = Mid(responseText, startIndex, endIndex - startIndex)
                    ' The section is narrowed again between two other markers. With those markers
                    ' at 3 and 10, startIndex is 4, endIndex is 9, and Mid returns the five
                    ' characters 4 to 8. The piece is then trimmed, and every occurrence of one
                    ' more table text is removed.
                    startIndex = InStr(section, StringTable.StringTable.GetMessageText(24932)) + 1
                    endIndex = InStr(section, StringTable.StringTable.GetMessageText(12150)) - 1
                    section = Mid(section, startIndex, endIndex - startIndex).Trim().Replace(StringTable.StringTable.GetMessageText(7064), "")
                    responseText = section

                    ' Only the narrowed section is cached, and SyncFiles(False) runs only after it
                    ' is added.
                    If Not CompilerShims.RosterHelpers.Values.ContainsKey(key) Then
                        CompilerShims.RosterHelpers.Values.Add(key, section)
                        CompilerShims.RosterHelpers.SyncFiles(False)
                    End If
                Catch ex As Exception
                    ' On any extraction error the caller gets latitude, separator, longitude (the
                    ' same text as the cache key), and nothing is cached.
                    responseText = latitude.ToString() & StringTable.StringTable.GetMessageText(21468) & longitude.ToString()
                End Try
            End If

            result = responseText
            Return result
        End Function

        ''' <summary>
        ''' Cache-first entry point. A hit calls RunCycle(1, 0) and returns the stored text; a miss
        ''' calls RunCycle(0, 1) first. mode is reassigned to LookupMode.Remote before the Select,
        ''' so a miss always goes to LookupAddress, which checks the cache again and stores what it
        ''' finds.
        ''' </summary>
        Public Function GetCachedAddress(ByVal latitude As String, ByVal longitude As String) As String
            Dim result As String
            Dim mode As LookupMode = LookupMode.Parse
            mode = LookupMode.Remote
            Dim key As String = latitude & StringTable.StringTable.GetMessageText(21468) & longitude

            If Not CompilerShims.RosterHelpers.Values.ContainsKey(key) Then
                CompilerShims.RosterHelpers.RunCycle(0, 1)
                Select Case mode
                    Case LookupMode.Parse
                        result = ParseResponse(latitude, longitude)
                    Case LookupMode.Remote
                        result = LookupAddress(latitude, longitude)
                    Case Else
                        result = key
                End Select
            Else
                CompilerShims.RosterHelpers.RunCycle(1, 0)
                result = CompilerShims.RosterHelpers.Values(key)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Builds a new GeocodeMatcher at Automatic for each call, so a Level change made by
        ''' MatchAddressParts never carries over to the next call. This wrapper takes unit before
        ''' region, while MatchAddressParts takes region before unit; the call passes them in the
        ''' callee's order, so each value reaches the field with the same name.
        ''' </summary>
        Public Function MatchAddress(ByVal street As String, Optional ByVal city As String = "", Optional ByVal unit As String = "", Optional ByVal region As String = "", Optional ByVal country As String = "") As GeocodeResult
            Dim matcher As New GeocodeMatcher(GeocodeMatcher.MatchLevel.Automatic)
            Return matcher.MatchAddressParts(street, city, region, unit, country)
        End Function

        ''' <summary>
        ''' Holder for one geocoding answer, with the coordinates kept as strings. The constructor
        ''' leaves the coordinates and Accuracy empty and sets Confidence to 1.0, so a result that
        ''' no provider filled in still passes both 0.1 thresholds in MatchAddressParts.
        ''' </summary>
        <Serializable()>
        Public Class GeocodeResult
            Public Latitude As String
            Public Longitude As String
            Public Accuracy As String
            Public Confidence As Single

            Public Function GetLatitude() As String
                Return Latitude
            End Function

            Public Sub SetLatitude(ByVal value As String)
                Latitude = value
            End Sub

            Public Function GetLongitude() As String
                Return Longitude
            End Function

            Public Sub SetLongitude(ByVal value As String)
                Longitude = value
            End Sub

            Public Sub New()
                Latitude = ""
                Longitude = ""
                Accuracy = ""
                Confidence = 1.0F
            End Sub

            ''' <summary>
            ''' Puts longitude first, then the separator, then latitude. This matches the fallback
            ''' text of FormatAddress and ResolveWithTolerance but is the reverse of the cache key
            ''' and of the text that the GeoPoint constructor parses.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return GetLongitude() & StringTable.StringTable.GetMessageText(21468) & GetLatitude()
            End Function
        End Class

        <Serializable()>
        Partial Public Class GeocodeMatcher
            ''' <summary>
            ''' Shared by the public methods of one matcher. MatchAddressParts always overwrites it.
            ''' FormatAddress and ResolveWithTolerance set it to Secondary for out-of-bounds
            ''' coordinates and never set it back, so later in-bounds calls on the same instance
            ''' also use Secondary only. Automatic matches no Case in the Selects, which leaves both
            ''' providers in the list.
            ''' </summary>
            Public Level As MatchLevel = MatchLevel.Automatic

            Public Sub New(ByVal initialLevel As MatchLevel)
                Level = initialLevel
            End Sub

            ''' <summary>
            ''' Returns the JSON text of value, or an empty string if serialisation throws, so the
            ''' exception never reaches the caller.
            ''' </summary>
            Private Function SerializeObject(ByVal value As Object) As String
                Dim text As String
                Try
                    text = WelroDex.JSONUtils.JSON_Serialise(value)
                Catch ex As Exception
                    text = ""
                End Try
                Return text
            End Function

            ''' <summary>
            ''' Geocodes address parts with exactly one provider. If the upper-cased street, or
            ''' failing that the upper-cased country, contains a table text, GeocodeClient is used;
            ''' otherwise AddressGeocoder is used. Both branches of the loop accept a candidate
            ''' whenever the list holds one entry, so the chosen provider's result is returned
            ''' whatever its Confidence.
            ''' </summary>
            Public Function MatchAddressParts(ByVal street As String, Optional ByVal city As String = "", Optional ByVal region As String = "", Optional ByVal unit As String = "", Optional ByVal country As String = "") As GeocodeResult
                Dim parts As New AddressParts()
                Dim utils As New WelroDex.Utils()
                ' Only the stored street goes through StripCtlChars; the Contains test below reads
                ' the raw street argument.
                parts.Street = utils.StripCtlChars(street)
                parts.City = city
                parts.Region = region
                parts.Unit = unit
                parts.Country = country

                Dim providers As List(Of MatchLevel) = (New MatchLevel() {MatchLevel.Primary, MatchLevel.Secondary}).ToList()

                ' ToUpper is called on the arguments as passed, so neither may be Nothing by the
                ' time it is tested. The Optional defaults are empty strings and pass.
                If street.ToUpper().Contains(StringTable.StringTable.GetMessageText(1036242)) Then
                    Level = MatchLevel.Primary
                ElseIf country.ToUpper().Contains(StringTable.StringTable.GetMessageText(1036242)) Then
                    Level = MatchLevel.Primary
                Else
                    Level = MatchLevel.Secondary
                End If

                ' The Select cuts the two-entry list to one. Level was just set to Primary or
                ' Secondary, so only those two cases can match here.
                Select Case Level
                    Case MatchLevel.Primary
                        providers.Clear()
                        providers.Add(MatchLevel.Primary)
                    Case MatchLevel.Secondary
                        providers.Clear()
                        providers.Add(MatchLevel.Secondary)
                    Case MatchLevel.None
                        providers.Clear()
                        providers.Add(MatchLevel.None)
                End Select

                Dim found As Boolean = False
                Dim index As Integer = 0
                SerializeObject(parts)
                Dim result As New GeocodeResult()
                Dim candidate As GeocodeResult

                Do While Not found AndAlso index <= providers.Count - 1
                    Select Case providers(index)
                        Case MatchLevel.Primary
                            candidate = New GeocodeClient().ResolveAddress(parts)
                            ' With one provider, a candidate at or above 0.1 is taken by the inner
                            ' test and one below 0.1 by the Else, so every GeocodeClient candidate
                            ' is accepted here.
                            If candidate.Confidence >= 0.1 Then
                                If providers.Count = 1 Then
                                    result = candidate
                                    found = True
                                End If
                            Else
                                result = candidate
                                found = True
                            End If
                        Case MatchLevel.Secondary
                            candidate = New AddressGeocoder().GeocodeAddress(parts)
                            If candidate.Confidence > 0.1 OrElse providers.Count = 1 Then
                                result = candidate
                                found = True
                            End If
                    End Select
                    index += 1
                Loop

                Return result
            End Function

            ''' <summary>
            ''' Reverse lookup that returns address text for a coordinate pair. Out-of-bounds
            ''' coordinates force Level to Secondary; inside the bounds Level keeps its current
            ''' value, and at Automatic GeocodeClient is tried before AddressGeocoder. The first
            ''' provider to return non-empty text wins whatever the distance says. If none does, the
            ''' result is longitude, separator, latitude.
            ''' </summary>
            Public Function FormatAddress(ByVal latitude As Single, ByVal longitude As Single) As String
                Dim providers As List(Of MatchLevel) = (New MatchLevel() {MatchLevel.Primary, MatchLevel.Secondary}).ToList()

                ' IsWithinBounds takes latitude then longitude, in the same order as this method.
                If Not IsWithinBounds(latitude, longitude) Then
                    Level = MatchLevel.Secondary
                End If

                Select Case Level
                    Case MatchLevel.Primary
                        providers.Clear()
                        providers.Add(MatchLevel.Primary)
                    Case MatchLevel.Secondary
                        providers.Clear()
                        providers.Add(MatchLevel.Secondary)
                    Case MatchLevel.None
                        providers.Clear()
                        providers.Add(MatchLevel.None)
                End Select

                Dim found As Boolean = False
                Dim index As Integer = 0
                Dim result As String = ""

                Do While Not found AndAlso index <= providers.Count - 1
                    Dim candidate As String = ""
                    Dim distance As Single = 0
                    Select Case providers(index)
                        Case MatchLevel.Primary
                            candidate = New GeocodeClient().SelectBestAddress(latitude, longitude, distance)
                            If Not (distance > 1) Then
                                result = candidate
                            End If
                        Case MatchLevel.Secondary
                            ' AddressGeocoder takes the coordinates as strings, so they are
                            ' converted here with CStr.
                            candidate = New AddressGeocoder().LookupText(CStr(latitude), CStr(longitude), distance)
                            If Not (distance > 1) Then
                                result = candidate
                            End If
                    End Select
                    If candidate <> "" Then
                        result = candidate
                        found = True
                    End If
                    index += 1
                Loop

                ' Example: latitude -27.5 and longitude 153 give "153", the separator, then
                ' "-27.5". Both numbers are formatted by Single.ToString in the current culture.
                If result = "" Then
                    result = longitude.ToString() & StringTable.StringTable.GetMessageText(21468) & latitude.ToString()
                End If

                Return result
            End Function

            ''' <summary>
            ''' Uses the same provider selection and fallback as FormatAddress, but the chosen
            ''' provider also fills the ByRef street, locality, postcode, state and country. Those
            ''' outputs are written only inside a provider's success path. When no provider gets
            ''' that far they keep what the caller passed in, while the return value falls back to
            ''' longitude, separator, latitude.
            ''' </summary>
            Public Function ResolveWithTolerance(ByVal latitude As Single, ByVal longitude As Single, ByRef street As String, ByRef locality As String, ByRef postcode As String, ByRef state As String, ByRef country As String) As String
                Dim providers As List(Of MatchLevel) = (New MatchLevel() {MatchLevel.Primary, MatchLevel.Secondary}).ToList()

                If Not IsWithinBounds(latitude, longitude) Then
                    Level = MatchLevel.Secondary
                End If

                Select Case Level
                    Case MatchLevel.Primary
                        providers.Clear()
                        providers.Add(MatchLevel.Primary)
                    Case MatchLevel.Secondary
                        providers.Clear()
                        providers.Add(MatchLevel.Secondary)
                    Case MatchLevel.None
                        providers.Clear()
                        providers.Add(MatchLevel.None)
                End Select

                Dim found As Boolean = False
                Dim index As Integer = 0
                Dim result As String = ""

                Do While Not found AndAlso index <= providers.Count - 1
                    Dim candidate As String = ""
                    Dim distance As Single = 0
                    Select Case providers(index)
                        Case MatchLevel.Primary
                            candidate = New GeocodeClient().GeocodeWithBounds(latitude, longitude, distance, street, locality, postcode, state, country)
                            If Not (distance > 1) Then
                                result = candidate
                            End If
                        Case MatchLevel.Secondary
                            candidate = New AddressGeocoder().GeocodeAndMeasure(CStr(latitude), CStr(longitude), distance, street, locality, postcode, state, country)
                            If Not (distance > 1) Then
                                result = candidate
                            End If
                    End Select
                    If candidate <> "" Then
                        result = candidate
                        found = True
                    End If
                    index += 1
                Loop

                If result = "" Then
                    result = longitude.ToString() & StringTable.StringTable.GetMessageText(21468) & latitude.ToString()
                End If

                Return result
            End Function

            Public Function IsWithinBounds(ByVal latitude As Single, ByVal longitude As Single) As Boolean
                ' The bounds are stored as text in two GeocodeResult objects, with the longitude
                ' range in the Latitude fields and the latitude range in the Longitude fields.
                ' Each bound is read back with CDbl at comparison time.
                Dim lower As New GeocodeResult()
                lower.Latitude = CStr(114)
                lower.Longitude = CStr(-10)
                Dim upper As New GeocodeResult()
                upper.Latitude = CStr(156)
                upper.Longitude = CStr(-44)

                Dim inside As Boolean
                ' The longitude argument must lie in 114..156 and the latitude argument in
                ' -44..-10, both ends inclusive, as filled in above. For example (-30, 120) gives
                ' True and (-5, 120) gives False. NaN fails every comparison and gives False.
                If longitude < CDbl(lower.Latitude) Then
                    inside = False
                ElseIf longitude <= CDbl(upper.Latitude) Then
                    If latitude > CDbl(lower.Longitude) Then
                        inside = False
                    ElseIf latitude >= CDbl(upper.Longitude) Then
                        inside = True
                    Else
                        inside = False
                    End If
                Else
                    inside = False
                End If

                Return inside
            End Function

            ''' <summary>
            ''' Great-circle distance by the haversine formula, on a sphere of radius 3960 for Miles
            ''' and 6371 for any other unit. Example: from (0, 0) to (1, 0), the latitude difference
            ''' is 0.0174533 rad and value = sin²(0.0087266) ≈ 7.615e-5. That gives an angle of
            ''' about 0.0174533 and a distance of about 111.19 km, or 69.1 miles.
            ''' </summary>
            Public Function CalculateDistance(ByVal a As GeoPoint, ByVal b As GeoPoint, Optional ByVal unit As DistanceUnit = DistanceUnit.Kilometers) As Double
                Dim radius As Integer
                If unit <> DistanceUnit.Miles Then
                    radius = 6371
                Else
                    radius = 3960
                End If

                Dim earthRadius As Double = radius
                Dim deltaLatitude As Double = ToRadians(b.Latitude - a.Latitude)
                Dim deltaLongitude As Double = ToRadians(b.Longitude - a.Longitude)
                Dim value As Double = Math.Sin(deltaLatitude / 2) * Math.Sin(deltaLatitude / 2) + Math.Cos(ToRadians(a.Latitude)) * Math.Cos(ToRadians(b.Latitude)) * Math.Sin(deltaLongitude / 2) * Math.Sin(deltaLongitude / 2)
                ' Math.Min caps the square root at 1, so rounding that pushes value just above 1
                ' for near-antipodal points cannot make Asin return NaN.
                Dim angle As Double = 2 * Math.Asin(Math.Min(1.0, Math.Sqrt(value)))
                Return earthRadius * angle
            End Function

            ''' <summary>
            ''' Degrees to radians: 180 gives Math.PI and 90 gives about 1.5708.
            ''' </summary>
            Private Function ToRadians(ByVal angle As Double) As Double
                Return Math.PI / 180 * angle
            End Function

            ''' <summary>
            ''' Carrier for the address fields handed to both providers. The constructor empties
            ''' every field except Street, which MatchAddressParts always assigns. GeocodeAddress
            ''' compares the other four with "" to decide which ones to append.
            ''' </summary>
            <Serializable()>
            Public Class AddressParts
                Public Street As String
                Public Unit As String
                Public City As String
                Public Region As String
                Public Country As String

                Public Sub New()
                    Unit = ""
                    City = ""
                    Region = ""
                    Country = ""
                End Sub
            End Class

            ''' <summary>
            ''' Provider for the Primary level. ResolveAddress posts a serialised GeocodeRequest to
            ''' RequestUrl. SelectBestAddress and GeocodeWithBounds post one of three coordinate
            ''' bodies to ApiUrl; on the recognised error messages they move to the next body, and
            ''' after the last one they call GeocodeService.ParseResponse.
            ''' </summary>
            Private Class GeocodeClient
                Public RequestUrl As String
                Public ApiUrl As String

                ''' <summary>
                ''' Tries up to three times (attempt 0, 1, 2), each time with request.Query taken
                ''' from FieldFormatter.FormatField(attempt), and stops at the first reply that
                ''' reads through. Every exception is swallowed. When all attempts fail before any
                ''' field is written, the caller gets the default GeocodeResult with empty
                ''' coordinates and Confidence 1.0. The country part is not sent, because
                ''' GeocodeRequest has no field for it.
                ''' </summary>
                Public Function ResolveAddress(ByVal parts As AddressParts) As GeocodeResult
                    Dim request As New GeocodeRequest()
                    request.Street = parts.Street
                    request.City = parts.City
                    request.Region = parts.Region
                    request.Unit = parts.Unit

                    Dim found As Boolean = False
                    Dim attempt As Integer = 0
                    Dim result As New GeocodeResult()

                    Do While Not found AndAlso attempt <= 2
                        Try
                            Dim client As New WebClient()
                            request.Query = FieldFormatter.FormatField(attempt)
                            Dim requestText As String = WelroDex.JSONUtils.JSON_Serialise(request)
                            client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                            Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.UploadString(New Uri(RequestUrl), StringTable.StringTable.GetMessageText(15884), requestText))
                            ' Latitude, longitude and accuracy come from inside one nested reply
                            ' member, while confidence is read from the top level of the reply.
                            Dim location As Object = response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(263434))
                            Dim confidence As Object = response(StringTable.StringTable.GetMessageText(1055824))
                            Dim latitudeValue As Object = location(StringTable.StringTable.GetMessageText(1055848))
                            Dim longitudeValue As Object = location(StringTable.StringTable.GetMessageText(1055858))
                            Dim accuracy As Object = response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249084))
                            result.Longitude = CStr(longitudeValue)
                            result.Latitude = CStr(latitudeValue)
                            result.Confidence = CSng(confidence)
                            result.Accuracy = CStr(accuracy)
                            found = True
                        Catch ex As Exception
                        End Try
                        attempt += 1
                    Loop

                    Return result
                End Function

                ''' <summary>
                ''' Reverse lookup with the same retry rules as GeocodeService.LookupAddress but
                ''' without the cache. A recognised error message moves on to the next body and, on
                ''' the last one, calls ParseResponse, which does use the cache. Any other error
                ''' returns the key plus a table suffix. distance starts at 1000 and is set to the
                ''' reply's score divided by 10 only on success: a score of 8 gives 0.8.
                ''' </summary>
                Public Function SelectBestAddress(ByVal latitude As Single, ByVal longitude As Single, ByRef distance As Single) As String
                    Dim latitudeText As String = latitude.ToString()
                    Dim longitudeText As String = longitude.ToString()
                    Dim key As String = latitudeText & StringTable.StringTable.GetMessageText(21468) & longitudeText
                    distance = 1000
                    Dim utils As New WelroDex.Utils()
                    Dim firstRequest As String = StringTable.StringTable.GetMessageText(1055868).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim secondRequest As String = StringTable.StringTable.GetMessageText(1055930).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim thirdRequest As String = StringTable.StringTable.GetMessageText(1056088).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim requests As New List(Of String)()
                    Dim result As String = ""
                    requests.Add(firstRequest)
                    requests.Add(secondRequest)
                    requests.Add(thirdRequest)

                    For index As Integer = 0 To requests.Count - 1
                        Try
                            Dim client As New WebClient()
                            client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                            Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.UploadString(New Uri(ApiUrl), StringTable.StringTable.GetMessageText(15884), requests(index)))
                            result = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249084)))
                            Dim address As String = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249114)))
                            address = address & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249140))))
                            address = address & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249164))))
                            address = address & StringTable.StringTable.GetMessageText(16830) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249188))))
                            address &= StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249204))
                            address &= StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249218))
                            ' The reply's fields are joined in the same pattern as in
                            ' LookupAddress, and one more table text is appended at the end.
                            address = address & StringTable.StringTable.GetMessageText(1056246)
                            Dim score As Single = CSng(response(StringTable.StringTable.GetMessageText(1056270)))
                            distance = score / 10
                            result = address
                            Exit For
                        Catch ex As Exception
                            ' A recognised error on an earlier body simply lets the For continue.
                            ' On the last body ParseResponse supplies the result, and the loop
                            ' ends because index is already at its limit.
                            If ex.Message.Contains(StringTable.StringTable.GetMessageText(249238)) OrElse ex.Message.Contains(StringTable.StringTable.GetMessageText(249288)) Then
                                If index >= requests.Count - 1 Then
                                    result = GeocodeService.ParseResponse(latitudeText, longitudeText)
                                End If
                            Else
                                result = key & StringTable.StringTable.GetMessageText(249302)
                                Exit For
                            End If
                        End Try
                    Next

                    Return result
                End Function

                ''' <summary>
                ''' Uses the same bodies, retries and distance rule as SelectBestAddress, and on
                ''' success also fills the ByRef outputs. street gets the first three joined fields,
                ''' locality the fourth, and state and postcode the last two. country is always set
                ''' to a fixed table text rather than read from the reply.
                ''' </summary>
                Public Function GeocodeWithBounds(ByVal latitude As Single, ByVal longitude As Single, ByRef distance As Single, ByRef street As String, ByRef locality As String, ByRef postcode As String, ByRef state As String, ByRef country As String) As String
                    Dim latitudeText As String = latitude.ToString()
                    Dim longitudeText As String = longitude.ToString()
                    Dim key As String = latitudeText & StringTable.StringTable.GetMessageText(21468) & longitudeText
                    distance = 1000
                    Dim utils As New WelroDex.Utils()
                    Dim firstRequest As String = StringTable.StringTable.GetMessageText(1055868).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim secondRequest As String = StringTable.StringTable.GetMessageText(1055930).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim thirdRequest As String = StringTable.StringTable.GetMessageText(1056088).Replace(StringTable.StringTable.GetMessageText(248724), latitudeText).Replace(StringTable.StringTable.GetMessageText(248738), longitudeText)
                    Dim requests As New List(Of String)()
                    Dim result As String = ""
                    requests.Add(firstRequest)
                    requests.Add(secondRequest)
                    requests.Add(thirdRequest)

                    For index As Integer = 0 To requests.Count - 1
                        Try
                            Dim client As New WebClient()
                            client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                            Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.UploadString(New Uri(ApiUrl), StringTable.StringTable.GetMessageText(15884), requests(index)))
                            result = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249084)))
                            Dim address As String = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249114)))
                            address = address & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249140))))
                            address = address & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249164))))
                            address = address & StringTable.StringTable.GetMessageText(16830) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249188))))
                            address &= StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249204))
                            address &= StringTable.StringTable.GetMessageText(4832) & response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249218))
                            address = address & StringTable.StringTable.GetMessageText(1056246)
                            ' The outputs are assigned one after another, so an error part-way
                            ' leaves the earlier ones changed and the later ones as the caller
                            ' passed them.
                            street = response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249114)) & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249140)))) & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249164))))
                            locality = utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249188))))
                            state = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249204)))
                            postcode = CStr(response(StringTable.StringTable.GetMessageText(249068))(StringTable.StringTable.GetMessageText(249218)))
                            country = StringTable.StringTable.GetMessageText(214240)
                            Dim score As Single = CSng(response(StringTable.StringTable.GetMessageText(1056270)))
                            distance = score / 10
                            result = address
                            Exit For
                        Catch ex As Exception
                            If ex.Message.Contains(StringTable.StringTable.GetMessageText(249238)) OrElse ex.Message.Contains(StringTable.StringTable.GetMessageText(249288)) Then
                                If index >= requests.Count - 1 Then
                                    result = GeocodeService.ParseResponse(latitudeText, longitudeText)
                                End If
                            Else
                                result = key & StringTable.StringTable.GetMessageText(249302)
                                Exit For
                            End If
                        End Try
                    Next

                    Return result
                End Function

                ''' <summary>
                ''' Body that ResolveAddress serialises; Query is the only field that changes
                ''' between attempts. The constructor leaves Street as Nothing, but ResolveAddress
                ''' always copies it from AddressParts before sending.
                ''' </summary>
                <Serializable()>
                Public Class GeocodeRequest
                    Public Street As String
                    Public Unit As String
                    Public City As String
                    Public Region As String
                    Public Query As String

                    Public Sub New()
                        Unit = ""
                        City = ""
                        Region = ""
                        Query = ""
                    End Sub
                End Class

                ''' <summary>
                ''' Maps an attempt number to a Query value: 0 gives EmptyValue, 1 gives
                ''' DefaultValue, 2 gives NullValue, and anything else gives an empty string. The
                ''' values are public Shared fields, so changing one affects every later
                ''' ResolveAddress call in the process.
                ''' </summary>
                Public Class FieldFormatter
                    Public Shared EmptyValue As String = ""
                    Public Shared DefaultValue As String = StringTable.StringTable.GetMessageText(1057298)
                    Public Shared NullValue As String = StringTable.StringTable.GetMessageText(1057374)

                    Public Shared Function FormatField(ByVal index As Integer) As String
                        Dim result As String
                        Select Case index
                            Case 0
                                result = EmptyValue
                            Case 1
                                result = DefaultValue
                            Case 2
                                result = NullValue
                            Case Else
                                result = ""
                        End Select
                        Return result
                    End Function
                End Class
            End Class

            ''' <summary>
            ''' Provider for the Secondary level, which uses GET requests built from URL templates.
            ''' The constructor loads the service key and the search and reverse templates from the
            ''' string table. Each method substitutes the key and its own inputs into a template,
            ''' and errors inside each Try are swallowed.
            ''' </summary>
            Private Class AddressGeocoder
                Private serviceKey As String
                Private searchUrl As String
                Private reverseUrl As String

                Public Sub New()
                    serviceKey = StringTable.StringTable.GetMessageText(1056306)
                    searchUrl = StringTable.StringTable.GetMessageText(1056338)
                    reverseUrl = StringTable.StringTable.GetMessageText(1056500)
                End Sub

                ''' <summary>
                ''' Forward geocoding. Joins the parts into one line and reads the first element of
                ''' the reply array. City, Unit, Region and Country are appended in that order, each
                ''' preceded by a table separator only when non-empty. For example, Street "1 Main
                ''' St" with only Region R set gives "1 Main St", separator, R.
                ''' </summary>
                Public Function GeocodeAddress(ByVal input As AddressParts) As GeocodeResult
                    Dim result As New GeocodeResult()
                    Dim parts As AddressParts = input
                    Dim address As String = parts.Street
                    address = address & If(parts.City = "", "", StringTable.StringTable.GetMessageText(16830) & parts.City)
                    address = address & If(parts.Unit = "", "", StringTable.StringTable.GetMessageText(16830) & parts.Unit)
                    address &= If(parts.Region = "", "", StringTable.StringTable.GetMessageText(16830) & parts.Region)
                    address = address & If(parts.Country = "", "", StringTable.StringTable.GetMessageText(16830) & parts.Country)
                    parts = Nothing

                    Try
                        Dim client As New WebClient()
                        ' The address is escaped with Uri.EscapeDataString before substitution,
                        ' and Replace substitutes every occurrence of each placeholder.
                        Dim url As String = searchUrl.Replace(StringTable.StringTable.GetMessageText(1056668), serviceKey).Replace(StringTable.StringTable.GetMessageText(1056684), Uri.EscapeDataString(address))
                        client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                        Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.DownloadString(New Uri(url)))
                        ' An empty array or a missing field throws into the Catch, which returns
                        ' result as it stands at that point.
                        Dim match As Object = response(0)
                        Dim latitudeValue As Object = match(StringTable.StringTable.GetMessageText(1055848))
                        Dim longitudeValue As Object = match(StringTable.StringTable.GetMessageText(1055858))
                        Dim confidence As Object = match(StringTable.StringTable.GetMessageText(1056714))
                        result.Longitude = CStr(longitudeValue)
                        result.Latitude = CStr(latitudeValue)
                        result.Confidence = CSng(confidence)
                        result.Accuracy = CStr(match(StringTable.StringTable.GetMessageText(1056738)))
                    Catch ex As Exception
                    End Try

                    Return result
                End Function

                ''' <summary>
                ''' Reverse lookup through reverseUrl, with the key and the two coordinate texts
                ''' substituted. Returns one text field of the reply, or an empty string on any
                ''' error; FormatAddress treats an empty string as no answer.
                ''' </summary>
                Public Function LookupText(ByVal latitude As String, ByVal longitude As String, ByVal distance As Single) As String
                    Dim result As String
                    Dim url As String = reverseUrl
                    distance = 1000
                    url = url.Replace(StringTable.StringTable.GetMessageText(1056668), serviceKey).Replace(StringTable.StringTable.GetMessageText(1056766), latitude).Replace(StringTable.StringTable.GetMessageText(1056778), longitude)

                    Try
                        Dim client As New WebClient()
                        Dim address As String = url
                        client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                        Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.DownloadString(New Uri(address)))
                        Dim description As Object = response(StringTable.StringTable.GetMessageText(1056738))
                        distance = CSng(response(StringTable.StringTable.GetMessageText(1056714))) / 10
                        result = CStr(description)
                    Catch ex As Exception
                        result = ""
                    End Try

                    Return result
                End Function

                ''' <summary>
                ''' Sends the same request as LookupText and also fills the ByRef outputs from a
                ''' nested reply member. street joins two fields, the second through FormalCase;
                ''' locality goes through FormalCase; state, postcode and country are copied as is.
                ''' The outputs are assigned in sequence, so an error part-way leaves the earlier
                ''' ones changed and the method returns an empty string.
                ''' </summary>
                Public Function GeocodeAndMeasure(ByVal latitude As String, ByVal longitude As String, ByVal distance As Single, ByRef street As String, ByRef locality As String, ByRef postcode As String, ByRef state As String, ByRef country As String) As String
                    Dim result As String
                    Dim url As String = reverseUrl
                    distance = 1000
                    url = url.Replace(StringTable.StringTable.GetMessageText(1056668), serviceKey).Replace(StringTable.StringTable.GetMessageText(1056766), latitude).Replace(StringTable.StringTable.GetMessageText(1056778), longitude)
                    Dim utils As New WelroDex.Utils()

                    Try
                        Dim client As New WebClient()
                        Dim address As String = url
                        client.Headers.Add(HttpRequestHeader.ContentType, StringTable.StringTable.GetMessageText(15960))
                        Dim response As Object = WelroDex.JSONUtils.JSON_DeserialiseObject(client.DownloadString(New Uri(address)))
                        Dim description As Object = response(StringTable.StringTable.GetMessageText(1056738))
                        street = response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(1056790)) & StringTable.StringTable.GetMessageText(4832) & utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(1056818))))
                        locality = utils.FormalCase(CStr(response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(1056830))))
                        state = CStr(response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(249204)))
                        postcode = CStr(response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(1056842)))
                        country = CStr(response(StringTable.StringTable.GetMessageText(256772))(StringTable.StringTable.GetMessageText(1056862)))
                        distance = CSng(response(StringTable.StringTable.GetMessageText(1056714))) / 10
                        result = CStr(description)
                    Catch ex As Exception
                        result = ""
                    End Try

                    Return result
                End Function

                ''' <summary>
                ''' Holder of five text fields. The constructor sets four of them to empty strings
                ''' and leaves Code as Nothing.
                ''' </summary>
                Private Class FallbackValues
                    Public Code As String
                    Public Label As String
                    Public Fallback As String
                    Public Suffix As String
                    Public Prefix As String

                    Public Sub New()
                        Label = ""
                        Fallback = ""
                        Suffix = ""
                        Prefix = ""
                    End Sub
                End Class
            End Class

            ''' <summary>
            ''' Point in degrees used by CalculateDistance, which converts Latitude and Longitude to
            ''' radians itself.
            ''' </summary>
            Public Class GeoPoint
                Public Latitude As Double
                Public Longitude As Double

                Public Sub New(ByVal latitudeValue As Double, ByVal longitudeValue As Double)
                    Latitude = latitudeValue
                    Longitude = longitudeValue
                End Sub

                ''' <summary>
                ''' Parses text of the form latitude, table separator, longitude; a split into any
                ''' number of parts other than two throws an Exception with a table message. Each
                ''' part is trimmed and read with Val, which takes the leading number with a period
                ''' as decimal mark whatever the culture, and yields 0 when there is none. So
                ''' "12.5abc" gives 12.5 and "abc" gives 0.
                ''' </summary>
                Public Sub New(ByVal pointText As String)
                    If Split(pointText, StringTable.StringTable.GetMessageText(21468)).Length <> 2 Then
                        Throw New Exception(StringTable.StringTable.GetMessageText(1036264))
                    End If

                    Dim latitudeText As String = Split(pointText, StringTable.StringTable.GetMessageText(21468))(0).Trim()
                    Dim longitudeText As String = Split(pointText, StringTable.StringTable.GetMessageText(21468))(1).Trim()
                    Latitude = Val(latitudeText)
                    Longitude = Val(longitudeText)
                End Sub
            End Class
        End Class

    End Module
End Namespace
