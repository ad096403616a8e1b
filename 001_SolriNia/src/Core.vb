' Wraps an HTTPS XML web API for rosters, rotations, templates, staff, store and portal data. Each
' public Get or Update method builds a Query and passes it to SendAPIQuery, which posts it through
' GetResponse as gzip-compressed XML and turns the reply back into a typed object with
' XMLDeserialise. Serialising and deserialising both work by reflection over fields; deserialising
' first builds a flat path-to-field schema with GetNodeSchema and then walks the reply with
' DeserialiseXMLNodeTree. Updates send only what differs: a Get that returns two copies makes the
' second by a serialise/deserialise round trip, and GetXMLDiff later compares the untouched copy
' with the edited one, field by field, for fields marked APIChange. Every request shares the
' instance's server, credentials, throttle interval and last-access time, and can be logged to an
' optional debug window. The nested classes define the data shapes and the generic list and
' dictionary containers that the diff and the serialiser recognise.
Partial Public Class Core

    ''' <summary>
    ''' Flat lookup table from an element path to the field that receives its value, built once per
    ''' XMLDeserialise call by GetNodeSchema and read by DeserialiseXMLNodeTree. Lookups scan the
    ''' list in insertion order and stop at the first match, so a path added twice resolves to its
    ''' first entry.
    ''' </summary>
    Private Class clsSchema
        Implements ICollection(Of Item)

        Public Class Item
            ''' <summary>
            ''' Backslash-joined chain of element names starting at the reply's root element, for
            ''' example Roster\Audit\UserName for the UserName field of a Roster's Audit object.
            ''' </summary>
            Public Path As String
            ''' <summary>
            ''' Field that receives the element's text or contents; DeserialiseXMLNodeTree skips the
            ''' element when this is Nothing.
            ''' </summary>
            Public FieldInfo As Reflection.FieldInfo

            Public Sub New(ByVal Path As String, FieldInfo As Reflection.FieldInfo)
                Me.Path = Path
                Me.FieldInfo = FieldInfo
            End Sub

            Public Overrides Function ToString() As String
                ' Gives entries a readable form, path followed by the field in braces, when they
                ' are viewed in a debugger.
                Return Path & " {" & FieldInfo.ToString & "}"
            End Function
        End Class

        ''' <summary>
        ''' Entries stay in the order GetNodeSchema added them, which is the order Contains and
        ''' IndexOf scan them in.
        ''' </summary>
        Private mItems As New List(Of Item)

        Public Sub Add(item As Item) Implements ICollection(Of Item).Add
            mItems.Add(item)
        End Sub

        Public Sub Clear() Implements ICollection(Of Item).Clear
            mItems.Clear()
        End Sub

        Public Function Contains(item As Item) As Boolean Implements ICollection(Of Item).Contains
            Return mItems.Contains(item)
        End Function

        Public Function Contains(Path As String) As Boolean
            ' Linear scan comparing whole paths; a prefix of a stored path does not match.
            For lngCount As Integer = 0 To mItems.Count - 1
                If mItems(lngCount).Path = Path Then Return True
            Next
            Return False
        End Function

        Public Sub CopyTo(array() As Item, arrayIndex As Integer) Implements ICollection(Of Item).CopyTo
            mItems.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection(Of Item).Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function IndexOf(Path As String) As Integer
            ' Returns the position of the first entry with this exact path, or -1 when there is
            ' none; DeserialiseXMLNodeTree treats -1 as an element with no matching field and
            ' skips it.
            For lngCount As Integer = 0 To mItems.Count - 1
                If mItems(lngCount).Path = Path Then Return lngCount
            Next
            Return -1
        End Function

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of Item).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(item As Item) As Boolean Implements ICollection(Of Item).Remove
            Return mItems.Remove(item)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Item) Implements IEnumerable(Of Item).GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function

    End Class

    ''' <summary>
    ''' Same signature as AddDebugItem, so AddDebugItem can hand itself to the debug form's Invoke
    ''' when it is called off the form's thread.
    ''' </summary>
    Private Delegate Sub AddDebugItemCallback(ByVal Direction As String, ByVal EndPoint As String,
                                              ByVal XML As String,
                                              ByVal SQLMs As Long, ByVal APIMs As Long)

    '===========================================================================================================
    ' PRIVATE MEMBERS
    '===========================================================================================================
    Private mbDebugging As Boolean = False
    ''' <summary>
    ''' Created only when the constructor is told to debug; AddDebugItem does nothing while this is
    ''' Nothing, so closing the window also stops logging.
    ''' </summary>
    Private mfrmDebug As frmDebug

    ''' <summary>
    ''' When True the three Update*Internal methods return success without sending anything; Get
    ''' requests still go to the server.
    ''' </summary>
    Private mbDoNotChangeDataOnServer As Boolean = False

    Private msServer As String = ""
    Private msAPIKey As String = ""
    Private msAPISecret As String = ""
    ''' <summary>
    ''' Minimum gap, in milliseconds, that GetResponse waits between the end of one request and the
    ''' start of the next; zero or less turns the wait off.
    ''' </summary>
    Private miMillisecsBetweenQueries As Integer = 0
    ''' <summary>
    ''' Time the last request finished; GetResponse measures the throttle gap from here and resets
    ''' it after every attempt, failed or not.
    ''' </summary>
    Private mtLastAccess As DateTime = Now.AddMinutes(-1)


    '===========================================================================================================
    ' PUBLIC INTERFACE
    '===========================================================================================================

    Public Sub CloseDebugWindow()
        ' The user may already have closed the window, which disposes it; the check avoids calling
        ' Close on a disposed form.
        If Not mfrmDebug Is Nothing AndAlso Not mfrmDebug.IsDisposed Then
            mfrmDebug.Close()
            ' Dropping the reference makes later AddDebugItem calls return at once instead of
            ' writing to a closed form.
            mfrmDebug = Nothing
        End If
    End Sub

    Public Sub New(ByVal Server As String, ByVal APIKey As String, ByVal APISecret As String, ByVal MillisecsBetweenQueries As Integer, Optional ByVal DoNotChangeDataOnServer As Boolean = False, Optional ByVal Debugging As Boolean = False)
        msServer = Server
        msAPIKey = APIKey
        msAPISecret = APISecret
        miMillisecsBetweenQueries = MillisecsBetweenQueries
        ' Backdates the last access by one millisecond more than the interval so the first request
        ' does not wait; with an interval of 500 the stored time is 501 ms ago, and the throttle
        ' loop in GetResponse exits at once.
        mtLastAccess = Now.AddMilliseconds(-MillisecsBetweenQueries - 1)
        mbDoNotChangeDataOnServer = DoNotChangeDataOnServer

        mbDebugging = Debugging
        If mbDebugging Then
            ' The form is created and shown on the thread that builds this object; logging from
            ' other threads is marshalled back to it through Invoke in AddDebugItem.
            mfrmDebug = New frmDebug
            mfrmDebug.Show()
        End If
    End Sub

    Public Shared Function XMLSerialise(ToSerialise As Object) As String
        ' ToSerialise must not be Nothing, because its type name is read directly for the root
        ' element.
        Dim strXML As String = "<?xml version=""1.0"" encoding=""utf-16""?>"
        Dim strTemp As String = ""

        ' Child elements come from the object's fields; for New Query("SiteCode","S1") this yields
        ' <Parameters><QueryParameter><Name>SiteCode</Name><Value>S1</Value></QueryParameter></Parameters>,
        ' and an empty Query yields no children at all.
        SerialiseXMLNode(strTemp, ToSerialise)

        ' The root element takes the runtime type's short name, for example Roster, and
        ' XMLDeserialise uses whatever root name it finds as the first step of every schema path.
        strXML &= "<" & ToSerialise.GetType.Name & ">" & strTemp & "</" & ToSerialise.GetType.Name & ">"

        Return strXML
    End Function

    Public Shared Function XMLDeserialise(ByVal XML As String, ByVal ObjectType As Type) As Object
        ' In the XPath data model the XML declaration is not a node, so the first child of the
        ' document node is the root element.
        Dim doc As New Xml.XPath.XPathDocument(New IO.StringReader(XML))
        Dim pos As Xml.XPath.XPathNavigator = doc.CreateNavigator()
        Dim objOut As Object = Nothing

        Dim objSchema As New clsSchema
        ' Input with no root element leaves the result as Nothing rather than an empty object.
        If pos.MoveToFirstChild Then
            ' The schema is built from ObjectType but prefixed with the reply's own root name, so
            ' field paths still match even when that name differs from the type's name.
            GetNodeSchema(pos.Name, objSchema, ObjectType)
            ' ObjectType needs a public parameterless constructor; field initialisers run here, so
            ' lists and nested objects start out created and are filled in place, not replaced.
            objOut = Activator.CreateInstance(ObjectType)
            DeserialiseXMLNodeTree(pos.Name, objOut, objSchema, pos)
        End If

        Return objOut
    End Function

    ' ROSTERS API
    '===========================================================================================================

    Public Function GetRosters(ByRef outResult As RosterList, ByRef outError As String) As Boolean
        ' An empty Client sends the request to the bare endpoint with no query string; the empty
        ' Query still goes as the request body.
        Return SendAPIQuery(Of RosterList)("", "Rosters", outResult, New Query, outError)
    End Function
    Public Function GetRosters(ByVal Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterList)(Client, "Rosters", outResult, New Query, outError)
    End Function

    Public Function GetRosters(FromStartDate As Date, ToStartDate As Date, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        ' Dates are sent as yyyy-MM-dd text, so only the date part reaches the server and any time
        ' of day is dropped.
        Return SendAPIQuery(Of RosterList)("", "Rosters", outResult, New Query("FromDate", Format(FromStartDate, "yyyy-MM-dd"), "ToDate", Format(ToStartDate, "yyyy-MM-dd")), outError)
    End Function
    Public Function GetRosters(ByVal Client As String, FromStartDate As Date, ToStartDate As Date, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterList)(Client, "Rosters", outResult, New Query("FromDate", Format(FromStartDate, "yyyy-MM-dd"), "ToDate", Format(ToStartDate, "yyyy-MM-dd")), outError)
    End Function

    Public Function GetRosters(StartDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outError As String) As Boolean
        ' Asking for a single StartDate makes the reply a single Roster instead of a RosterList.
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)("", "Rosters", outOrigRoster, New Query("StartDate", Format(StartDate, "yyyy-MM-dd")), outError)

        ' The second copy is an independent deep copy made by a serialise/deserialise round trip;
        ' the caller edits it and later passes both copies to UpdateRoster. If both variables
        ' pointed at one object, edits would change the baseline too and the diff would come out
        ' empty. On failure the second argument is left as it was.
        If blnResult Then outRosterToChange = XMLDeserialise(XMLSerialise(outOrigRoster), GetType(Roster))

        Return blnResult
    End Function
    Public Function GetRosters(ByVal Client As String, StartDate As Date, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outError As String) As Boolean
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)(Client, "Rosters", outOrigRoster, New Query("StartDate", Format(StartDate, "yyyy-MM-dd")), outError)

        If blnResult Then outRosterToChange = XMLDeserialise(XMLSerialise(outOrigRoster), GetType(Roster))

        Return blnResult
    End Function

    Public Function GetRosters(StartDate As Date, StaffCode As String, ByRef outResult As Roster, ByRef outError As String) As Boolean
        ' Adds a StaffCode parameter to the single-date query; this overload returns no editable
        ' copy, so its result is not meant as input to UpdateRoster.
        Return SendAPIQuery(Of Roster)("", "Rosters", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "StaffCode", StaffCode), outError)
    End Function
    Public Function GetRosters(ByVal Client As String, StartDate As Date, StaffCode As String, ByRef outResult As Roster, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of Roster)(Client, "Rosters", outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "StaffCode", StaffCode), outError)
    End Function

    Public Function UpdateRosterAndExecuteSQL(Client As String, StartDate As Date, OrigRoster As Roster, UpdatedRoster As Roster, ByVal SQL As List(Of String), ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' Each string in SQL is sent as an extra query parameter next to the roster diff; see
        ' UpdateRosterInternal.
        Return UpdateRosterInternal(Client, StartDate, OrigRoster, UpdatedRoster, SQL, outErrors, outWarnings)
    End Function
    Public Function UpdateRosterAndExecuteSQL(StartDate As Date, OrigRoster As Roster, UpdatedRoster As Roster, ByVal SQL As List(Of String), ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        Return UpdateRosterInternal("", StartDate, OrigRoster, UpdatedRoster, SQL, outErrors, outWarnings)
    End Function

    Public Function UpdateRoster(StartDate As Date, OrigRoster As Roster, UpdatedRoster As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' Passes Nothing for SQL, so only the diff and the start date are sent.
        Return UpdateRosterInternal("", StartDate, OrigRoster, UpdatedRoster, Nothing, outErrors, outWarnings)
    End Function
    Public Function UpdateRoster(ByVal Client As String, StartDate As Date, OrigRoster As Roster, UpdatedRoster As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        Return UpdateRosterInternal(Client, StartDate, OrigRoster, UpdatedRoster, Nothing, outErrors, outWarnings)
    End Function

    Private Function UpdateRosterInternal(Client As String, StartDate As Date, OrigRoster As Roster, UpdatedRoster As Roster, ByVal SQL As List(Of String), ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' With sending turned off the result is True, while outErrors and outWarnings keep
        ' whatever the caller passed in, which may be Nothing.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim objResult As New Result
        Dim strError As String = ""
        ' GetXMLDiff throws when the two rosters are of different types, and fails on Nothing
        ' because it reads the type of each; the exception reaches the caller because nothing here
        ' catches it.
        Dim objQuery As New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Update", GetXMLDiff(OrigRoster, UpdatedRoster))
        If Not SQL Is Nothing Then
            For lngCount As Integer = 0 To SQL.Count - 1
                ' Parameters are numbered from zero in list order; a list of two statements sends
                ' SQL_0 and SQL_1.
                objQuery.Parameters.Add(New QueryParameter("SQL_" & lngCount, SQL(lngCount)))
            Next
        End If
        ' The reply is expected to deserialise into a Result, whose Errors and Warnings lists
        ' start out empty, so their Count is safe to read even when the reply leaves them out.
        Dim blnResult As Boolean = SendAPIQuery(Of Result)(Client, "Rosters", objResult, objQuery, strError)
        If Not blnResult Then
            ' A failed request or an undeserialisable reply becomes a single error string;
            ' outWarnings is not assigned on this path.
            outErrors = New List(Of String)
            outErrors.Add(strError)
            Return False
        Else
            ' Warnings are copied even when the server also reports errors, so the caller can see
            ' both.
            outWarnings = New List(Of String)
            For lngCount As Integer = 0 To objResult.Warnings.Count - 1
                outWarnings.Add(objResult.Warnings(lngCount))
            Next
            outErrors = New List(Of String)
            ' The HTTP exchange succeeded, but any server-reported error still makes the update
            ' count as failed.
            If objResult.Errors.Count > 0 Then
                For lngCount As Integer = 0 To objResult.Errors.Count - 1
                    outErrors.Add(objResult.Errors(lngCount))
                Next
                Return False
            Else
                Return blnResult
            End If
        End If
    End Function


    ' ROTATIONS API
    '===========================================================================================================

    Public Function GetRotations(ByRef outResult As RosterList, ByRef outError As String) As Boolean
        ' Uses the same reply shape as the roster list, one Roster entry per rotation.
        Return SendAPIQuery(Of RosterList)("", "Rotations", outResult, New Query, outError)
    End Function
    Public Function GetRotations(ByVal Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterList)(Client, "Rotations", outResult, New Query, outError)
    End Function

    Public Function GetRotations(StartDate As Date, WeekNo As Integer, ByRef outOrigRotation As Roster, ByRef outRotationToChange As Roster, ByRef outError As String) As Boolean
        ' WeekNo is turned into text by the Query's string ParamArray, so week 3 goes as the
        ' parameter Week with value 3.
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)("", "Rotations", outOrigRotation, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Week", WeekNo), outError)

        ' Same deep-copy step as the single-roster GetRosters: the second copy is the one to edit
        ' and then pass to UpdateRotation together with the first.
        If blnResult Then outRotationToChange = XMLDeserialise(XMLSerialise(outOrigRotation), GetType(Roster))

        Return blnResult
    End Function
    Public Function GetRotations(ByVal Client As String, StartDate As Date, WeekNo As Integer, ByRef outOrigRotation As Roster, ByRef outRotationToChange As Roster, ByRef outError As String) As Boolean
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)(Client, "Rotations", outOrigRotation, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Week", WeekNo), outError)

        If blnResult Then outRotationToChange = XMLDeserialise(XMLSerialise(outOrigRotation), GetType(Roster))

        Return blnResult
    End Function

    Public Function UpdateRotation(StartDate As Date, WeekNo As Integer, OrigRotation As Roster, UpdatedRotation As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' Rotations take no SQL list, unlike roster updates.
        Return UpdateRotationInternal("", StartDate, WeekNo, OrigRotation, UpdatedRotation, outErrors, outWarnings)
    End Function
    Public Function UpdateRotation(ByVal Client As String, StartDate As Date, WeekNo As Integer, OrigRotation As Roster, UpdatedRotation As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        Return UpdateRotationInternal(Client, StartDate, WeekNo, OrigRotation, UpdatedRotation, outErrors, outWarnings)
    End Function

    Private Function UpdateRotationInternal(Client As String, StartDate As Date, WeekNo As Integer, OrigRotation As Roster, UpdatedRotation As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' With sending turned off the result is True, while outErrors and outWarnings keep the
        ' caller's values.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim objResult As New Result
        Dim strError As String = ""
        ' Rotations are identified by start date and week number; the diff travels in the Update
        ' parameter exactly as it does for rosters.
        Dim objQuery As New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Week", WeekNo, "Update", GetXMLDiff(OrigRotation, UpdatedRotation))
        Dim blnResult As Boolean = SendAPIQuery(Of Result)(Client, "Rotations", objResult, objQuery, strError)
        If Not blnResult Then
            ' A transport or deserialise failure becomes a single error entry; outWarnings is not
            ' assigned.
            outErrors = New List(Of String)
            outErrors.Add(strError)
            Return False
        Else
            outWarnings = New List(Of String)
            For lngCount As Integer = 0 To objResult.Warnings.Count - 1
                outWarnings.Add(objResult.Warnings(lngCount))
            Next
            outErrors = New List(Of String)
            ' Server-reported errors make the result False even though the reply itself was
            ' received and read.
            If objResult.Errors.Count > 0 Then
                For lngCount As Integer = 0 To objResult.Errors.Count - 1
                    outErrors.Add(objResult.Errors(lngCount))
                Next
                Return False
            Else
                Return blnResult
            End If
        End If
    End Function


    ' PORTAL API
    '===========================================================================================================

    Public Function GetPortalHeaderDetails(ByRef outResult As PortalStoreHeaderList, ByRef outError As String) As Boolean
        ' Takes no client argument, so the request always goes to the bare Portal endpoint.
        Return SendAPIQuery(Of PortalStoreHeaderList)("", "Portal", outResult, New Query, outError)
    End Function

    Public Function GetPortalStoreDetail(SiteCode As String, ByRef outResult As PortalStoreDetail, ByRef outError As String) As Boolean
        ' The same endpoint as the header list; the SiteCode parameter makes the reply a single
        ' PortalStoreDetail.
        Return SendAPIQuery(Of PortalStoreDetail)("", "Portal", outResult, New Query("SiteCode", SiteCode), outError)
    End Function


    ' STAFF LIST API
    '===========================================================================================================

    Public Function GetStaff(ByRef outResult As StaffList, ByRef outError As String) As Boolean
        ' The reply fills StaffList.Items, one StaffListItem per staff member.
        Return SendAPIQuery(Of StaffList)("", "Staff", outResult, New Query, outError)
    End Function

    Public Function GetStaff(ByVal Client As String, ByRef outResult As StaffList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of StaffList)(Client, "Staff", outResult, New Query, outError)
    End Function


    ' STORE API
    '===========================================================================================================

    Public Function GetStoreDetails(ByRef outResult As Store, ByRef outError As String) As Boolean
        ' Reads the single Store record for the default client.
        Return SendAPIQuery(Of Store)("", "Store", outResult, New Query, outError)
    End Function

    Public Function GetStoreDetails(ByVal Client As String, ByRef outResult As Store, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of Store)(Client, "Store", outResult, New Query, outError)
    End Function


    ' TEMPLATES API
    '===========================================================================================================

    Public Function GetTemplates(ByRef outResult As RosterList, ByRef outError As String) As Boolean
        ' Templates use the same list and roster shapes as rosters and rotations.
        Return SendAPIQuery(Of RosterList)("", "Templates", outResult, New Query, outError)
    End Function
    Public Function GetTemplates(ByVal Client As String, ByRef outResult As RosterList, ByRef outError As String) As Boolean
        Return SendAPIQuery(Of RosterList)(Client, "Templates", outResult, New Query, outError)
    End Function

    Public Function GetTemplates(StartDate As Date, Name As String, ByRef outOrigTemplate As Roster, ByRef outTemplateToChange As Roster, ByRef outError As String) As Boolean
        ' A template is identified by start date plus name; the second copy is the editable one to
        ' pass to UpdateTemplate.
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)("", "Templates", outOrigTemplate, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Name", Name), outError)

        If blnResult Then outTemplateToChange = XMLDeserialise(XMLSerialise(outOrigTemplate), GetType(Roster))

        Return blnResult
    End Function
    Public Function GetTemplates(ByVal Client As String, StartDate As Date, Name As String, ByRef outOrigTemplate As Roster, ByRef outTemplateToChange As Roster, ByRef outError As String) As Boolean
        Dim blnResult As Boolean = SendAPIQuery(Of Roster)(Client, "Templates", outOrigTemplate, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Name", Name), outError)

        If blnResult Then outTemplateToChange = XMLDeserialise(XMLSerialise(outOrigTemplate), GetType(Roster))

        Return blnResult
    End Function

    Public Function UpdateTemplate(StartDate As Date, Name As String, OrigTemplate As Roster, UpdatedTemplate As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' Passes Nothing for SQL, so the query carries only the start date, name and diff.
        Return UpdateTemplateInternal("", StartDate, Name, OrigTemplate, UpdatedTemplate, Nothing, outErrors, outWarnings)
    End Function
    Public Function UpdateTemplate(ByVal Client As String, StartDate As Date, Name As String, OrigTemplate As Roster, UpdatedTemplate As Roster, ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        Return UpdateTemplateInternal(Client, StartDate, Name, OrigTemplate, UpdatedTemplate, Nothing, outErrors, outWarnings)
    End Function

    Private Function UpdateTemplateInternal(Client As String, StartDate As Date, Name As String, OrigTemplate As Roster, UpdatedTemplate As Roster, ByVal SQL As List(Of String), ByRef outErrors As List(Of String), ByRef outWarnings As List(Of String)) As Boolean
        ' With sending turned off the result is True, while the output lists keep the caller's
        ' values.
        If mbDoNotChangeDataOnServer Then
            Return True
        End If

        Dim objResult As New Result
        Dim strError As String = ""
        ' Name is sent alongside the start date so the server can tell apart several templates
        ' that share a start date.
        Dim objQuery As New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "Name", Name, "Update", GetXMLDiff(OrigTemplate, UpdatedTemplate))
        If Not SQL Is Nothing Then
            For lngCount As Integer = 0 To SQL.Count - 1
                ' Each SQL string becomes its own parameter, SQL_0, SQL_1 and so on, in list
                ' order.
                objQuery.Parameters.Add(New QueryParameter("SQL_" & lngCount, SQL(lngCount)))
            Next
        End If
        Dim blnResult As Boolean = SendAPIQuery(Of Result)(Client, "Templates", objResult, objQuery, strError)
        ' Request or deserialise failure: one error string, no warnings list assigned.
        If Not blnResult Then
            outErrors = New List(Of String)
            outErrors.Add(strError)
            Return False
        Else
            outWarnings = New List(Of String)
            For lngCount As Integer = 0 To objResult.Warnings.Count - 1
                outWarnings.Add(objResult.Warnings(lngCount))
            Next
            outErrors = New List(Of String)
            ' Warnings have already been copied, so an update that fails on server errors still
            ' returns them.
            If objResult.Errors.Count > 0 Then
                For lngCount As Integer = 0 To objResult.Errors.Count - 1
                    outErrors.Add(objResult.Errors(lngCount))
                Next
                Return False
            Else
                Return blnResult
            End If
        End If
    End Function


    ' DIFF
    '===========================================================================================================
    Private Sub ProcessDiffNode(ByRef XML As String, ByVal ObjOrig As Object, ByVal ObjNew As Object, ByVal ForceIncludeValuesRegardlessOfChange As Boolean, ByRef outAtomicValueChanged As Boolean)
        ' Recursive heart of GetXMLDiff. For an object it appends one element per APIChange field
        ' whose value differs, handing special containers to the Process* helpers. For a scalar
        ' (any non-Object TypeCode: strings, numbers, dates, booleans, enums) it appends the new
        ' value's text. outAtomicValueChanged reports a scalar change at this level, so a parent
        ' can still write an element when the new text is empty, such as a string changed to "".
        outAtomicValueChanged = False
        ' Nothing on both sides means there is nothing to compare and nothing to write.
        If ObjOrig Is Nothing AndAlso ObjNew Is Nothing Then Exit Sub

        ' The type comes from whichever side exists, so an object present on only one side (added
        ' or removed) is still walked field by field against Nothing.
        Dim objType As Type = If(ObjOrig Is Nothing, ObjNew, ObjOrig).GetType
        Select Case Type.GetTypeCode(objType)
            Case TypeCode.Object
                ' Non-public fields are listed too, but the attribute test that follows keeps only
                ' fields marked APIChange, so private state such as a roster's start date is never
                ' part of an update.
                Dim objFlags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                For Each objField As Reflection.FieldInfo In objType.GetFields(objFlags)
                    If objField.GetCustomAttributes(GetType(APIChangeAttribute), False).Count = 1 Then
                        ' GetField by name with the default binding finds public fields only, so
                        ' an APIChange field has to be public for this lookup to return it.
                        Dim objValOrig As Object = If(ObjOrig Is Nothing, Nothing, ObjOrig.GetType.GetField(objField.Name).GetValue(ObjOrig))
                        Dim objValNew As Object = If(ObjNew Is Nothing, Nothing, ObjNew.GetType.GetField(objField.Name).GetValue(ObjNew))
                        ' Containers are tested before the general ICollection case because
                        ' APIIDList and APIIDGroupList implement ICollection and would otherwise
                        ' be compared by position rather than by API_ID.
                        If TypeOf objValOrig Is IAPIList OrElse TypeOf objValNew Is IAPIList Then
                            ProcessAPIList(XML, objValOrig, objValNew, objField)
                        ElseIf TypeOf objValOrig Is IAPIIDList OrElse TypeOf objValNew Is IAPIIDList Then
                            ProcessAPIIDList(XML, objValOrig, objValNew, objField, False, ForceIncludeValuesRegardlessOfChange)
                        ElseIf TypeOf objValOrig Is IAPIIDGroupList OrElse TypeOf objValNew Is IAPIIDGroupList Then
                            ProcessAPIIDList(XML, objValOrig, objValNew, objField, True, ForceIncludeValuesRegardlessOfChange)
                        ElseIf TypeOf objValOrig Is IAPIDictionaryList OrElse TypeOf objValNew Is IAPIDictionaryList Then
                            ' The two-argument If returns the first operand that is not Nothing,
                            ' so the key name and the value type come from whichever side exists.
                            Dim strKeyFieldName As String = TryCast(If(objValOrig, objValNew), IAPIDictionaryList).KeyFieldName
                            ' Index 1 is the dictionary's value type; for DayList that is
                            ' RosterDay, which has TypeCode Object, while DefaultAllows gives
                            ' Single, a scalar.
                            Dim objDictValueType As Type = GenericArguments(If(objValOrig, objValNew).GetType)(1)
                            ProcessAPIDictionaryList(Type.GetTypeCode(objDictValueType), strKeyFieldName, XML, objValOrig, objValNew, objField, ForceIncludeValuesRegardlessOfChange)
                        ElseIf TypeOf objValOrig Is ICollection OrElse TypeOf objValNew Is ICollection Then
                            ' Covers plain lists and arrays such as StaffCodeOrder or ManualMins,
                            ' which ProcessCollection compares by position.
                            ProcessCollection(XML, objValOrig, objValNew, objField, ForceIncludeValuesRegardlessOfChange)
                        Else
                            Dim blnValChanged As Boolean = False
                            Dim strTmp As String = ""
                            ' A nested object or scalar is diffed into its own buffer so its
                            ' element is written only when something inside it changed; a changed
                            ' Audit.UserName produces <Audit><UserName>new</UserName></Audit>.
                            ProcessDiffNode(strTmp, objValOrig, objValNew, ForceIncludeValuesRegardlessOfChange, blnValChanged)
                            If strTmp <> "" OrElse blnValChanged Then
                                XML &= "<" & objField.Name & ">" & strTmp & "</" & objField.Name & ">"
                            End If
                        End If
                    End If
                Next
            Case Else
                ' The late-bound <> compares scalar values; the force flag, set when a group
                ' member is resent, writes the value even when it is unchanged.
                If ForceIncludeValuesRegardlessOfChange OrElse ObjNew <> ObjOrig Then
                    outAtomicValueChanged = True
                    Dim objOut As Object = ObjNew
                    ' The new side is Nothing when its parent object is missing on that side, so a
                    ' placeholder is written: empty text, False or the current time. For other
                    ' types objOut stays Nothing, and FormatXMLValueForOutput then writes "0".
                    If objOut Is Nothing Then
                        If objType Is GetType(String) Then
                            objOut = ""
                        ElseIf objType Is GetType(Boolean) Then
                            objOut = False
                        ElseIf objType Is GetType(Date) Then
                            objOut = Now
                        End If
                    End If
                    XML &= FormatXMLValueForOutput(objOut)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Diffs an APIList of scalars that carry no IDs. Items are paired one to one by value,
    ''' counting duplicates. When the new list exists, every new item is written: a paired one
    ''' plainly, an unpaired one with a='add'. Then each unpaired old item is written with a='del'.
    ''' So a non-empty new list is always sent in full, and an element is written whenever either
    ''' list has items.
    ''' </summary>
    Private Sub ProcessAPIList(ByRef XML As String, OldValue As Object, NewValue As Object, FieldInfo As Reflection.FieldInfo)
        Dim strTmp As String = ""

        If Not NewValue Is Nothing Then
            Dim objList As New List(Of Object)
            For lngCount As Integer = 0 To DirectCast(NewValue, IAPIList).Count - 1
                Dim objItem As Object = DirectCast(NewValue, IAPIList)(lngCount)
                If OldValue Is Nothing Then
                    strTmp &= "<" & objItem.GetType.Name & " a='add'>" & objItem.ToString & "</" & objItem.GetType.Name & ">"
                Else
                    ' objList holds the old items already paired, so this count is how many
                    ' earlier copies of the same value were paired; for new [x, x] and old [x],
                    ' the first x pairs with the old x, and the second sees a count of 1, finds no
                    ' further old x, and is marked add.
                    Dim lngNewOccurrenceCount As Integer = (From var In objList Where var = objItem).LongCount
                    Dim lngOldOccurrenceCount As Integer = 0
                    Dim blnOldValueExists As Boolean = False

                    For lngCount2 As Integer = 0 To DirectCast(OldValue, IAPIList).Count - 1
                        Dim objItem2 As Object = DirectCast(OldValue, IAPIList)(lngCount2)
                        ' Late-bound = compares values, not references, so two equal strings or
                        ' numbers count as the same item.
                        If objItem2 = objItem Then
                            ' Skips as many matching old copies as were already paired, so each
                            ' old copy pairs with at most one new copy.
                            If lngNewOccurrenceCount > lngOldOccurrenceCount Then
                                lngOldOccurrenceCount += 1
                            Else
                                blnOldValueExists = True
                                objList.Add(objItem2)
                                Exit For
                            End If
                        End If
                    Next
                    If blnOldValueExists Then
                        ' Item exists, but value has not been included because it has not yet changed.
                        strTmp &= "<" & objItem.GetType.Name & ">" & objItem.ToString & "</" & objItem.GetType.Name & ">"
                    Else
                        ' Item is new.
                        strTmp &= "<" & objItem.GetType.Name & " a='add'>" & objItem.ToString & "</" & objItem.GetType.Name & ">"
                    End If
                End If
            Next
        End If

        If Not OldValue Is Nothing Then
            ' Mirror pass from the old side: objList now holds the old values already paired with
            ' a new copy, so duplicates are matched one to one in this direction too.
            Dim objList As New List(Of Object)
            For lngCount As Integer = 0 To DirectCast(OldValue, IAPIList).Count - 1
                Dim objItem As Object = DirectCast(OldValue, IAPIList)(lngCount)
                If NewValue Is Nothing Then
                    ' With no new list at all, every old item is reported deleted.
                    strTmp &= "<" & objItem.GetType.Name & " a='del'>" & objItem.ToString & "</" & objItem.GetType.Name & ">"
                Else
                    Dim lngOldOccurrenceCount As Integer = (From var In objList Where var = objItem).LongCount
                    Dim lngNewOccurrenceCount As Integer = 0
                    Dim blnNewValueExists As Boolean = False

                    For lngCount2 As Integer = 0 To DirectCast(NewValue, IAPIList).Count - 1
                        If DirectCast(NewValue, IAPIList)(lngCount2) = objItem Then
                            ' Skips new copies already claimed by earlier old duplicates; old [x,
                            ' x] against new [x] leaves the second old x unpaired, so it is
                            ' reported as deleted.
                            If lngOldOccurrenceCount > lngNewOccurrenceCount Then
                                lngNewOccurrenceCount += 1
                            Else
                                blnNewValueExists = True
                                objList.Add(objItem)
                                Exit For
                            End If
                        End If
                    Next
                    If Not blnNewValueExists Then
                        ' Item has been deleted.
                        strTmp &= "<" & objItem.GetType.Name & " a='del'>" & objItem.ToString & "</" & objItem.GetType.Name & ">"
                    End If
                End If
            Next
        End If

        If strTmp <> "" Then
            ' The element takes the field's name, for example <Sites>, and items are named by
            ' their runtime type, such as String or Int32.
            XML &= "<" & FieldInfo.Name & ">" & strTmp & "</" & FieldInfo.Name & ">"
        End If
    End Sub

    ''' <summary>
    ''' Diffs lists whose members carry a server API_ID, matching old and new members by ID rather
    ''' than by position. Old members missing from the new list are sent as deletions, matched
    ''' members that changed are sent with their ID, and members with ID 0 are sent as new.
    ''' IsAPIIDGroupList makes any changed member be resent with every field rather than only the
    ''' changed ones.
    ''' </summary>
    Private Sub ProcessAPIIDList(ByRef XML As String, OldValue As Object, NewValue As Object, FieldInfo As Reflection.FieldInfo, IsAPIIDGroupList As Boolean, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim strTmp As String = ""

        ' Deleted items
        If Not OldValue Is Nothing Then
            ' Members are read through ICollection indexing and cast to APIIDListMember, which the
            ' lists' Add methods require of every member.
            For lngCount As Integer = 0 To DirectCast(OldValue, ICollection).Count - 1
                Dim objItem As APIIDListMember = DirectCast(OldValue, ICollection)(lngCount)
                If NewValue Is Nothing Then
                    ' When the whole new list is Nothing, each old member is sent as a deletion:
                    ' just its ID and API_Deleted set to true.
                    strTmp &= "<" & objItem.GetType.Name & "><API_ID>" & objItem.API_ID & "</API_ID><API_Deleted>true</API_Deleted></" & objItem.GetType.Name & ">"
                Else
                    Dim lngOldIndex As Integer = -1
                    For lngCount2 As Integer = 0 To DirectCast(NewValue, ICollection).Count - 1
                        ' Lookup is a linear scan by API_ID, so this pass is quadratic in list
                        ' length.
                        If CType(DirectCast(NewValue, ICollection)(lngCount2), APIIDListMember).API_ID = objItem.API_ID Then
                            lngOldIndex = lngCount2
                            Exit For
                        End If
                    Next
                    If lngOldIndex = -1 Then
                        ' Entire group has been deleted.
                        strTmp &= "<" & objItem.GetType.Name & "><API_ID>" & objItem.API_ID & "</API_ID><API_Deleted>true</API_Deleted></" & objItem.GetType.Name & ">"
                    Else
                        Dim blnChangesFound As Boolean = False
                        Dim strTemp As String = ""
                        ' First pass only detects whether the member changed, writing just the
                        ' changed fields.
                        ProcessDiffNode(strTemp, objItem, DirectCast(NewValue, ICollection)(lngOldIndex), ForceIncludeValuesRegardlessOfChange, blnChangesFound)
                        If strTemp <> "" OrElse blnChangesFound Then
                            If IsAPIIDGroupList Then
                                strTemp = ""
                                ' For group lists the member is diffed again with the force flag,
                                ' so every APIChange field of the changed member is sent, not only
                                ' the changed ones; Nothing is passed for the flag output, which
                                ' is not needed here.
                                ProcessDiffNode(strTemp, objItem, DirectCast(NewValue, ICollection)(lngOldIndex), True, Nothing)
                            End If
                            strTmp &= "<" & objItem.GetType.Name & "><API_ID>" & objItem.API_ID & "</API_ID>" & strTemp & "</" & objItem.GetType.Name & ">"
                        End If
                    End If
                End If
            Next
        End If

        ' New items
        If Not NewValue Is Nothing Then
            For lngCount As Integer = 0 To DirectCast(NewValue, ICollection).Count - 1
                Dim objItem As APIIDListMember = DirectCast(NewValue, ICollection)(lngCount)
                ' API_ID 0 marks a member the server has not yet assigned an ID to.
                If objItem.API_ID = 0 Then
                    Dim strTemp As String = ""
                    Dim blnChangesFound As Boolean
                    ' Diffing against Nothing writes the new member's field values.
                    ProcessDiffNode(strTemp, Nothing, DirectCast(NewValue, ICollection)(lngCount), ForceIncludeValuesRegardlessOfChange, blnChangesFound)
                    ' New members get a temporary negative ID taken from their position, so the
                    ' third member of the new list is sent as API_ID -3; distinct positions keep
                    ' these IDs distinct within one request.
                    strTmp &= "<" & objItem.GetType.Name & "><API_ID>-" & (lngCount + 1) & "</API_ID>" & strTemp & "</" & objItem.GetType.Name & ">"
                End If
            Next
        End If

        If strTmp <> "" Then
            XML &= "<" & FieldInfo.Name & ">" & strTmp & "</" & FieldInfo.Name & ">"
        End If
    End Sub

    ''' <summary>
    ''' Diffs an APIDictionaryList by key. The first pass walks the old entries, sending deletions
    ''' for keys missing from the new side and changes for keys present on both; the second pass
    ''' sends new-side keys the first pass did not pair. Scalar values are written as
    ''' &lt;KeyFieldName&gt;&lt;Key&gt;k&lt;/Key&gt;&lt;Value&gt;v&lt;/Value&gt;&lt;/KeyFieldName&gt;;
    ''' object values as an element named after the value type, holding the key element and the
    ''' changed fields.
    ''' </summary>
    Private Sub ProcessAPIDictionaryList(DictValueTypeCode As TypeCode, KeyFieldName As String, ByRef XML As String, OldValue As Object, NewValue As Object, FieldInfo As Reflection.FieldInfo, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim strTmp As String = ""

        ' Decides the element layout: a scalar value type such as Single is wrapped in Key and
        ' Value elements, while an object type such as RosterDay carries its key as a field-like
        ' child.
        Dim DictValueIsPrimitive As Boolean = DictValueTypeCode <> TypeCode.Object

        ' Keys found on both sides; the new-items pass skips them so no key is reported twice.
        Dim objProcessedKeys As New List(Of Object)
        If Not OldValue Is Nothing Then
            ' Deleted items & updated items
            Dim objOriginalAPIDictionaryList As IAPIDictionaryList = DirectCast(OldValue, IAPIDictionaryList)

            For lngOriginalCount As Integer = 0 To objOriginalAPIDictionaryList.Count - 1
                Dim objOriginalValue As Object = objOriginalAPIDictionaryList(lngOriginalCount)
                ' Keys and values are read by position, so this index must refer to the same entry
                ' in both calls, which holds while the dictionary is not modified during the walk.
                Dim objOriginalKey As Object = objOriginalAPIDictionaryList.Keys(lngOriginalCount)
                Dim lngNewIndex As Integer = -1

                If NewValue Is Nothing Then
                    ' Entire dictionary has been deleted.
                    If DictValueIsPrimitive Then
                        ' A deleted scalar entry is sent with an empty Value element; removing key
                        ' X from DefaultAllows gives <Name><Key>X</Key><Value></Value></Name>.
                        strTmp &= "<" & KeyFieldName & "><Key>" & FormatXMLValueForOutput(objOriginalKey) & "</Key><Value></Value></" & KeyFieldName & ">"
                    Else
                        ' A deleted object entry is sent as its type element holding only the key,
                        ' with no field elements.
                        strTmp &= "<" & objOriginalValue.GetType.Name & "><" & KeyFieldName & ">" & FormatXMLValueForOutput(objOriginalKey) & "</" & KeyFieldName & "></" & objOriginalValue.GetType.Name & ">"
                    End If
                Else
                    Dim objNewValue As Object = Nothing
                    Dim objNewAPIDictionaryList As IAPIDictionaryList = DirectCast(NewValue, IAPIDictionaryList)
                    For lngNewCount As Integer = 0 To objNewAPIDictionaryList.Count - 1
                        ' Keys are compared with late-bound =, so equal values match even when
                        ' they are separate boxed objects.
                        If objNewAPIDictionaryList.Keys(lngNewCount) = objOriginalKey Then
                            objNewValue = objNewAPIDictionaryList(lngNewCount)
                            objProcessedKeys.Add(objOriginalKey)
                            lngNewIndex = lngNewCount
                            Exit For
                        End If
                    Next
                    If lngNewIndex = -1 Then
                        ' Individual item has been deleted.
                        If DictValueIsPrimitive Then
                            strTmp &= "<" & KeyFieldName & "><Key>" & FormatXMLValueForOutput(objOriginalKey) & "</Key><Value></Value></" & KeyFieldName & ">"
                        Else
                            strTmp &= "<" & objOriginalValue.GetType.Name & "><" & KeyFieldName & ">" & FormatXMLValueForOutput(objOriginalKey) & "</" & KeyFieldName & "></" & objOriginalValue.GetType.Name & ">"
                        End If
                    Else
                        Dim blnChangesFound As Boolean = False
                        Dim strTemp As String = ""
                        ProcessDiffNode(strTemp, objOriginalValue, objNewValue, ForceIncludeValuesRegardlessOfChange, blnChangesFound)
                        If strTemp <> "" OrElse blnChangesFound Then
                            If DictValueIsPrimitive Then
                                ' A changed scalar entry sends the new value; changing key X from
                                ' 1 to 2 gives <Name><Key>X</Key><Value>2</Value></Name>.
                                strTmp &= "<" & KeyFieldName & "><Key>" & FormatXMLValueForOutput(objOriginalKey) & "</Key><Value>" & strTemp & "</Value></" & KeyFieldName & ">"
                            Else
                                ' A changed object entry sends only the changed fields beside its
                                ' key, so an edit to one DeptInfo field leaves the other fields
                                ' out.
                                strTmp &= "<" & objNewValue.GetType.Name & "><" & KeyFieldName & ">" & FormatXMLValueForOutput(objOriginalKey) & "</" & KeyFieldName & ">" & strTemp & "</" & objNewValue.GetType.Name & ">"
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' New items
        If Not NewValue Is Nothing Then
            ' Second pass: keys present only on the new side.
            Dim objNewAPIDictionaryList As IAPIDictionaryList = DirectCast(NewValue, IAPIDictionaryList)
            For lngNewCount As Integer = 0 To objNewAPIDictionaryList.Count - 1
                Dim objNewKey As Object = objNewAPIDictionaryList.Keys(lngNewCount)
                If Not objProcessedKeys.Contains(objNewKey) Then
                    Dim objNewValueItem As Object = objNewAPIDictionaryList(lngNewCount)
                    Dim strTemp As String = ""
                    Dim blnChangesFound As Boolean
                    ' Diffing against Nothing writes the added value's fields; the change flag is
                    ' not needed because the entry is written regardless.
                    ProcessDiffNode(strTemp, Nothing, objNewValueItem, ForceIncludeValuesRegardlessOfChange, blnChangesFound)
                    If DictValueIsPrimitive Then
                        strTmp &= "<" & KeyFieldName & "><Key>" & FormatXMLValueForOutput(objNewKey) & "</Key><Value>" & strTemp & "</Value></" & KeyFieldName & ">"
                    Else
                        strTmp &= "<" & objNewValueItem.GetType.Name & "><" & KeyFieldName & ">" & FormatXMLValueForOutput(objNewKey) & "</" & KeyFieldName & ">" & strTemp & "</" & objNewValueItem.GetType.Name & ">"
                    End If
                End If
            Next
        End If

        If strTmp <> "" Then
            XML &= "<" & FieldInfo.Name & ">" & strTmp & "</" & FieldInfo.Name & ">"
        End If
    End Sub

    ''' <summary>
    ''' Diffs a plain collection or array by position and, when anything differs, sends the whole
    ''' new collection rather than individual changes. A different count or any differing position
    ''' counts as a change. Reordering ["A","B"] to ["B","A"] therefore sends
    ''' &lt;StaffCodeOrder&gt;&lt;String&gt;B&lt;/String&gt;&lt;String&gt;A&lt;/String&gt;&lt;/StaffCodeOrder&gt;.
    ''' </summary>
    Private Sub ProcessCollection(ByRef XML As String, OldValue As Object, NewValue As Object, MemInfo As Reflection.MemberInfo, ByVal ForceIncludeValuesRegardlessOfChange As Boolean)
        Dim strNew As String = ""

        Dim lngOldCount As Integer = If(OldValue Is Nothing, 0, DirectCast(OldValue, ICollection).Count)
        Dim lngNewCount As Integer = If(NewValue Is Nothing, 0, DirectCast(NewValue, ICollection).Count)

        If lngOldCount <> 0 OrElse lngNewCount <> 0 Then
            ' Element names come from the first item's runtime type, taken from the old side when
            ' it has items and otherwise from the new side, so both sides must hold items of one
            ' type.
            Dim strValueName As String = DirectCast(If(lngOldCount = 0, NewValue, OldValue), ICollection)(0).GetType.Name
            ' A count difference alone is a change; emptying ["A"] to [] sends an empty
            ' <StaffCodeOrder></StaffCodeOrder>, which still tells the server the collection is
            ' now empty.
            Dim blnAnyChanges As Boolean = lngNewCount <> lngOldCount
            For lngCount As Integer = 0 To lngNewCount - 1
                ' Only positions present on both sides are compared item by item; extra new items
                ' are already covered by the count check.
                If lngCount < lngOldCount AndAlso DirectCast(OldValue, ICollection)(lngCount) <> DirectCast(NewValue, ICollection)(lngCount) Then
                    blnAnyChanges = True
                End If
                strNew &= "<" & strValueName & ">" & FormatXMLValueForOutput(DirectCast(NewValue, ICollection)(lngCount)) & "</" & strValueName & ">"
            Next
            ' The force flag, set when a group member is resent in full, writes the collection
            ' even when nothing differs.
            If blnAnyChanges OrElse ForceIncludeValuesRegardlessOfChange Then
                XML &= "<" & MemInfo.Name & ">" & strNew & "</" & MemInfo.Name & ">"
            End If
        End If
    End Sub


    ' SERVER COMMUNICATION
    '===========================================================================================================
    Private Function SendAPIQuery(Of objType)(Client As String, EndPoint As String, ByRef outResult As objType, Query As Query, ByRef outError As String) As Boolean
        ' The client name is appended after a question mark, so client C1 on Rosters gives the
        ' endpoint string Rosters?C1; an empty client leaves the endpoint bare.
        Dim strResponse As String = ""
        If GetResponse(EndPoint & If(Client = "", "", "?" & Client), Query, strResponse) Then
            Try
                ' Any failure while turning the reply into objType, from malformed XML to a value
                ' that will not convert, is caught below and returned as the error text instead of
                ' being thrown.
                outResult = CType(XMLDeserialise(strResponse, GetType(objType)), objType)
                Return True
            Catch ex As Exception
                outError = ex.Message
                Return False
            End Try
        Else
            ' On transport or HTTP failure the error text is whatever GetResponse left in the
            ' response: an exception message, or the status description followed by the body.
            outError = strResponse
            Return False
        End If
    End Function

    Private Function GetResponse(EndPoint As String, DataObject As Object, ByRef outResponse As String) As Boolean

        ' An empty server name stops every request here with an exception, before any network
        ' activity.
        If msServer = "" Then Throw New Exception("API server must be set to a valid value by calling Initialise.")

        If miMillisecsBetweenQueries > 0 Then
            ' Spins without sleeping until the throttle interval has passed since the last request
            ' ended, so the calling thread stays busy while it waits.
            Do
            Loop While (Now - mtLastAccess).TotalMilliseconds < miMillisecsBetweenQueries
        End If

        Dim blnResult As Boolean = False

        Dim strPath As String = ""
        Dim strTmp As String = Reflection.Assembly.GetExecutingAssembly.GetName().Name
        Dim lngPos As Integer = strTmp.IndexOf("_")
        If lngPos <> -1 Then strPath = strTmp.Substring(lngPos + 1).Replace("_", ".")

        Dim objWebRequest As Net.HttpWebRequest = DirectCast(Net.WebRequest.Create("https://" & msServer & "/" & strPath & "/" & Uri.EscapeDataString(EndPoint)), Net.HttpWebRequest)
        ' This endpoint alone gets 1,200,000 ms, that is 20-minute, request and read timeouts;
        ' every other endpoint keeps the default timeouts.
        If EndPoint.ToUpper() = "SERVERSTAFF" Then
            objWebRequest.Timeout = 1200000
            objWebRequest.ReadWriteTimeout = 1200000
        End If

        objWebRequest.Method = "POST"
        ' Credentials travel as custom request headers on every call; nothing else in the request
        ' authenticates it.
        objWebRequest.Headers.Add("API_KEY", msAPIKey)
        objWebRequest.Headers.Add("API_SECRET", msAPISecret)
        ' Announces that the body is gzip-compressed, matching the GZipStream written below.
        objWebRequest.Headers.Add("Content-Encoding", "gzip")

        Dim strXML As String = XMLSerialise(DataObject)
        If mbDebugging Then AddDebugItem("TO server", EndPoint, strXML, 0, 0)
        ' The body is sent as UTF-8 bytes.
        Dim bytBytes() As Byte = Text.Encoding.UTF8.GetBytes(strXML)
        objWebRequest.ContentType = "text/xml"
        objWebRequest.Accept = "gzip"

        ' The reply may also come back gzip-compressed; automatic decompression lets the reader
        ' below get plain text.
        objWebRequest.AutomaticDecompression = Net.DecompressionMethods.GZip
        ' Disposing the GZipStream finishes the compressed data and closes the request stream,
        ' which has to happen before GetResponse is called, so the Using block ends first.
        Using objStream As New IO.Compression.GZipStream(objWebRequest.GetRequestStream, IO.Compression.CompressionMode.Compress)
            objStream.Write(bytBytes, 0, bytBytes.Length)
        End Using

        Dim objResponse As Net.WebResponse = Nothing
        Try
            objResponse = objWebRequest.GetResponse()
            blnResult = True
        Catch webex As Net.WebException
            objResponse = webex.Response
            If objResponse Is Nothing Then
                outResponse = webex.Message
            End If
        Catch ex As Exception
            ' Do nothing here - simply block the error.
            ' End point HTTP status codes and messages are caught in the block below.
        End Try
        ' Updated after every attempt, successful or not, so the throttle gap is measured from the
        ' end of the previous request.
        mtLastAccess = Now

        Dim strHTTPStatusMessage As String = ""
        If Not objResponse Is Nothing Then
            ' Any status description other than OK makes the call fail, even when the body was
            ' read.
            strHTTPStatusMessage = DirectCast(objResponse, Net.HttpWebResponse).StatusDescription
            If strHTTPStatusMessage = "OK" Then
                ' Result status is OK. Nothing useful to add here - the caller
                ' inspects the output of the request to see what happened.
                strHTTPStatusMessage = ""
            Else
                blnResult = False
            End If

            Try
                Using objStream As IO.Stream = objResponse.GetResponseStream()
                    Using objReader As IO.StreamReader = New IO.StreamReader(objStream)
                        outResponse = objReader.ReadToEnd()
                    End Using
                End Using
            Catch ex As Exception
                outResponse = ex.Message
            Finally
                Try
                    objResponse.Close()
                Catch
                    ' Ignore
                End Try
            End Try
        End If

        If strHTTPStatusMessage <> "" Then
            ' The status description is put in front of the body, so a 500 with description
            ' Internal Server Error yields that text, a line break, then the body.
            outResponse = strHTTPStatusMessage & vbCrLf & outResponse
        End If

        Dim lngSQLms As Long = 0
        Dim lngAPIms As Long = 0
        If Not objResponse Is Nothing Then
            ' SQL_Ms and API_Ms are optional reply headers with server timings; a missing or
            ' unparseable value leaves that timing at 0.
            Dim strTemp() As String = objResponse.Headers.GetValues("SQL_Ms")
            If Not strTemp Is Nothing AndAlso strTemp.Length > 0 Then
                Try
                    lngSQLms = CLng(strTemp(0))
                Catch
                End Try
            End If
            strTemp = objResponse.Headers.GetValues("API_Ms")
            If Not strTemp Is Nothing AndAlso strTemp.Length > 0 Then
                Try
                    lngAPIms = CLng(strTemp(0))
                Catch
                End Try
            End If
        End If
        ' The logged response text is whatever ended up in outResponse, including any status
        ' prefix or exception message.
        If mbDebugging Then AddDebugItem("FROM server", EndPoint, outResponse, lngSQLms, lngAPIms)

        Return blnResult
    End Function

    Private Sub AddDebugItem(Direction As String, EndPoint As String, XML As String, SQLMs As Long, APIMs As Long)
        ' With no debug window there is nothing to write to, so logging is skipped.
        If mfrmDebug Is Nothing Then Exit Sub

        ' Calls from a thread other than the form's are marshalled onto it through Invoke, because
        ' the list view may only be changed from the thread that created it.
        If mfrmDebug.lvwMain.InvokeRequired Then
            Dim objDelegate As New AddDebugItemCallback(AddressOf AddDebugItem)
            mfrmDebug.Invoke(objDelegate, {Direction, EndPoint, XML, SQLMs, APIMs})
        Else
            Dim objItem As ListViewItem = mfrmDebug.lvwMain.Items.Add(Direction)
            ' Sub-items follow the columns Direction, SQL ms, API ms, EndPoint; a timing of zero
            ' is shown blank rather than as 0.
            objItem.SubItems.Add(If(SQLMs = 0, "", SQLMs))
            objItem.SubItems.Add(If(APIMs = 0, "", APIMs))
            objItem.SubItems.Add(EndPoint)
            ' The full XML is kept in the item's Tag rather than shown in a column.
            objItem.Tag = XML
        End If
    End Sub


    ' XML CONVERSION
    '===========================================================================================================
    Private Function GetXMLDiff(OriginalObject As Object, UpdatedObject As Object) As String
        ' Both objects must be non-Nothing and of exactly the same runtime type; a subclass on one
        ' side also fails this check.
        If OriginalObject.GetType <> UpdatedObject.GetType Then Throw New Exception("Original object is of type '" & OriginalObject.GetType.Name & "', but updated object is of type '" & UpdatedObject.GetType.Name & "'.")

        Dim strXML As String = "<?xml version=""1.0"" encoding=""utf-16""?>"
        Dim strTemp As String = ""
        Dim objOrig As Object = OriginalObject
        Dim objNew As Object = UpdatedObject
        ' Top-level diffs write only changes; only group-list handling inside ProcessDiffNode
        ' turns on writing every value.
        Dim blnForceIncludeValuesRegardlessOfChange As Boolean = False

        Dim blnValueChanged As Boolean = False
        ' With no differences the result is just the XML declaration and an empty root element,
        ' such as <Roster></Roster>.
        ProcessDiffNode(strTemp, objOrig, objNew, blnForceIncludeValuesRegardlessOfChange, blnValueChanged)

        strXML &= "<" & OriginalObject.GetType.Name & ">" & strTemp & "</" & OriginalObject.GetType.Name & ">"

        Return strXML
    End Function

    ''' <summary>
    ''' Writes every instance field, public or not, except those marked APINonSerialised, recursing
    ''' into nested objects. Private fields are included so that read-only data such as a roster's
    ''' start date survives the round trip used to clone objects. Scalars are written as text, and a
    ''' field whose text comes out empty, such as an empty string or a Nothing object, is left out
    ''' entirely.
    ''' </summary>
    Private Shared Sub SerialiseXMLNode(ByRef XML As String, ToSerialise As Object)
        If ToSerialise Is Nothing Then Exit Sub
        Dim objType As Type = ToSerialise.GetType
        Select Case Type.GetTypeCode(objType)
            Case TypeCode.Object
                For Each objField As Reflection.FieldInfo In objType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                    If objField.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
                        Dim objValue As Object = If(ToSerialise Is Nothing, Nothing, objField.GetValue(ToSerialise))
                        ' ID lists are tested first and arrays before the general ICollection
                        ' case, because both implement ICollection and need their own element
                        ' layout.
                        If TypeOf objValue Is IAPIIDList OrElse TypeOf objValue Is IAPIIDGroupList Then
                            SerialiseXMLAPIIDList(XML, objValue, objField)
                        ElseIf TypeOf objValue Is IAPIDictionaryList Then
                            Dim strKeyFieldName As String = TryCast(objValue, IAPIDictionaryList).KeyFieldName
                            ' The bool says whether the dictionary's value type is a scalar, which
                            ' picks the Item/Value layout over the typed-element layout.
                            SerialiseXMLAPIDictionaryList(Type.GetTypeCode(GenericArguments(objValue.GetType)(1)) <> TypeCode.Object, strKeyFieldName, XML, objValue, objField)
                        ElseIf TypeOf objValue Is Array Then
                            SerialiseXMLArray(XML, objValue, objField)
                        ElseIf TypeOf objValue Is ICollection Then
                            ' Index 0 of the generic arguments is the element type; for List(Of
                            ' String) it is String, so items are written as text rather than
                            ' walked field by field.
                            SerialiseXMLCollection(Type.GetTypeCode(GenericArguments(objValue.GetType)(0)) <> TypeCode.Object, XML, objValue, objField)
                        Else
                            Dim strTmp As String = ""
                            ' Anything else, including APIList, is walked field by field; an
                            ' APIList therefore appears as its private mItems list, for example
                            ' <Sites><mItems><String>A</String></mItems></Sites>.
                            SerialiseXMLNode(strTmp, objValue)
                            ' Skipping empty output means an empty string field is absent from the
                            ' XML, and on deserialising the field keeps its initial value.
                            If strTmp <> "" Then
                                XML &= "<" & objField.Name & ">" & strTmp & "</" & objField.Name & ">"
                            End If
                        End If
                    End If
                Next
            Case Else
                ' Scalars, enums included since their TypeCode is that of the underlying integer
                ' type, go straight to FormatXMLValueForOutput.
                XML &= FormatXMLValueForOutput(ToSerialise)
        End Select
    End Sub

    ''' <summary>
    ''' Writes each ID-list member with its API ID and deleted flag first, then its own fields.
    ''' </summary>
    Private Shared Sub SerialiseXMLAPIIDList(ByRef XML As String, Value As Object, FieldInfo As Reflection.FieldInfo)
        Dim strTemp As String = ""

        If Not Value Is Nothing Then
            For lngCount As Integer = 0 To DirectCast(Value, ICollection).Count - 1
                Dim objMember As APIIDListMember = DirectCast(Value, ICollection)(lngCount)
                Dim strTemp2 As String = ""
                ' GetFields on the member's own type does not return private fields declared in
                ' APIIDListMember, so the ID and flag are not repeated here.
                SerialiseXMLNode(strTemp2, objMember)
                If strTemp2 <> "" Then
                    ' Element names mlAPI_ID and mbAPI_Deleted match the private field names
                    ' GetNodeSchema records from APIIDListMember, which is how they are restored
                    ' on deserialising; a member whose own fields produce no text is left out, ID
                    ' included.
                    strTemp &= "<" & objMember.GetType.Name & "><mlAPI_ID>" & objMember.API_ID & "</mlAPI_ID><mbAPI_Deleted>" & objMember.API_Deleted & "</mbAPI_Deleted>" & strTemp2 & "</" & objMember.GetType.Name & ">"
                End If
            Next
        End If

        If strTemp <> "" Then
            XML &= "<" & FieldInfo.Name & ">" & strTemp & "</" & FieldInfo.Name & ">"
        End If
    End Sub

    ''' <summary>
    ''' Writes each dictionary entry in one of two layouts. Scalar values go as
    ''' &lt;Item&gt;&lt;KeyFieldName&gt;k&lt;/KeyFieldName&gt;&lt;Value&gt;v&lt;/Value&gt;&lt;/Item&gt;;
    ''' object values go as an element named after the value type holding the key element followed
    ''' by the value's fields. DeserialiseXMLNodeTree reads both layouts back by looking for the key
    ''' element and, for scalars, the Value element.
    ''' </summary>
    Private Shared Sub SerialiseXMLAPIDictionaryList(DictValuesArePrimitive As Boolean, KeyFieldName As String, ByRef XML As String, Value As Object, FieldInfo As Reflection.FieldInfo)
        Dim strTemp As String = ""

        If Not Value Is Nothing Then
            Dim objAPIDictionaryList As IAPIDictionaryList = DirectCast(Value, IAPIDictionaryList)
            For lngCount As Integer = 0 To objAPIDictionaryList.Count - 1
                Dim Key As Object = objAPIDictionaryList.Keys(lngCount)
                Dim objMember As Object = objAPIDictionaryList(lngCount)
                Dim strTemp2 As String = ""
                SerialiseXMLNode(strTemp2, objMember)
                ' Entries whose value writes no text, such as an empty string, are left out, key
                ' and all.
                If strTemp2 <> "" Then
                    If DictValuesArePrimitive Then
                        strTemp &= "<Item><" & KeyFieldName & ">" & FormatXMLValueForOutput(Key) & "</" & KeyFieldName & "><Value>" & strTemp2 & "</Value></Item>"
                    Else
                        strTemp &= "<" & objMember.GetType.Name & "><" & KeyFieldName & ">" & FormatXMLValueForOutput(Key) & "</" & KeyFieldName & ">" & strTemp2 & "</" & objMember.GetType.Name & ">"
                    End If
                End If
            Next
        End If

        If strTemp <> "" Then
            XML &= "<" & FieldInfo.Name & ">" & strTemp & "</" & FieldInfo.Name & ">"
        End If
    End Sub

    ''' <summary>
    ''' Writes every array element, each wrapped in an element named after the array's element type.
    ''' A 14-element Single array gives fourteen &lt;Single&gt; elements inside the field's element.
    ''' A zero-length or Nothing array writes nothing.
    ''' </summary>
    Private Shared Sub SerialiseXMLArray(ByRef XML As String, ToSerialise As Object, FieldInfo As Reflection.FieldInfo)
        If ToSerialise Is Nothing Then Exit Sub

        Dim strNew As String = ""
        Dim lngCount As Integer = DirectCast(ToSerialise, Array).Length
        If lngCount <> 0 Then
            Dim objType As Type = ToSerialise.GetType.GetElementType()
            Dim strValueName As String = objType.Name
            Select Case Type.GetTypeCode(objType)
                Case Else
                    For lngCount2 As Integer = 0 To lngCount - 1
                        Dim strTmp As String = ""
                        ' A Nothing element writes an empty tag, which keeps the following
                        ' elements at their positions for index-based deserialising.
                        SerialiseXMLNode(strTmp, DirectCast(ToSerialise, Array)(lngCount2))
                        strNew &= "<" & strValueName & ">" & strTmp & "</" & strValueName & ">"
                    Next
                    XML &= "<" & FieldInfo.Name & ">" & strNew & "</" & FieldInfo.Name & ">"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Writes a non-empty collection with each item wrapped in an element named after the first
    ''' item's runtime type; an empty or Nothing collection writes nothing.
    ''' </summary>
    Private Shared Sub SerialiseXMLCollection(ListValuesArePrimitive As Boolean, ByRef XML As String, ToSerialise As Object, FieldInfo As Reflection.FieldInfo)
        If ToSerialise Is Nothing Then Exit Sub

        Dim strNew As String = ""
        Dim lngCount As Integer = DirectCast(ToSerialise, ICollection).Count
        If lngCount <> 0 Then
            Dim strValueName As String = DirectCast(ToSerialise, ICollection)(0).GetType.Name
            For lngCount2 As Integer = 0 To lngCount - 1
                If ListValuesArePrimitive Then
                    ' Scalar items are escaped text; object items are walked field by field.
                    strNew &= "<" & strValueName & ">" & FormatXMLValueForOutput(DirectCast(ToSerialise, ICollection)(lngCount2)) & "</" & strValueName & ">"
                Else
                    Dim strTmp As String = ""
                    SerialiseXMLNode(strTmp, DirectCast(ToSerialise, ICollection)(lngCount2))
                    strNew &= "<" & strValueName & ">" & strTmp & "</" & strValueName & ">"
                End If
            Next
            XML &= "<" & FieldInfo.Name & ">" & strNew & "</" & FieldInfo.Name & ">"
        End If
    End Sub


    ' DESERIALISING
    '===========================================================================================================
    Private Shared Sub DeserialiseXMLNodeTree(ByRef Path As String, ByRef outObject As Object, Schema As clsSchema, Nav As Xml.XPath.XPathNavigator)
        ' Fills outObject from the element children of the current node, using Path to look each
        ' child up in the schema. Unknown elements are skipped. Scalars are converted with the VB
        ' conversion function for the field's TypeCode. Dictionaries, arrays and collections are
        ' filled into the instances the field already holds, and nested objects are created when
        ' missing and then filled recursively.
        If Nav.MoveToFirstChild Then
            Do
                ' The lookup key is the parent path plus this element's name, so the UserName
                ' element under Roster\Audit looks up Roster\Audit\UserName.
                Dim lngFieldNo As Integer = Schema.IndexOf(Path & "\" & Nav.Name)
                If lngFieldNo <> -1 AndAlso Not Schema(lngFieldNo).FieldInfo Is Nothing Then
                    Dim objFieldInfo As Reflection.FieldInfo = Schema(lngFieldNo).FieldInfo
                    Select Case Type.GetTypeCode(objFieldInfo.FieldType)
                        ' Conversion failures, such as text that is not a number for an Integer
                        ' field, throw out of the whole deserialise call; SendAPIQuery turns them
                        ' into its error text.
                        Case TypeCode.Boolean : objFieldInfo.SetValue(outObject, CBool(Nav.Value))
                        Case TypeCode.Byte : objFieldInfo.SetValue(outObject, CByte(Nav.Value))
                        Case TypeCode.Char : objFieldInfo.SetValue(outObject, CChar(Nav.Value))
                        ' Dates are written in round-trip o format by FormatXMLValueForOutput, and
                        ' CDate has to parse that text back.
                        Case TypeCode.DateTime : objFieldInfo.SetValue(outObject, CDate(Nav.Value))
                        Case TypeCode.Decimal : objFieldInfo.SetValue(outObject, CDec(Nav.Value))
                        Case TypeCode.Double : objFieldInfo.SetValue(outObject, CDbl(Nav.Value))
                        Case TypeCode.Int16 : objFieldInfo.SetValue(outObject, CShort(Nav.Value))
                        Case TypeCode.Int32 : objFieldInfo.SetValue(outObject, CInt(Nav.Value))
                        Case TypeCode.Int64 : objFieldInfo.SetValue(outObject, CLng(Nav.Value))
                        Case TypeCode.SByte : objFieldInfo.SetValue(outObject, CSByte(Nav.Value))
                        Case TypeCode.Single : objFieldInfo.SetValue(outObject, CSng(Nav.Value))
                        Case TypeCode.String : objFieldInfo.SetValue(outObject, CStr(Nav.Value))
                        Case TypeCode.UInt16 : objFieldInfo.SetValue(outObject, CUShort(Nav.Value))
                        Case TypeCode.UInt32 : objFieldInfo.SetValue(outObject, CUInt(Nav.Value))
                        Case TypeCode.UInt64 : objFieldInfo.SetValue(outObject, CULng(Nav.Value))

                        Case TypeCode.Object
                            ' The dictionary is read from the existing field value, so the field
                            ' must already hold an instance, which the field initialisers of the
                            ' shown classes provide.
                            If Not objFieldInfo.FieldType.GetInterface("IAPIDictionaryList") Is Nothing Then
                                Dim strKeyFieldName As String = objFieldInfo.GetValue(outObject).KeyFieldName
                                Dim blnDictValueIsPrimitive As Boolean = Type.GetTypeCode(GenericArguments(objFieldInfo.FieldType)(1)) <> TypeCode.Object
                                Dim objKey As Object = Nothing
                                ' Clones are used so moving into child elements here does not
                                ' disturb Nav, which must stay on this element for the sibling
                                ' loop's MoveToNext.
                                Dim objNav2 As Xml.XPath.XPathNavigator = Nav.Clone
                                If objNav2.MoveToFirstChild Then
                                    Do
                                        Dim objNav3 As Xml.XPath.XPathNavigator = objNav2.Clone
                                        If objNav3.MoveToFirstChild Then
                                            Do
                                            Loop Until objNav3.Name = strKeyFieldName OrElse Not objNav3.MoveToNext()
                                            If objNav3.Name = strKeyFieldName Then objKey = objNav3.Value
                                        End If
                                        If blnDictValueIsPrimitive Then
                                            Dim objValue As Object = Nothing
                                            ' Moves back to the first child of the entry and scans
                                            ' for the Value element, since the key element may
                                            ' come before or after it.
                                            If objNav3.MoveToFirst Then
                                                Do
                                                Loop Until objNav3.Name = "Value" OrElse Not objNav3.MoveToNext
                                                If objNav3.Name = "Value" Then objValue = objNav3.Value
                                            End If
                                            ' Assigning through the dictionary's default property
                                            ' adds the key or replaces its value.
                                            objFieldInfo.GetValue(outObject)(objKey) = objValue
                                        Else
                                            ' Object-valued entries are looked up under the field
                                            ' path plus the entry element's name, which must equal
                                            ' the value type's name, for example
                                            ' Roster\Days\RosterDay.
                                            Dim strPath As String = Path & "\" & Nav.Name & "\" & objNav2.Name
                                            Dim objValueParent As Object = objFieldInfo.GetValue(outObject)
                                            ' Reading a missing key through APIDictionaryList's
                                            ' default property creates and stores a new default
                                            ' value, so this returns an object ready to fill.
                                            Dim objValue As Object = objValueParent(objKey)
                                            DeserialiseXMLNodeTree(strPath, objValue, Schema, objNav2.Clone())
                                            objValueParent(objKey) = objValue
                                        End If
                                    Loop Until Not objNav2.MoveToNext
                                End If
                            ElseIf objFieldInfo.FieldType.IsArray Then
                                ' Arrays are filled in place by index, so the field must already
                                ' hold an array with at least as many slots as the XML has
                                ' elements; ManualMins is declared with 14.
                                Dim blnValueIsPrimitive As Boolean = Type.GetTypeCode(objFieldInfo.FieldType.GetElementType) <> TypeCode.Object
                                Dim objConstructor As Reflection.ConstructorInfo = Nothing
                                If Not blnValueIsPrimitive Then
                                    objConstructor = objFieldInfo.FieldType.GetElementType.GetConstructor(System.Type.EmptyTypes)
                                End If
                                Dim objNav2 As Xml.XPath.XPathNavigator = Nav.Clone
                                Dim lngIndex As Integer = 0
                                If objNav2.MoveToFirstChild Then
                                    Do
                                        If blnValueIsPrimitive Then
                                            objFieldInfo.GetValue(outObject)(lngIndex) = objNav2.Value
                                        Else
                                            ' Object elements need a public parameterless
                                            ' constructor to be created here; the check fails only
                                            ' when an element actually needs one.
                                            If objConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & objNav2.Name & "' as it does not have a parameterless constructor.")
                                            Dim objValue As Object = objConstructor.Invoke(Nothing)
                                            objFieldInfo.GetValue(outObject)(lngIndex) = objValue
                                            Dim strPath As String = Path & "\" & Nav.Name & "\" & objNav2.Name
                                            DeserialiseXMLNodeTree(strPath, objValue, Schema, objNav2.Clone())
                                        End If
                                        lngIndex += 1
                                    Loop Until Not objNav2.MoveToNext
                                End If
                            ElseIf Not objFieldInfo.FieldType.GetInterface("ICollection") Is Nothing Then
                                ' Collections are appended to, not cleared, so any items the field
                                ' already holds remain ahead of the deserialised ones.
                                Dim blnListValueIsPrimitive As Boolean = Type.GetTypeCode(GenericArguments(objFieldInfo.FieldType)(0)) <> TypeCode.Object
                                Dim objConstructor As Reflection.ConstructorInfo = Nothing
                                If Not blnListValueIsPrimitive Then
                                    objConstructor = GenericArguments(objFieldInfo.FieldType)(0).GetConstructor(System.Type.EmptyTypes)
                                End If
                                Dim objNav2 As Xml.XPath.XPathNavigator = Nav.Clone
                                If objNav2.MoveToFirstChild Then
                                    Do
                                        If blnListValueIsPrimitive Then
                                            ' Scalar items are added as the element's raw text.
                                            objFieldInfo.GetValue(outObject).Add(objNav2.Value)
                                        Else
                                            If objConstructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & objNav2.Name & "' as it does not have a parameterless constructor.")
                                            Dim objValue As Object = objConstructor.Invoke(Nothing)
                                            objFieldInfo.GetValue(outObject).Add(objValue)
                                            Dim strPath As String = Path & "\" & Nav.Name & "\" & objNav2.Name
                                            DeserialiseXMLNodeTree(strPath, objValue, Schema, objNav2.Clone())
                                        End If
                                    Loop Until Not objNav2.MoveToNext
                                End If
                            Else
                                ' A nested object is created only when the field is Nothing;
                                ' otherwise the existing instance, with its initialised values, is
                                ' filled in place.
                                If objFieldInfo.GetValue(outObject) Is Nothing Then
                                    objFieldInfo.SetValue(outObject, Activator.CreateInstance(objFieldInfo.FieldType))
                                End If
                                Dim strPath As String = Path & "\" & Nav.Name
                                Dim objValue As Object = objFieldInfo.GetValue(outObject)
                                ' The recursion receives a clone of this element's navigator and
                                ' its path, so its children resolve to paths such as
                                ' Roster\Audit\UserName.
                                DeserialiseXMLNodeTree(strPath, objValue, Schema, Nav.Clone())
                            End If

                        ' TypeCodes not handled above, such as DBNull or Empty, have no conversion
                        ' and stop deserialising.
                        Case Else : Throw New Exception("Unexpected TypeCode: " & CInt(Type.GetTypeCode(Schema(lngFieldNo).FieldInfo.FieldType)))
                    End Select
                    objFieldInfo = Nothing
                End If
            Loop Until Not Nav.MoveToNext
        End If
    End Sub

    Private Shared Function FormatXMLValueForOutput(Value As Object) As String
        ' Returns the value in a form ready to be placed into an XML string.
        ' In other words, certain characters are a problem and must be escaped.
        If Value Is Nothing Then
            If TypeOf Value Is Boolean Then
                Return "false"
            ElseIf TypeOf Value Is Date Then
                Return Now.ToString("o")
            ElseIf TypeOf Value Is String Then
                Return ""
            Else
                Return "0"
            End If
        Else
            If TypeOf Value Is Boolean Then
                ' CStr gives True or False, which are lowered to true or false.
                Return CStr(Value).ToLower
            ElseIf TypeOf Value Is Date Then
                ' The o format writes the full date and time, including fractional seconds and any
                ' time-zone offset.
                Return CDate(Value).ToString("o")
            Else
                ' & is replaced first so the entities added by the later replacements are not
                ' escaped again; < becomes &lt;, not &amp;lt;.
                Return CStr(Value).Replace("&", "&amp;").Replace("""", "&quot;").Replace("'", "&apos;").Replace("<", "&lt;").Replace(">", "&gt;")
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the schema for one type by recursion: each serialisable field gets an entry under
    ''' Path\FieldName, and object-typed fields add entries for their contents. ID-list members also
    ''' get entries for the private ID fields of their APIIDListMember base, dictionaries, arrays
    ''' and collections get entries under Path\FieldName\ItemTypeName, and plain nested objects
    ''' under Path\FieldName. The shape mirrors the element layout the serialiser writes.
    ''' </summary>
    Private Shared Sub GetNodeSchema(ByRef Path As String, ByRef outSchema As clsSchema, Type As System.Type)
        ' Walking a BaseType can reach Nothing, for example above Object, and that ends the
        ' branch.
        If Type Is Nothing Then Exit Sub

        Dim objFlags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each objField As Reflection.FieldInfo In Type.GetFields(objFlags)
            ' Fields marked APINonSerialised get no schema entry, so matching elements in a reply
            ' are ignored.
            If objField.GetCustomAttributes(GetType(APINonSerialisedAttribute), False).Count = 0 Then
                outSchema.Add(New clsSchema.Item(Path & "\" & objField.Name, Type.GetField(objField.Name, objFlags)))

                If Type.GetTypeCode(objField.FieldType) = TypeCode.Object Then
                    If Not objField.FieldType.BaseType Is Nothing AndAlso objField.FieldType.BaseType.Name = "APIIDList" Then
                        ' Applies when the field's type has a base class named APIIDList; that
                        ' base's private mlAPI_ID counter is then given an entry so it can be
                        ' restored from the reply.
                        outSchema.Add(New clsSchema.Item(Path & "\" & objField.Name & "\mlNextAPI_ID", objField.FieldType.BaseType.GetField("mlNextAPI_ID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)))
                        Dim objItemType As System.Type = objField.FieldType.GetGenericArguments()(0)
                        If Type.GetTypeCode(objItemType) = TypeCode.Object Then
                            ' The base type is walked first because GetFields on the item type
                            ' does not return private fields declared in its base.
                            GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType.BaseType)
                            GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType)
                        End If

                    ElseIf Not objField.FieldType.GetInterface("IAPIDictionaryList") Is Nothing Then
                        ' Index 1 is the dictionary's value type; scalar values need no entries
                        ' below the field, because the key and Value elements are read directly.
                        Dim objItemType As System.Type = GenericArguments(objField.FieldType)(1)
                        If Type.GetTypeCode(objItemType) = TypeCode.Object Then
                            GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType)
                        End If

                    ElseIf objField.FieldType.IsArray Then
                        ' Scalar array elements need no entries; they are written by index
                        ' straight from the element text.
                        Dim objItemType As System.Type = objField.FieldType.GetElementType
                        If Type.GetTypeCode(objItemType) = TypeCode.Object Then
                            GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType)
                        End If

                    ElseIf Not objField.FieldType.GetInterface("ICollection") Is Nothing Then
                        Dim objItemType As System.Type = GenericArguments(objField.FieldType)(0)
                        If Type.GetTypeCode(objItemType) = TypeCode.Object Then
                            ' An item type deriving from APIIDListMember gets entries for mlAPI_ID
                            ' and mbAPI_Deleted under the item path, matching the element names
                            ' SerialiseXMLAPIIDList writes.
                            If Not objItemType.BaseType Is Nothing AndAlso objItemType.BaseType.Name = "APIIDListMember" Then
                                GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType.BaseType)
                            End If
                            GetNodeSchema(Path & "\" & objField.Name & "\" & objItemType.Name, outSchema, objItemType)
                        End If

                    Else
                        outSchema.Add(New clsSchema.Item(Path & "\" & objField.Name, Type.GetField(objField.Name, objFlags)))
                        ' A plain nested object's fields are registered one level deeper, such as
                        ' Roster\Audit\UserName under the Audit field.
                        GetNodeSchema(Path & "\" & objField.Name, outSchema, objField.FieldType)
                    End If
                End If
            End If
        Next
    End Sub

    Private Shared Function GenericArguments(ForType As Type) As Type()
        ' A type deriving directly from Object supplies its own generic arguments, such as String
        ' for List(Of String); otherwise its base class's are used, so DayList gives Date and
        ' RosterDay from APIDictionaryList(Of Date, RosterDay). Only one level of inheritance is
        ' looked through.
        If ForType.BaseType.Name = "Object" Then
            Return ForType.GetGenericArguments()
        Else
            Return ForType.BaseType.GetGenericArguments()
        End If
    End Function


    ' COMMON DATA TYPES
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Query
        ''' <summary>
        ''' Named string parameters sent as the request body; the server side reads the action from
        ''' the endpoint and these name/value pairs.
        ''' </summary>
        Public Parameters As New List(Of QueryParameter)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray Parameters() As String)
            ' Arguments are read as name/value pairs: five strings make two parameters from
            ' indices 0-1 and 2-3, and the fifth is dropped; fewer than two make none.
            For lngCount As Integer = 1 To Parameters.Count - 1 Step 2
                Me.Parameters.Add(New QueryParameter(Parameters(lngCount - 1), Parameters(lngCount)))
            Next
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class QueryParameter
        ''' <summary>
        ''' Both members are plain strings, so numbers and dates are converted to text before they
        ''' reach here.
        ''' </summary>
        Public Name As String
        Public Value As String

        Public Sub New()
        End Sub

        Public Sub New(Name As String, Value As String)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Result
        ''' <summary>
        ''' Start out empty so the update methods can read Count even when a reply has no Errors or
        ''' Warnings element; deserialising appends each &lt;String&gt; child to them.
        ''' </summary>
        Public Errors As New List(Of String)
        Public Warnings As New List(Of String)
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Audit
        ''' <summary>
        ''' Fields marked APIChange are the only ones GetXMLDiff compares and sends; these five
        ''' travel with any roster update that changes them.
        ''' </summary>
        <APIChange> Public Server As String = ""
        <APIChange> Public LocalUser As String = ""
        <APIChange> Public UserName As String = ""
        <APIChange> Public UserDesc As String = ""
        <APIChange> Public Location As String = ""
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptionalBoolean
        ''' <summary>
        ''' Set says whether Value is meant to apply; both fields are compared separately, so
        ''' changing either one sends it.
        ''' </summary>
        <APIChange> Public [Set] As Boolean
        <APIChange> Public Value As Boolean
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptionalBooleanAndSingle
        ''' <summary>
        ''' Carries one flag and two values, each diffed and sent on its own.
        ''' </summary>
        <APIChange> Public [Set] As Boolean
        <APIChange> Public BooleanValue As Boolean
        <APIChange> Public SingleValue As Single
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptionalString
        <APIChange> Public [Set] As Boolean
        <APIChange> Public Value As String
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptionalSingle
        <APIChange> Public [Set] As Boolean
        <APIChange> Public Value As Single
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptionalDate
        <APIChange> Public [Set] As Boolean
        <APIChange> Public Value As Date
    End Class


    ' ROSTERLIST CLASSES
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class RosterList

        ''' <summary>
        ''' Filled by the deserialiser through this private field, so a reply has to place its
        ''' Roster entries under an mItems element, giving schema paths such as
        ''' RosterList\mItems\Roster\SoftwareVersion.
        ''' </summary>
        Private mItems As New List(Of Roster)

        Default Public ReadOnly Property Item(Index As Integer) As Roster
            Get
                ' Read-only from outside; entries come only from a deserialised reply.
                Return mItems(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class


    ' ROSTER CLASS
    '===========================================================================================================
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum RosterType
        ROSTER
        TEMPLATE
        ROTATING
    End Enum

    ''' <summary>
    ''' The private fields have no APIChange attribute: they are serialised and restored, so they
    ''' survive the copy made for editing, but they are never sent in an update.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Roster
        <APIChange> Public SoftwareVersion As String = ""
        Private mtStartDate As Date
        Private mtEndDate As Date
        Private mType As RosterType
        Private msTemplateName As String = ""
        Private miRotationWeek As Integer
        Private mbPublished As Boolean
        ''' <summary>
        ''' Compared by position, so any reorder or length change resends the whole order.
        ''' </summary>
        <APIChange> Public StaffCodeOrder As New List(Of String)
        <APIChange> Public BudgetWages As Single = 0.0
        ''' <summary>
        ''' Days are keyed by date and diffed per key, so only days that changed are sent.
        ''' </summary>
        <APIChange> Public Days As New DayList
        <APIChange> Public Audit As New Audit

        Public Sub New()
        End Sub

        Public Sub New(ByVal StartDate As Date)
            ' Only this constructor sets the start date; otherwise it comes from a deserialised
            ' reply.
            mtStartDate = StartDate
        End Sub

        Public ReadOnly Property StartDate As Date
            Get
                Return mtStartDate
            End Get
        End Property

        Public ReadOnly Property EndDate As Date
            Get
                Return mtEndDate
            End Get
        End Property

        Public ReadOnly Property Type As RosterType
            Get
                Return mType
            End Get
        End Property

        Public ReadOnly Property TemplateName As String
            Get
                Return msTemplateName
            End Get
        End Property

        Public ReadOnly Property RotationWeek As Integer
            Get
                Return miRotationWeek
            End Get
        End Property

        Public ReadOnly Property Published As Boolean
            Get
                Return mbPublished
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Dictionary of RosterDay values keyed by date, using Date as the key element name in the XML.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DayList
        Inherits APIDictionaryList(Of Date, RosterDay)

        Public Sub New()
            ' The key field name selects the Date element as each entry's key on deserialising and
            ' names it when writing.
            MyBase.New("Date")
        End Sub

        Default Public Shadows Property Item(key As Date) As RosterDay
            Get
                ' The key goes through ToShortDateString and back through CDate, which drops the
                ' time of day, so keys for the same date at different times reach the same entry.
                Return MyBase.Item(CDate(key.ToShortDateString))
            End Get
            Set(value As RosterDay)
                MyBase.Item(CDate(key.ToShortDateString)) = value
            End Set
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class RosterDay
        <APIChange> Public Published As Boolean
        ''' <summary>
        ''' Shifts are matched by API_ID in the diff, so changing one shift sends only that shift.
        ''' </summary>
        <APIChange> Public Shifts As New APIIDList(Of Shift)
        ''' <summary>
        ''' Department information is a dictionary keyed by department name, diffed per department.
        ''' </summary>
        <APIChange> Public DepartmentInfo As New APIDictionaryList(Of String, DeptInfo)("Department")
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DeptInfo
        ''' <summary>
        ''' Every field here is marked APIChange, so each changed value is sent individually under
        ''' its department.
        ''' </summary>
        <APIChange> Public ProjectedSales As Single = 0.0
        <APIChange> Public OverrideActualSales As Single = 0.0
        <APIChange> Public Notes As String = ""
        <APIChange> Public ChildCount As Integer = 0
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Shift
        Inherits APIIDListMember

        ''' <summary>
        ''' StaffCode is the shift's only changeable identity field; the name fields below are
        ''' private and never sent.
        ''' </summary>
        <APIChange> Public StaffCode As String = ""
        Private msFirstName As String = ""
        Private msSurname As String = ""
        ''' <summary>
        ''' A group list: when any split changes, all of that split's fields are resent rather than
        ''' only the changed one.
        ''' </summary>
        <APIChange> Public Splits As New APIIDGroupList(Of Split)
        <APIChange> Public EndOfShiftType As ShiftEndType

        Public ReadOnly Property FirstName As String
            Get
                Return msFirstName
            End Get
        End Property

        Public ReadOnly Property Surname As String
            Get
                Return msSurname
            End Get
        End Property
    End Class

    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Enum ShiftEndType
        NORMAL
        UNTIL_CLOSE
        UNTIL_REQUIRED
        FROM_OPEN
        FROM_OPEN_UNTIL_CLOSE
        FROM_OPEN_UNTIL_REQUIRED
        FIRST_PATIENT
        FIRST_PATIENT_UNTIL_CLOSE
        FIRST_PATIENT_UNTIL_REQUIRED
    End Enum

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags> Public Enum enmBreakPrinting
        PRINT_BREAK_HOURS = 0
        PRINT_BREAK_TIMES = 1
        DO_NOT_PRINT_BREAKS = 2
    End Enum

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Split
        Inherits APIIDListMember

        ''' <summary>
        ''' All split fields are marked APIChange, and because splits sit in a group list they are
        ''' always sent together when any of them changes.
        ''' </summary>
        <APIChange> Public StartTime As Date
        <APIChange> Public EndTime As Date
        <APIChange> Public Department As String = ""
        <APIChange> Public Role As String = ""
        <APIChange> Public EndShiftType As ShiftEndType
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ServerStaffList
        ''' <summary>
        ''' Filled by deserialising through this private list, the same as the other read-only list
        ''' wrappers.
        ''' </summary>
        Private mItems As New List(Of ServerStaffListItem)

        Default Public ReadOnly Property Item(Index As Integer) As ServerStaffListItem
            Get
                Return mItems(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ServerStaffListItem
        ''' <summary>
        ''' None of these fields carry APIChange; this type is only read from replies.
        ''' </summary>
        Public Store As String = ""
        Public StoreName As String = ""
        Public BookableRoles As New List(Of Bookable)
        Public StaffList As New StaffList
        Public AccrualList As New AccrualList
        Public LeaveDTAXML As String = ""
        Public SplitBrkDifferential As Integer
        Public BreakPrint As enmBreakPrinting
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PortalStoreHeaderList
        ''' <summary>
        ''' Read-only list filled from a reply's mItems element, one entry per store.
        ''' </summary>
        Private mItems As New List(Of PortalStoreHeaderListItem)

        Default Public ReadOnly Property Item(Index As Integer) As PortalStoreHeaderListItem
            Get
                Return mItems(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PortalStoreHeaderListItem
        Public Store As String = ""
        Public StoreName As String = ""
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PortalStoreDetail
        ''' <summary>
        ''' Reply shape for a single store: staff, accrual balances and role lists, all filled by
        ''' deserialising only.
        ''' </summary>
        Public StaffList As New StaffList
        Public AccrualList As New AccrualList
        Public LeaveDTAXML As String = ""
        Public BookableRoles As New List(Of Bookable)
        Public SplitBrkDifferential As Integer
        Public BreakPrint As enmBreakPrinting
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualList
        ''' <summary>
        ''' Marked APIChange, but as a plain List it is compared by position in a diff.
        ''' </summary>
        <APIChange> Public Items As New List(Of AccrualListItem)
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualListItem
        ''' <summary>
        ''' Balances are a plain list of objects, each walked field by field when deserialised.
        ''' </summary>
        Public StaffCode As String
        Public Balances As New List(Of Balance)
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Balance
        Public Accrual As String
        Public c As Single
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Bookable
        ''' <summary>
        ''' Roles is a list of plain strings, so items are read from the element text.
        ''' </summary>
        Public PayGroup As String = ""
        Public Roles As New List(Of String)
    End Class


    ' STAFFLIST CLASS
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class StaffList
        ''' <summary>
        ''' Staff members in a plain list; a diff of this list would compare positions and resend
        ''' the whole list on any change.
        ''' </summary>
        <APIChange> Public Items As New List(Of StaffListItem)
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class StaffListItem
        ''' <summary>
        ''' Private and without APIChange, so the code is restored from replies and kept in edited
        ''' copies but never sent.
        ''' </summary>
        Private msCode As String
        <APIChange> Public FirstName As String = ""
        <APIChange> Public Surname As String = ""
        ''' <summary>
        ''' Each date is wrapped with a Set flag, so a date that is not set can be told apart from
        ''' one that is.
        ''' </summary>
        <APIChange> Public DOB As New OptionalDate
        <APIChange> Public StartDate As New OptionalDate
        <APIChange> Public TerminationDate As New OptionalDate
        <APIChange> Public ExternalPayrollCode As String = ""
        ''' <summary>
        ''' APIList fields diff item by item with add and del markers rather than being resent in
        ''' full.
        ''' </summary>
        <APIChange> Public Sites As New APIList(Of String) 'Stores
        <APIChange> Public PayGroup As String = ""
        <APIChange> Public PayLevel As String = ""
        <APIChange> Public BaseHourlyRate As Single
        <APIChange> Public FixedHours As Single
        <APIChange> Public HideOnTimesheet As Boolean
        <APIChange> Public HideOnReports As Boolean
        <APIChange> Public IsContractor As Boolean
        <APIChange> Public AutoPay As Boolean
        <APIChange> Public IsNonPayroll As Boolean
        <APIChange> Public ExternalPayrollLoc As String = ""
        <APIChange> Public UseManualMins As Boolean
        ''' <summary>
        ''' Fourteen elements (indices 0 to 13); deserialising writes into this existing array by
        ''' index, so a reply must not carry more than 14 values, and a diff compares it position by
        ''' position.
        ''' </summary>
        <APIChange> Public ManualMins(13) As Single
        <APIChange> Public CostCentre As String = ""
        ''' <summary>
        ''' Keyed by the Column element, with AltRate objects as values, so each column's rate is
        ''' diffed separately.
        ''' </summary>
        <APIChange> Public AltRates As New AltRates
        ''' <summary>
        ''' Keyed by the Name element with Single values, written in the Item/Value layout.
        ''' </summary>
        <APIChange> Public DefaultAllows As New DefaultAllows
        <APIChange> Public NotAllowed As New APIList(Of String)
        ''' <summary>
        ''' Nested object of optional values; only those fields whose Set or value changed are sent.
        ''' </summary>
        <APIChange> Public CentralOverrides As New CentralOverrides
        <APIChange> Public Password As String = ""
        <APIChange> Public KeyTagID As Integer
        <APIChange> Public DispName As String = ""
        <APIChange> Public Email As String = ""
        <APIChange> Public MobileNo As String = ""
        <APIChange> Public HideOnClockList As Boolean
        <APIChange> Public ClockWithPassword As Boolean
        <APIChange> Public HideOnPrintedRoster As Boolean
        <APIChange> Public ExcludeFromBudget As Boolean
        <APIChange> Public AlwaysShowOnEOD As Boolean
        <APIChange> Public Departments As New APIList(Of String)
        <APIChange> Public RateLastTS As Single
        ''' <summary>
        ''' Integers in an APIList; items are matched by value, so duplicates pair one to one.
        ''' </summary>
        <APIChange> Public LocIDs As New APIList(Of Integer)
        <APIChange> Public AllowMobileClock As Boolean
        <APIChange> Public MobileClockUsername As String = ""
        <APIChange> Public MobileClockPassword As String = ""
        <APIChange> Public HideFromNonAdminUsers As Boolean
        <APIChange> Public LimitHours As New OptionalSingle
        <APIChange> Public LengthofWorkDayForLeave As Single = 0.0
        <APIChange> Public UseLogBook As Boolean

        Public ReadOnly Property Code As String
            Get
                ' Read-only; its value comes only from deserialising the private field.
                Return msCode
            End Get
        End Property
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class CentralOverrides
        ''' <summary>
        ''' Each override pairs a Set flag with a value, letting an update distinguish clearing an
        ''' override from changing its value.
        ''' </summary>
        <APIChange> Public ExcludeFromBudget As New OptionalBoolean
        <APIChange> Public HideFromNonAdminUsers As New OptionalBoolean
        <APIChange> Public Email As New OptionalString
        <APIChange> Public HideOnClockList As New OptionalBoolean
        <APIChange> Public LimitHours As New OptionalBooleanAndSingle
    End Class

    ' ALTRATES CLASS - DOES NOT FIT AT ALL ANYWHERE ELSE BUT HERE
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AltRates
        Inherits APIDictionaryList(Of String, AltRate)

        ''' <summary>
        ''' The key element for this dictionary is Column; each entry's value is an AltRate object.
        ''' </summary>
        Public Sub New()
            MyBase.New("Column")
        End Sub
    End Class

    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AltRate
        ''' <summary>
        ''' Both fields are diffed separately within their column's entry.
        ''' </summary>
        <APIChange> Public Rate As Single
        <APIChange> Public PayrollCode As String = ""
    End Class


    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DefaultAllows
        Inherits APIDictionaryList(Of String, Single)

        Public Sub New()
            ' Values here are Single scalars, keyed by the Name element, so they are written and
            ' read with a Key/Value or Item/Value layout.
            MyBase.New("Name")
        End Sub
    End Class


    ' STORE CLASS
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Store
        ''' <summary>
        ''' Reply-only shape; nothing here is marked for the diff.
        ''' </summary>
        Public FullName As String = ""
        Public FortnightlyRoster As Boolean
        Public FortnightlyTimesheet As Boolean
    End Class


    ' GENERIC CLASSES AND ATTRIBUTES
    '===========================================================================================================
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APIIDListMember
        ''' <summary>
        ''' mlAPI_ID and mbAPI_Deleted are restored from the reply's mlAPI_ID and mbAPI_Deleted
        ''' elements through the schema; an ID of 0 marks a member the server has not seen yet,
        ''' which the diff sends with a temporary negative ID. NonSerialized concerns only the
        ''' framework's own serialisers; this class's XML code checks only APINonSerialised.
        ''' </summary>
        <NonSerialized()> Private mlAPI_ID As Long
        <NonSerialized()> Private mbAPI_Deleted As Boolean

        Public ReadOnly Property API_ID As Long
            Get
                ' Read-only in code; only deserialising sets it.
                Return mlAPI_ID
            End Get
        End Property

        Public ReadOnly Property API_Deleted As Boolean
            Get
                Return mbAPI_Deleted
            End Get
        End Property
    End Class

    ''' <summary>
    ''' List of members that derive from APIIDListMember; the IAPIIDList marker makes the diff match
    ''' members by API_ID, sending only changed fields of each member.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APIIDList(Of T)
        Implements ICollection, IAPIIDList

        Private mItems As New List(Of T)

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public Sub Add(ToAdd As T)
            ' The check is made on the instance, so Nothing fails it and is rejected with the same
            ' exception as a wrong type.
            If TypeOf ToAdd Is APIIDListMember Then
                mItems.Add(ToAdd)
            Else
                Throw New Exception("Class " & GetType(T).Name & " must inherit APIIDListMember in order to be added to an APIIDList(Of " & GetType(T).Name & ").")
            End If
        End Sub

        Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Public Sub RemoveAt(Index As Integer)
            mItems.RemoveAt(Index)
        End Sub

        Public Function IndexOf(ByVal item As T) As Integer
            Return mItems.IndexOf(item)
        End Function

        Public Sub Remove(ByVal item As T)
            mItems.Remove(item)
        End Sub

        ''' <summary>
        ''' Count and indexing are what the diff and serialiser use; they reach members through
        ''' ICollection and the default property.
        ''' </summary>
        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                ' Returns Nothing rather than a lock object, as IsSynchronized is False.
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Sub Sort()
            ' Sorting changes position only; the diff matches by API_ID, so a reorder alone sends
            ' nothing.
            mItems.Sort()
        End Sub

        Public Sub Sort(ByVal comparer As IComparer(Of T))
            mItems.Sort(comparer)
        End Sub

        Public Sub Sort(ByVal comparison As Comparison(Of T))
            mItems.Sort(comparison)
        End Sub

        Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of T))
            mItems.Sort(index, count, comparer)
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal item As T)
            mItems.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' Same storage as APIIDList, but the IAPIIDGroupList marker makes the diff resend every
    ''' APIChange field of any member that changed.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APIIDGroupList(Of T)
        Implements ICollection, IAPIIDGroupList

        Private mItems As New List(Of T)

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public Sub Add(ToAdd As T)
            ' Members must derive from APIIDListMember so the diff and serialiser can read API_ID;
            ' Nothing is rejected too.
            If TypeOf ToAdd Is APIIDListMember Then
                mItems.Add(ToAdd)
            Else
                Throw New Exception("Class " & GetType(T).Name & " must inherit APIIDListMember in order to be added to an APIIDGroupList(Of " & GetType(T).Name & ").")
            End If
        End Sub

        Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Public Sub RemoveAt(Index As Integer)
            mItems.RemoveAt(Index)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Sub Sort()
            mItems.Sort()
        End Sub

        Public Sub Sort(ByVal comparer As IComparer(Of T))
            mItems.Sort(comparer)
        End Sub

        Public Sub Sort(ByVal comparison As Comparison(Of T))
            mItems.Sort(comparison)
        End Sub

        Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of T))
            mItems.Sort(index, count, comparer)
        End Sub

        Public Sub Insert(ByVal index As Integer, ByVal item As T)
            mItems.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' Index-based access over Object that lets ProcessAPIList read and compare items without
    ''' knowing the list's element type.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Interface IAPIList
        ReadOnly Property Count As Integer
        ReadOnly Property LastIndexOf(item As Object) As Integer
        Sub Add(item As Object)
        Sub RemoveAt(index As Integer)
        Sub Insert(index As Integer, item As Object)
        Default Property Item(index As Integer) As Object
    End Interface

    ' Markers only: the diff and the serialiser test for the ID list types with TypeOf.
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Interface IAPIIDList
    End Interface

    ''' <summary>
    ''' Marker only: ProcessDiffNode and SerialiseXMLNode test for it to pick group handling.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Interface IAPIIDGroupList
    End Interface

    ''' <summary>
    ''' List of scalar values, diffed item by item with add and del markers; serialised as its
    ''' private mItems list and restored the same way.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APIList(Of T)
        Implements IAPIList

        Private mItems As New List(Of T)

        Public Sub Add(item As Object) Implements IAPIList.Add
            ' Only values with a scalar TypeCode are accepted, and a Nothing item fails on GetType
            ' before the check; Insert and the Item setter make no such check.
            If Type.GetTypeCode(item.GetType) = TypeCode.Object Then Throw New Exception("Class " & GetType(T).Name & " must be a basic data type in order to be added to an APIList.")
            mItems.Add(CType(item, T))
        End Sub

        Public Sub Remove(item As T)
            mItems.Remove(item)
        End Sub

        Public Sub RemoveAt(index As Integer) Implements IAPIList.RemoveAt
            mItems.RemoveAt(index)
        End Sub

        Public Sub Insert(index As Integer, item As Object) Implements IAPIList.Insert
            mItems.Insert(index, CType(item, T))
        End Sub

        Public Function IndexOf(item As T)
            Return mItems.IndexOf(item)
        End Function

        Public ReadOnly Property LastIndexOf(item As Object) As Integer Implements IAPIList.LastIndexOf
            Get
                ' CType converts the Object argument to T before searching, so an argument that
                ' cannot convert throws rather than returning -1.
                Return mItems.LastIndexOf(CType(item, T))
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public ReadOnly Property Contains(item As T) As Boolean
            Get
                Return mItems.Contains(item)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements IAPIList.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public Property Item(index As Integer) As Object Implements IAPIList.Item
            Get
                Return mItems(index)
            End Get
            Set(value As Object)
                ' The value is converted to T; a value that cannot convert throws.
                mItems(index) = CType(value, T)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Position-based access over keys and values, used by the diff and serialiser to walk any
    ''' APIDictionaryList without knowing its generic types.
    ''' </summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Interface IAPIDictionaryList
        ReadOnly Property KeyFieldName As String
        ReadOnly Property Count As Integer
        Default ReadOnly Property Values(index As Integer) As Object
        ReadOnly Property Keys(index As Integer) As Object
        ReadOnly Property ContainsKey(key As Object) As Boolean
        ReadOnly Property ContainsValue(checkvalue As Object) As Boolean
    End Interface

    ''' <summary>
    ''' Dictionary with a named key element, used for keyed data such as days by date or allowances
    ''' by name. The key field name tells the serialiser, diff and deserialiser which element holds
    ''' each entry's key. Reading a missing key creates and stores a default value.
    ''' </summary>
    <Serializable, System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class APIDictionaryList(Of TKey, TValue)
        Implements IAPIDictionaryList

        Private mItems As New Dictionary(Of TKey, TValue)
        Private msKeyFieldName As String = ""

        ''' <summary>
        ''' Leaves the key field name empty; derived classes in this code call the named constructor
        ''' instead.
        ''' </summary>
        Protected Friend Sub New()
        End Sub

        Public Sub New(KeyFieldName As String)
            msKeyFieldName = KeyFieldName
        End Sub

        Public ReadOnly Property KeyFieldName As String Implements IAPIDictionaryList.KeyFieldName
            Get
                Return msKeyFieldName
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements IAPIDictionaryList.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property Values(index As Integer) As Object Implements IAPIDictionaryList.Values
            Get
                ' Walks the dictionary's enumeration to the given position, so each call costs
                ' time in proportion to the index and a full pass is quadratic; an index past the
                ' end returns the default value.
                Return mItems.ElementAtOrDefault(index).Value
            End Get
        End Property

        Public ReadOnly Property Keys(index As Integer) As Object Implements IAPIDictionaryList.Keys
            Get
                ' Uses the same enumeration order as Values, so equal indices refer to the same
                ' entry while the dictionary is unchanged; an index past the end returns the
                ' default key.
                Return mItems.ElementAtOrDefault(index).Key
            End Get
        End Property

        Public ReadOnly Property ContainsKey(key As Object) As Boolean Implements IAPIDictionaryList.ContainsKey
            Get
                ' The key is converted to TKey before the lookup, so an argument that cannot
                ' convert throws.
                Return mItems.ContainsKey(CType(key, TKey))
            End Get
        End Property

        Public ReadOnly Property ContainsValue(checkvalue As Object) As Boolean Implements IAPIDictionaryList.ContainsValue
            Get
                Return mItems.ContainsValue(CType(checkvalue, TValue))
            End Get
        End Property

        Default Public Property Item(key As TKey) As TValue
            Get
                If mItems.ContainsKey(key) Then
                    Return mItems(key)
                Else
                    ' Reading a missing key adds it: Activator creates a new instance for a class
                    ' value, which needs a parameterless constructor, and zero for a Single, so
                    ' Count rises by one. The deserialiser relies on this to get an object to
                    ' fill.
                    Dim objValue As TValue = Activator.CreateInstance(Of TValue)()
                    mItems.Add(key, objValue)
                    Return mItems(key)
                End If
            End Get
            Set(value As TValue)
                If mItems.ContainsKey(key) Then
                    mItems(key) = value
                Else
                    ' Setting a missing key adds it rather than failing, unlike a plain Dictionary
                    ' indexer used with Add.
                    mItems.Add(key, value)
                End If
            End Set
        End Property

        Public Sub Remove(key As TKey)
            ' Removing a missing key does nothing.
            mItems.Remove(key)
        End Sub

        Public Sub Clear()
            mItems.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Fields marked with this are skipped by SerialiseXMLNode and left out of the schema, so they
    ''' are neither written nor read back.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> Public Class APINonSerialisedAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks the fields GetXMLDiff compares and sends; unmarked fields, public or private, never
    ''' appear in an update.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)> Public Class APIChangeAttribute
        Inherits Attribute
    End Class

    ' Only use this on a scalar field to indicate that while this field is in scope for both writing and reading (i.e. not non-serialised / read-only),
    ' it is only writable when another field represented by a CB (change boolean) variable is set to True.
    <AttributeUsage(AttributeTargets.All)> Public Class APIGroupChangeAttribute
        Inherits Attribute
    End Class

End Class
