' Wraps single member calls behind Object-typed parameters: each helper casts its arguments to a
' concrete type (settings site lists, the access object, DataTable parts, rosters, controls) and
' returns one property, count, lookup or call result. The Invoke helpers hand their arguments to
' the Visual Basic late binder. The data helpers are meant to be chained, for example GetRows,
' GetRowEnumerator, MoveNextItem and GetCurrentItem to walk rows, or CreateRow then AddRow to
' append one. PageIndex is a record of public fields; its constructor derives PayGroupBatch and
' FilePath from the GarviDex site settings and LoadSportalValues when the caller leaves them
' empty.
Imports ObsaTo.Core

Namespace CompilerShims
Partial Module RosterHelpers

    ''' <summary>
    ''' Like most helpers here, this uses DirectCast, so an argument of another runtime type raises
    ''' InvalidCastException instead of being converted, and a Nothing argument passes the cast and
    ''' then fails on Count with NullReferenceException.
    ''' </summary>
    Friend Function CountSites(ByVal sites As Object) As Integer
        Return DirectCast(sites, List(Of WelroDex.clGarviDexSettings.clSite)).Count
    End Function

    ''' <summary>
    ''' Counts clAccess.Site entries, a different list type from the settings sites counted by
    ''' CountSites, so passing the settings list here fails the cast.
    ''' </summary>
    Friend Function CountAccessSites(ByVal sites As Object) As Integer
        Return DirectCast(sites, List(Of WelroDex.clAccess.Site)).Count
    End Function

    Friend Sub InvokeRefresh()
        Startup.Placeholder.DoNothing()
    End Sub

    Friend Function CheckAllDepartmentsAccessible(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).AllDepartmentsAccessible()
    End Function

    Friend Sub ResetState()
        SyncSites()
    End Sub

    ''' <summary>
    ''' Action is passed unchanged to clAccess.Allowed, and the result is whatever that check
    ''' returns.
    ''' </summary>
    Friend Function CheckPermission(ByVal access As Object, ByVal Action As WelroDex.enumUserPerm) As Boolean
        Return DirectCast(access, WelroDex.clAccess).Allowed(Action)
    End Function

    Friend Function GetCursor(ByVal ctl As Object) As Object
        Return DirectCast(ctl, Control).Cursor
    End Function

    ''' <summary>
    ''' Returns the shared WaitCursor as Object so that a caller can save a control's cursor with
    ''' GetCursor, show the wait cursor and later restore the saved one.
    ''' </summary>
    Friend Function GetWaitCursor() As Object
        Return Cursors.WaitCursor
    End Function

    Friend Function CountLongItems(ByVal items As Object) As Integer
        Return DirectCast(items, ICollection(Of Long)).Count
    End Function

    ''' <summary>
    ''' Reading Control.Handle creates the window handle if the control has none yet, so this call
    ''' can force handle creation.
    ''' </summary>
    Friend Function GetHandle(ByVal ctl As Object) As IntPtr
        Return DirectCast(ctl, Control).Handle
    End Function

    ''' <summary>
    ''' CStr on a Long gives plain decimal digits with a leading minus for negatives, e.g. -42
    ''' becomes "-42".
    ''' </summary>
    Friend Function LongToText(ByVal value As Long) As Object
        Return CStr(value)
    End Function

    ''' <summary>
    ''' A Nothing argument casts to a Nothing string, which &amp; treats as empty, so
    ''' ConcatFour("a", Nothing, "b", "c") gives "abc"; a boxed number raises InvalidCastException
    ''' rather than being converted.
    ''' </summary>
    Friend Function ConcatFour(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String) & DirectCast(third, String) & DirectCast(fourth, String)
    End Function

    ''' <summary>
    ''' Unlike the concatenation helpers, a Nothing argument raises NullReferenceException here
    ''' because ToString is called on it; for a String the result is the same text.
    ''' </summary>
    Friend Function ToStringValue(ByVal text As Object) As Object
        Return DirectCast(text, String).ToString()
    End Function

    Friend Function ConcatThree(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String) & DirectCast(third, String)
    End Function

    ''' <summary>
    ''' Message is only the exception's own text; inner exceptions and the stack trace are not
    ''' included.
    ''' </summary>
    Friend Function GetErrorMessage(ByVal ex As Object) As Object
        Return DirectCast(ex, Exception).Message
    End Function

    Friend Function CountStringItems(ByVal items As Object) As Integer
        Return DirectCast(items, ICollection(Of String)).Count
    End Function

    ''' <summary>
    ''' Looks the name up in clAccess; FindSettingsSiteIndex does the equivalent lookup against the
    ''' settings site list instead.
    ''' </summary>
    Friend Function FindSiteIndex(ByVal access As Object, ByVal siteName As Object) As Integer
        Return DirectCast(access, WelroDex.clAccess).IndexOfSite(DirectCast(siteName, String))
    End Function

    Friend Function GetApplication() As Object
        Return My.Application
    End Function

    Friend Function FindSettingsSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, WelroDex.clGarviDexSettings.clSites).IndexOf(DirectCast(siteName, String))
    End Function

    Friend Function GetPath(ByVal paths As Object, ByVal firstKey As Object, ByVal secondKey As Object) As Object
        Return DirectCast(paths, WelroDex.clPaths)(DirectCast(firstKey, String), DirectCast(secondKey, String))
    End Function

    ''' <summary>
    ''' All three strings go straight to ForceLoginDetails, and alsoForceOrigLoginDetails is
    ''' forwarded unchanged.
    ''' </summary>
    Friend Sub ForceLogin(ByVal userName As Object, ByVal password As Object, ByVal siteName As Object, ByVal alsoForceOrigLoginDetails As Boolean)
        WelroDex.Cloud.Session.modSession.ForceLoginDetails(DirectCast(userName, String), DirectCast(password, String), DirectCast(siteName, String), alsoForceOrigLoginDetails)
    End Sub

    ''' <summary>
    ''' x and y go to GeocodeMatcher.FormatAddress as Single values, and its result comes back
    ''' untyped.
    ''' </summary>
    Friend Function TransformPoint(ByVal matcher As Object, ByVal x As Single, ByVal y As Single) As Object
        Return DirectCast(matcher, GeoAddressLookup.GeocodeService.GeocodeMatcher).FormatAddress(x, y)
    End Function

    ''' <summary>
    ''' Clear empties the list in place, so every holder of this same SortedList sees it empty
    ''' afterwards.
    ''' </summary>
    Friend Sub ClearSiteFiles(ByVal files As Object)
        DirectCast(files, SortedList(Of String, WelroDex.clsSiteFiles)).Clear()
    End Sub

    Friend Function CheckMainSiteAvailable(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).MainSiteIsAvailable()
    End Function

    Friend Function CountNames(ByVal names As Object) As Integer
        Return DirectCast(names, List(Of String)).Count
    End Function

    ''' <summary>
    ''' Together with GetUniqueItem this lets a caller index through the list from 0 to Count - 1.
    ''' </summary>
    Friend Function CountUniqueItems(ByVal items As Object) As Integer
        Return DirectCast(items, APIUnorderedUniqueList(Of String)).Count
    End Function

    Friend Function GetUniqueItem(ByVal items As Object, ByVal index As Integer) As Object
        Return DirectCast(items, APIUnorderedUniqueList(Of String))(index)
    End Function

    ''' <summary>
    ''' CompareObjectEqual applies Visual Basic = semantics to two untyped values; textCompare True
    ''' compares strings without regard to case, False compares them by ordinal value, and the
    ''' result comes back as Object, so callers convert it, for example with ToBool.
    ''' </summary>
    Friend Function ObjectsEqual(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Object
        Return Microsoft.VisualBasic.CompilerServices.Operators.CompareObjectEqual(left, right, textCompare)
    End Function

    ''' <summary>
    ''' CBool accepts Booleans, numbers (zero is False, anything else True), numeric strings and the
    ''' strings "True" and "False" in any case; other text raises InvalidCastException.
    ''' </summary>
    Friend Function ToBool(ByVal value As Object) As Boolean
        Return CBool(value)
    End Function

    ''' <summary>
    ''' Returns HasSeparatePayroll for the name cast to String, nothing more.
    ''' </summary>
    Friend Function IsKnownName(ByVal name As Object) As Boolean
        Return HasSeparatePayroll(DirectCast(name, String))
    End Function

    Friend Function GetCurrentAssembly() As Object
        Return Reflection.Assembly.GetExecutingAssembly()
    End Function

    ''' <summary>
    ''' Assembly.GetType returns Nothing when the assembly has no type with that full name, so
    ''' callers must check the result before using it.
    ''' </summary>
    Friend Function FindType(ByVal asm As Object, ByVal typeName As Object) As Type
        Return DirectCast(asm, Reflection.Assembly).GetType(DirectCast(typeName, String))
    End Function

    Friend Function CountRows(ByVal rows As Object) As Integer
        Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Count
    End Function

    ''' <summary>
    ''' The untyped arrays are cast to Object(), String(), Type() and Boolean() for LateCall;
    ''' copyBack marks which arguments the binder writes back after the call, and ignoreReturn tells
    ''' it the result is not needed.
    ''' </summary>
    Friend Function InvokeLateCall(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object, ByVal ignoreReturn As Boolean) As Object
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateCall(target, targetType, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, Type()), DirectCast(copyBack, Boolean()), ignoreReturn)
    End Function

    ''' <summary>
    ''' DataColumnCollection and DataRowCollection both derive from InternalDataCollectionBase, so
    ''' this helper serves for columns and rows alike.
    ''' </summary>
    Friend Function GetItemEnumerator(ByVal collection As Object) As Object
        Return DirectCast(collection, InternalDataCollectionBase).GetEnumerator()
    End Function

    ''' <summary>
    ''' Current is positioned on an item only after MoveNextItem has returned True; call
    ''' MoveNextItem first, then GetCurrentItem, and stop when MoveNextItem returns False.
    ''' </summary>
    Friend Function GetCurrentItem(ByVal enumerator As Object) As Object
        Return DirectCast(enumerator, IEnumerator).Current
    End Function

    Friend Function GetColumnName(ByVal column As Object) As Object
        Return DirectCast(column, DataColumn).ColumnName
    End Function

    Friend Function GetColumns(ByVal table As Object) As Object
        Return DirectCast(table, DataTable).Columns
    End Function

    Friend Function ContainsColumn(ByVal columns As Object, ByVal columnName As Object) As Boolean
        Return DirectCast(columns, DataColumnCollection).Contains(DirectCast(columnName, String))
    End Function

    ''' <summary>
    ''' The new name becomes the key that GetRowValue and ContainsColumn must use afterwards; a name
    ''' already used by another column of the table raises DuplicateNameException.
    ''' </summary>
    Friend Sub SetColumnName(ByVal column As Object, ByVal columnName As Object)
        DirectCast(column, DataColumn).ColumnName = DirectCast(columnName, String)
    End Sub

    ''' <summary>
    ''' DataType cannot be changed once the column's table holds data (ArgumentException), so set
    ''' the type before any rows are added.
    ''' </summary>
    Friend Sub SetColumnType(ByVal column As Object, ByVal dataType As Type)
        DirectCast(column, DataColumn).DataType = dataType
    End Sub

    ''' <summary>
    ''' Caption is the display text, which equals ColumnName unless a caption was set.
    ''' </summary>
    Friend Function GetColumnCaption(ByVal column As Object) As Object
        Return DirectCast(column, DataColumn).Caption
    End Function

    Friend Function MoveNextItem(ByVal enumerator As Object) As Boolean
        Return DirectCast(enumerator, IEnumerator).MoveNext()
    End Function

    Friend Function GetRows(ByVal table As Object) As Object
        Return DirectCast(table, DataTable).Rows
    End Function

    Friend Function GetRowEnumerator(ByVal rows As Object) As Object
        Return DirectCast(rows, DataRowCollection).GetEnumerator()
    End Function

    ''' <summary>
    ''' A name not among the table's columns raises ArgumentException, and a database null comes
    ''' back as DBNull.Value, not Nothing.
    ''' </summary>
    Friend Function GetRowValue(ByVal row As Object, ByVal columnName As Object) As Object
        Return DirectCast(row, DataRow)(DirectCast(columnName, String))
    End Function

    Friend Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return DirectCast(text, String).Replace(DirectCast(oldValue, String), DirectCast(newValue, String))
    End Function

    ''' <summary>
    ''' Returns the argument itself without conversion.
    ''' </summary>
    Friend Function GetObjectValue(ByVal value As Object) As Object
        Return value
    End Function

    ''' <summary>
    ''' Reads a property or calls a function by name at run time and returns its value; the arrays
    ''' are cast as in InvokeLateCall.
    ''' </summary>
    Friend Function InvokeLateGet(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object) As Object
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(target, targetType, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, Type()), DirectCast(copyBack, Boolean()))
    End Function

    ''' <summary>
    ''' Assigns a member by name at run time; optimisticSet and rValueBase are forwarded unchanged
    ''' to the binder.
    ''' </summary>
    Friend Sub InvokeLateSetComplex(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal optimisticSet As Boolean, ByVal rValueBase As Boolean)
        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSetComplex(target, targetType, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, Type()), optimisticSet, rValueBase)
    End Sub

    ''' <summary>
    ''' Valid indexes run from 0 to the row count minus one; outside that range DataRowCollection
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Friend Function GetRowAt(ByVal rows As Object, ByVal index As Integer) As Object
        Return DirectCast(rows, DataRowCollection)(index)
    End Function

    Friend Sub DisposeObject(ByVal item As Object)
        DirectCast(item, IDisposable).Dispose()
    End Sub

    ''' <summary>
    ''' NewRow builds a row with the table's columns but does not add it; fill its values, then pass
    ''' it to AddRow.
    ''' </summary>
    Friend Function CreateRow(ByVal table As Object) As Object
        Return DirectCast(table, DataTable).NewRow()
    End Function

    Friend Sub InvokeLateSet(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object)
        Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateSet(target, targetType, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, Type()))
    End Sub

    ''' <summary>
    ''' A row can be added only to the collection of the table that created it; adding it twice or
    ''' to another table raises ArgumentException.
    ''' </summary>
    Friend Sub AddRow(ByVal rows As Object, ByVal row As Object)
        DirectCast(rows, DataRowCollection).Add(DirectCast(row, DataRow))
    End Sub

    Friend Function GetRosterStartDate(ByVal rosterItem As Object) As DateTime
        Return DirectCast(rosterItem, Roster).StartDate
    End Function

    Friend Function GetRosterType(ByVal rosterItem As Object) As RosterType
        Return DirectCast(rosterItem, Roster).Type
    End Function

    ''' <summary>
    ''' AtPeriodStartDate is the date at which ActiveAt picks the group from the cast PayGroups.
    ''' </summary>
    Friend Function GetActivePayGroup(ByVal groups As Object, ByVal AtPeriodStartDate As DateTime) As Object
        Return WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(DirectCast(groups, PayGroups), AtPeriodStartDate)
    End Function

    Friend Function GetRosterEndDate(ByVal rosterItem As Object) As DateTime
        Return DirectCast(rosterItem, Roster).EndDate
    End Function

    Friend Function IntToText(ByVal value As Integer) As Object
        Return CStr(value)
    End Function

    Friend Function CountGroups(ByVal groups As Object) As Integer
        Return DirectCast(groups, List(Of Group)).Count
    End Function

    Friend Function CountStaffItems(ByVal items As Object) As Integer
        Return DirectCast(items, List(Of StaffListItem)).Count
    End Function

    ''' <summary>
    ''' The day list is indexed directly by the DateTime; GetRosterDay does the same on a roster's
    ''' DayList.
    ''' </summary>
    Friend Function GetDayByDate(ByVal days As Object, ByVal day As DateTime) As Object
        Return DirectCast(days, Timesheet.DayList)(day)
    End Function

    ''' <summary>
    ''' CDbl parses with the current culture's number format, so "1.5" and "1,5" read differently
    ''' under different regional settings; non-numeric text raises InvalidCastException.
    ''' </summary>
    Friend Function ParseDouble(ByVal text As Object) As Double
        Return CDbl(DirectCast(text, String))
    End Function

    Friend Function GetRosterDay(ByVal days As Object, ByVal day As DateTime) As Object
        Return DirectCast(days, Roster.DayList)(day)
    End Function

    ''' <summary>
    ''' IncludeTerminated is forwarded to the staff IndexOf lookup, which decides whether terminated
    ''' staff are matched.
    ''' </summary>
    Friend Function FindStaffIndex(ByVal staff As Object, ByVal staffCode As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(DirectCast(staff, StaffList), DirectCast(staffCode, String), IncludeTerminated)
    End Function

    Friend Function CountSplits(ByVal splits As Object) As Integer
        Return DirectCast(splits, APIIDList(Of Roster.Split)).Count
    End Function

    Friend Function FindAllowanceIndex(ByVal allowances As Object, ByVal allowanceName As Object) As Integer
        Return DirectCast(allowances, WelroDex.clSiteSettings.clAllowances).IndexOf(DirectCast(allowanceName, String))
    End Function

    Friend Function UseCustomisedAward(ByVal sheet As Object, ByVal award As Object) As Object
        Return WelroDex._comodMain.UseCustomisedAwardFromTimesheetOrServer(DirectCast(sheet, Timesheet), DirectCast(award, CustomisedAward))
    End Function

    Friend Function CheckRestrictDepartments(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).RestrictDepartments
    End Function

    Friend Function CheckSystemEngineer(ByVal access As Object) As Boolean
        Return DirectCast(access, WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Function GetLoggedInUserIndex(ByVal access As Object) As Integer
        Return DirectCast(access, WelroDex.clAccess).LoggedInUserIndex
    End Function

	Partial Public Class PageIndex

#Region " Read/Write Public Variables "

        ''' <summary>
        ''' Holds the value returned by TrimString, while the constructor's batch and path lookups
        ''' use sSiteName as given.
        ''' </summary>
        Public SiteName As String
        Public BatchName As String
        Public Department As String
		Public Region As String
		Public Category As String
		Public Code As String
		Public LookupKey As String
		Public Owner As String

		Public Title As String

        Public FilePath As String

        ''' <summary>
        ''' Either the caller's value or one derived from the site settings in the constructor.
        ''' </summary>
        Public PayGroupBatch As String ' Pay Group Batch

		Public LastTimesheetDate As DateTime ' Last timesheet date

        Public FormattedDate As String ' Formatted lastTimesheetdate

        Public Suffix As String
#End Region

        Private Shared _cachedInstance As PageIndex

        Public Sub New(ByVal sSiteName As String, ByVal sBatchName As String, ByVal sDepartment As String, ByVal sRegion As String, ByVal sCategory As String, ByVal sCode As String, ByVal sLookupKey As String, ByVal sOwner As String, Optional ByVal sFilePath As String = "", Optional ByVal sPayGroupBatch As String = "", Optional ByVal dtLastTimeSheet As DateTime = #1/1/1900#, Optional ByVal sSuffix As String = "")
            Dim siteIndex As Integer
            Dim mainSiteIndex As Integer
            Dim separatePayrollSite As String
            Dim mainSiteName As String

            ' Runs before any field is filled and before the settings and resource lookups below.
            InitializeRuntime()

            SiteName = ""
            BatchName = ""
            Department = ""
            Category = ""
            Code = ""
            LookupKey = ""
            Owner = ""
            ' Title is the only field not taken from a parameter; its text comes from the string
            ' table.
            Title = StringTable.StringTable.GetMessageText(188698)

            SiteName = DirectCast(TrimString(sSiteName), String)
            BatchName = sBatchName
            Department = sDepartment
            Region = sRegion
            Category = sCategory
            Code = sCode
            Owner = sOwner
            LookupKey = sLookupKey
            LastTimesheetDate = dtLastTimeSheet
            ' The format pattern is read from the string table, so FormattedDate follows that
            ' resource; without a dtLastTimeSheet argument it formats the parameter's default
            ' date.
            FormattedDate = Format(dtLastTimeSheet, DirectCast(GetStringResource(219136), String))

            ' The batch is derived only when payroll is centralised, this location is the payroll
            ' bureau and pay group batches are in use. If any of these is off, or the site is not
            ' in GarviDex.Sites, PayGroupBatch stays empty.
            If CompareStrings(sPayGroupBatch, "", False) = 0 Then
                If WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        If WelroDex._comodFiles.GarviDex.UsePayGroupBatches Then
                            ' The lookup uses sSiteName as passed, not the value stored in
                            ' SiteName.
                            siteIndex = IndexOfSite2(WelroDex._comodFiles.GarviDex.Sites, sSiteName)
                            If siteIndex >= 0 Then
                                ' Example: if site A's SeparatePayrollForMainSite is B, A takes
                                ' B's PayGroupBatch; if B is not in GarviDex.Sites, sPayGroupBatch
                                ' stays empty.
                                mainSiteName = WelroDex._comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite
                                If CompareStrings(mainSiteName, "", False) = 0 Then
                                    sPayGroupBatch = WelroDex._comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch
                                Else
                                    siteIndex = IndexOfSite2(WelroDex._comodFiles.GarviDex.Sites, mainSiteName)
                                    If siteIndex >= 0 Then
                                        sPayGroupBatch = WelroDex._comodFiles.GarviDex.Sites(siteIndex).PayGroupBatch
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' A non-empty sPayGroupBatch from the caller is stored unchanged and the settings are
            ' not consulted.
            PayGroupBatch = sPayGroupBatch

            ' The file path is chosen in this order: the LoadSportalValues entry for the site;
            ' then the entry for its SeparatePayrollForMainSite; then, only for a site missing
            ' from GarviDex.Sites, the entry for LookupKey. If none matches, the resource default
            ' set on the next line stays.
            If CompareStrings(sFilePath, "", False) = 0 Then
                ' Set first so the path falls back to this resource value when no lookup below
                ' matches.
                sFilePath = DirectCast(GetStringResource(527924), String)
                If LoadSportalValues().ContainsKey(sSiteName) Then
                    sFilePath = LoadSportalValues()(sSiteName)
                Else
                    mainSiteIndex = IndexOfSite2(WelroDex._comodFiles.GarviDex.Sites, sSiteName)
                    If mainSiteIndex >= 0 Then
                        separatePayrollSite = WelroDex._comodFiles.GarviDex.Sites(mainSiteIndex).SeparatePayrollForMainSite
                        ' The Visual Basic <> operator treats Nothing as equal to "", so a missing
                        ' main site name is skipped here too.
                        If separatePayrollSite <> "" Then
                            If LoadSportalValues().ContainsKey(separatePayrollSite) Then
                                sFilePath = LoadSportalValues()(separatePayrollSite)
                            End If
                        End If
                    ElseIf CompareStrings(sSiteName, LookupKey, False) <> 0 Then
                        If LoadSportalValues().ContainsKey(LookupKey) Then
                            sFilePath = LoadSportalValues()(LookupKey)
                        End If
                    End If
                End If
            End If
            ' A non-empty sFilePath from the caller is stored as given.
            FilePath = sFilePath

            Suffix = sSuffix
        End Sub

        ''' <summary>
        ''' Returns the message text for a numeric id from StringTable; the constructor uses it for
        ''' its resource defaults.
        ''' </summary>
        Friend Shared Function GetStringResource(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Delegates to frmSMSSend.TrimString and returns its result untyped, which the constructor
        ''' casts back to String.
        ''' </summary>
        Friend Shared Function TrimString(ByVal text As Object) As Object
            Return Global.WelroDex.frmSMSSend.TrimString(text)
        End Function

        ''' <summary>
        ''' CStr converts siteName before the lookup, and the constructor treats a negative result
        ''' as the site not being found.
        ''' </summary>
        Friend Shared Function IndexOfSite2(ByVal sites As Object, ByVal siteName As Object) As Integer
            Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
        End Function
    End Class

End Module

End Namespace
