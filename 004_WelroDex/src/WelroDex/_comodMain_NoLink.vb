' Lets callers that hold values typed as Object reach concrete members. Each wrapper uses
' DirectCast to turn its arguments into one expected type, then forwards them to a single member.
' The targets are XML documents, configuration, enumerators, late binding, strings, math, forms,
' processes, and the roster, timesheet, access and settings classes. No state is kept in these
' wrappers; any state lives in the objects passed in or in the modules they forward to. DirectCast
' throws InvalidCastException when a runtime type differs from the one expected, so a wrong
' argument fails before the forwarded member runs. Some calls need an order: enumerators must be
' advanced before Current is read, and a Graphics from CreateControlGraphics should be disposed
' after measuring.
Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Both arguments are cast before AddMinutes runs, so an argument of the wrong type raises
    ''' InvalidCastException and no minutes are added; CameFromPreviousDay is passed through
    ''' unchanged.
    ''' </summary>
    Friend Sub AddShiftSplitMinutes(ByVal shiftStruct As Object, ByVal paidSplit As Object, CameFromPreviousDay As Boolean)
        DirectCast(shiftStruct, modSubmitted.clShiftStruct).AddMinutes(DirectCast(paidSplit, clSubmitted.clPaidSplit), CameFromPreviousDay)
    End Sub

    Friend Sub InvokeStartupRoutine()
        Global.StartupHelpers.StartupTasks.RunStartupTask()
    End Sub

    ''' <summary>
    ''' Returns the very reference it was given, so a caller that changes a reference-type result is
    ''' changing the original object.
    ''' </summary>
    Friend Function CopyObjectValue(value As Object) As Object
        Return value
    End Function

    Friend Sub LoadXmlDocument(doc As Object, fileName As Object)
        ' XmlDocument.Load throws if the file is missing or the XML is malformed, and fileName
        ' must already be a String because DirectCast does not convert.
        DirectCast(doc, System.Xml.XmlDocument).Load(DirectCast(fileName, String))
    End Sub

    Friend Function GetXmlDocumentInnerXml(doc As Object) As Object
        ' InnerXml gives the markup of every child node as one string, which lets a document be
        ' compared or stored without writing a file.
        Return DirectCast(doc, System.Xml.XmlDocument).InnerXml
    End Function

    Friend Sub SaveXmlDocument(doc As Object, fileName As Object)
        ' Save overwrites any existing file at fileName.
        DirectCast(doc, System.Xml.XmlDocument).Save(DirectCast(fileName, String))
    End Sub

    Friend Sub SaveConfiguration2(config As Object, saveMode As System.Configuration.ConfigurationSaveMode)
        ' The saveMode sets how much of the configuration is written; RefreshConfigSection can
        ' then drop the cached section so later ConfigurationManager reads see the saved values.
        DirectCast(config, System.Configuration.Configuration).Save(saveMode)
    End Sub

    Friend Sub RefreshConfigSection(sectionName As Object)
        System.Configuration.ConfigurationManager.RefreshSection(DirectCast(sectionName, String))
    End Sub

    Friend Function GetEnumeratorCurrent(enumerator As Object) As Object
        ' Current is only valid once MoveNext has returned True on the same enumerator. Nothing in
        ' this module advances it, so callers must do that between getting the enumerator and this
        ' call.
        Return DirectCast(enumerator, IEnumerator).Current
    End Function

    Friend Function GetXmlNodeEnumerator(nodeList As Object) As Object
        Return DirectCast(nodeList, System.Xml.XmlNodeList).GetEnumerator()
    End Function

    Friend Function InvokeLateGet(instance As Object, targetType As System.Type, memberName As Object, arguments As Object, _
argumentNames As Object, typeArguments As Object, copyBack As Object) As Object
        ' The arrays are cast, not converted: arguments must already be Object(), argumentNames
        ' String(), typeArguments Type() and copyBack Boolean(), or DirectCast throws. copyBack
        ' marks which arguments the late-bound call may write ByRef results back into.
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(instance, targetType, DirectCast(memberName, String), DirectCast(arguments, Object()), DirectCast(argumentNames, String()), DirectCast(typeArguments, System.Type()), DirectCast(copyBack, Boolean()))
    End Function

    Friend Function GetObjectEnumerator(source As Object) As Object
        Return DirectCast(source, IEnumerable).GetEnumerator()
    End Function

    Friend Sub DisposeObject(disp As Object)
        ' Only IDisposable is required here, whereas DisposeComponent needs a Component.
        DirectCast(disp, IDisposable).Dispose()
    End Sub

    Friend Function NodeHasChildren(node As Object) As Boolean
        Return DirectCast(node, System.Xml.XmlNode).HasChildNodes
    End Function

    Friend Function GetNodeName(node As Object) As Object
        Return DirectCast(node, System.Xml.XmlNode).Name
    End Function

    Friend Function CompareObjectsEqual(left As Object, right As Object, textCompare As Boolean) As Boolean
        ' Follows Visual Basic's = rules for Object operands; passing textCompare True makes
        ' string comparisons ignore case, as under Option Compare Text.
        Return Microsoft.VisualBasic.CompilerServices.Operators.ConditionalCompareObjectEqual(left, right, textCompare)
    End Function

    Friend Function GetAttributeName(attr As Object) As Object
        Return DirectCast(attr, System.Xml.XmlAttribute).Name
    End Function

    Friend Sub SetAttributeValue(attr As Object, newValue As Object)
        ' newValue must really be a String; a number has to be turned into text first, for example
        ' with ObjectToString.
        DirectCast(attr, System.Xml.XmlAttribute).Value = DirectCast(newValue, String)
    End Sub

    Friend Function StringContains(string1 As Object, string2 As Object) As Boolean
        ' String.Contains is an ordinal, case-sensitive search, so "Day" does not match "day"; a
        ' Nothing string2 throws ArgumentNullException.
        Return DirectCast(string1, String).Contains(DirectCast(string2, String))
    End Function

    Friend Function CountQualificationEntries(list As Object) As Integer
        Return DirectCast(list, List(Of clQualifications.clQualification.clQualificationEntry)).Count
    End Function

    Friend Function FindQualificationIndex(qualifications As Object, name As Object) As Integer
        Return DirectCast(qualifications, clQualifications).IndexOf(DirectCast(name, String))
    End Function

    Friend Function GetPeriodMinutes(period As Object) As Integer
        Return DirectCast(period, clPeriod).Minutes
    End Function

    Friend Function RoundValue(number As Double) As Double
        ' Math.Round with no digits rounds midpoints to the even number: 2.5 gives 2 and 3.5 gives
        ' 4.
        Return Math.Round(number)
    End Function

    Friend Sub SetTimeHour(time As Object, value As Integer)
        ' Assigns the hour through clTime's Hour property, so any range handling is whatever that
        ' property does.
        DirectCast(time, clTime).Hour = value
    End Sub

    ''' <summary>
    ''' Formats with the invariant culture, so 1.5 is "1.5" on every machine; the clock map links
    ''' built from GPS coordinates need the dot.
    ''' </summary>
    Friend Function FloatToString(number As Single) As Object
        ' Kept separate from DoubleToString so that location strings never pick up a comma decimal
        ' separator.
        Return number.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Sub SetTextInfoText(textInfo As Object, text As Object)
        DirectCast(textInfo, clPrintData.clTextInfo).Text = DirectCast(text, String)
    End Sub

    Friend Function AddMinutesToTime(time As Object, Minutes As Integer) As Object
        ' The sum uses the + operator that clTime defines for an Integer right operand, so the
        ' type and meaning of the result are decided by that operator.
        Return DirectCast(time, clTime) + Minutes
    End Function

    Friend Function CountSubmittedRows(list As Object) As Integer
        Return DirectCast(list, List(Of clSubmitted.clRow)).Count
    End Function

    Friend Function CountPaidSplits(list As Object) As Integer
        Return DirectCast(list, List(Of clSubmitted.clPaidSplit)).Count
    End Function

    Friend Function RoundToDigits(number As Double, digits As Integer) As Double
        ' Midpoints also go to the even digit, as in RoundValue. digits must be from 0 to 15, or
        ' Math.Round throws ArgumentOutOfRangeException.
        Return Math.Round(number, digits)
    End Function

    Friend Function CountRosterSplits(list As Object) As Integer
        Return DirectCast(list, List(Of clHoursRoster.clSplit)).Count
    End Function

    Friend Function ObjectToString(value As Object) As Object
        Return CStr(value)
    End Function

    Friend Sub ApplyTextColours(textInfo As Object, BackColour As Color, ForeColour As Color)
        ' Background and foreground colours are set together in one SetColours call, in that
        ' argument order.
        DirectCast(textInfo, clPrintData.clTextInfo).SetColours(BackColour, ForeColour)
    End Sub

    Friend Function AreAllSplitsSameRole(splits As Object) As Boolean
        Return DirectCast(splits, clHoursRoster.clSplits).AllSameRole
    End Function

    Friend Function FindAllowanceIndex(allowances As Object, name As Object) As Integer
        Return DirectCast(allowances, clSiteSettings.clAllowances).IndexOf(DirectCast(name, String))
    End Function

    Friend Function GetDayRosterBreakMinutes(day As Object) As Integer
        Return DirectCast(day, clHoursRoster.clDay).RosterBreakMinutes
    End Function

    Friend Function TruncateValue(number As Double) As Double
        ' Truncate drops the fraction toward zero, so 2.7 gives 2 and -2.7 gives -2, unlike the
        ' rounding wrappers.
        Return Math.Truncate(number)
    End Function

    Friend Function FindPayGroupRoleIndex(payGroup As Object, firstKey As Object, secondKey As Object) As Integer
        Return DirectCast(payGroup, clGroups.clPayGroup).IndexOfRole(DirectCast(firstKey, String), DirectCast(secondKey, String))
    End Function

    Friend Function CountCellDetails(list As Object) As Integer
        Return DirectCast(list, List(Of clPrintData.CellDetail)).Count
    End Function

    Friend Function IsShownOnTimesheet(staff As Object, key As Object, ForReportOnly As Boolean) As Boolean
        Return ShowOnTimesheet(DirectCast(staff, clStaff), DirectCast(key, String), ForReportOnly)
    End Function

    Friend Function ResolveDefaultDepartment(staffExt As Object, key As Object) As Object
        Return DirectCast(staffExt, clStaffExt).GetDefaultDepartment(DirectCast(key, String))
    End Function

    Friend Function GetDaySplitColumnMinutes(day As Object, ColIndex As Integer, key As Object) As Single
        Return DirectCast(day, clSubmitted.clDay).GetSplitColumnMinutes(ColIndex, DirectCast(key, String))
    End Function

    ''' <summary>
    ''' CStr formats Double values with the current culture, unlike FloatToString.
    ''' </summary>
    Friend Function DoubleToString(number As Double) As Object
        ' Under a culture whose decimal separator is a comma, 1.5 becomes "1,5" here but "1.5"
        ' from FloatToString.
        Return CStr(number)
    End Function

    Friend Function CountSubmittedColumns(list As Object) As Integer
        Return DirectCast(list, List(Of clSubmitted.clColumn)).Count
    End Function

    Friend Function GetSectionDetailValue(sectionDetail As Object, TwoPagesWide As Boolean) As Integer
        ' The section detail is indexed by a Boolean, choosing its value for either the
        ' two-pages-wide layout or the single-width one.
        Return DirectCast(sectionDetail, clPrintData.SectionDetail)(TwoPagesWide)
    End Function

    Friend Function GetColumnDisplayName(column As Object) As Object
        Return DirectCast(column, clSubmitted.clColumn).NameOrAlias()
    End Function

    Friend Function LookupPayGroup(staff As Object, key As Object, payGroup As Object) As Object
        ' All three arguments are cast before GetPayGroup runs, so passing a payGroup of another
        ' type fails here rather than inside the lookup.
        Return GetPayGroup(DirectCast(staff, clStaff), DirectCast(key, String), DirectCast(payGroup, clGroups.clPayGroup))
    End Function

    Friend Function IsStringMatch(value1 As Object, value2 As Object, value3 As Object) As Boolean
        ' The three strings go straight through to IsStaffInDepartment; any argument that is not a
        ' String throws during the cast.
        Return Global.RosterRules2.StaffRosterHelpers.IsStaffInDepartment(DirectCast(value1, String), DirectCast(value2, String), DirectCast(value3, String))
    End Function

    Friend Function IsPermissionAllowed(access As Object, Action As enumUserPerm) As Boolean
        Return DirectCast(access, clAccess).Allowed(Action)
    End Function

    Friend Function LookupWageRate(submitted As Object, key As Object) As Single
        Return DirectCast(submitted, clSubmitted).GetWageRate(DirectCast(key, String))
    End Function

    Friend Function CalculateEntryValue(entry As Object) As Single
        Return Global.RosterRules2.StaffRosterHelpers.GetMinHours(DirectCast(entry, clStaff.Entry))
    End Function

    Friend Function GetRowSplitColumnMinutes(row As Object, ColIndex As Integer, key As Object) As Single
        Return DirectCast(row, clSubmitted.clRow).GetSplitColumnMinutes(ColIndex, DirectCast(key, String))
    End Function

    Friend Function GetRowAdjustments(row As Object, ColIndex As Integer) As Single
        Return DirectCast(row, clSubmitted.clRow).Adjustments(ColIndex)
    End Function

    Friend Function GetRowSplitMinutes(row As Object, ColIndex As Integer) As Single
        Return DirectCast(row, clSubmitted.clRow).GetSplitColumnMinutes(ColIndex)
    End Function

    Friend Function GetRowSplitMinutes(row As Object, ColIndex As Integer, DayIndex As Integer) As Single
        Return DirectCast(row, clSubmitted.clRow).GetSplitColumnMinutes(ColIndex, DayIndex)
    End Function

    Friend Function ApplyCustomisedAward(submitted As Object, award As Object) As Object
        ' The award argument must already be the customised award type; the result is returned as
        ' Object, whatever the forwarded routine produces.
        Return UseCustomisedAwardFromTimesheetOrServer(DirectCast(submitted, clSubmitted), DirectCast(award, ObsaTo.Core.CustomisedAward))
    End Function

    Friend Function IsEntryFlagged(entry As Object) As Boolean
        Return Global.RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(DirectCast(entry, clStaff.Entry))
    End Function

    Friend Function GetTextInfoText(textInfo As Object) As Object
        Return DirectCast(textInfo, clPrintData.clTextInfo).Text
    End Function

    Friend Function GetAccessUserName(access As Object) As Object
        Return DirectCast(access, clAccess).UserName
    End Function

    Friend Function GetRestrictDepartments(access As Object) As Boolean
        Return DirectCast(access, clAccess).RestrictDepartments
    End Function

    Friend Function CountPeriods(list As Object) As Integer
        Return DirectCast(list, List(Of clPeriod)).Count
    End Function

    Friend Function ListFiles(directoryPath As Object, filter As Object) As Object
        ' GetFiles searches only the top directory and returns full paths that match the wildcard
        ' filter, such as "*.xml". It throws DirectoryNotFoundException if the directory is
        ' missing.
        Return System.IO.Directory.GetFiles(DirectCast(directoryPath, String), DirectCast(filter, String))
    End Function

    Friend Function CloneAccess(access As Object) As Object
        Return Clone(DirectCast(access, clAccess))
    End Function

    Friend Function ShowFormDialog(dialogForm As Object, owner As Object) As DialogResult
        ' ShowDialog blocks until the form closes and keeps it above owner. A form shown this way
        ' is not disposed on close, so the caller can still read its fields and should dispose it
        ' afterwards.
        Return DirectCast(dialogForm, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Function

    Friend Sub LoadLocationSettings()
        ' The location and machine settings each have a read/write pair that forwards to
        ' _comodSerialise; these wrappers add no handling of their own.
        _comodSerialise.ReadLocationSettings()
    End Sub

    Friend Sub LoadMachineSettings()
        _comodSerialise.ReadMachineSettings()
    End Sub

    Friend Sub SaveMachineSettings()
        _comodSerialise.WriteMachineSettings()
    End Sub

    Friend Function CountAuthItems(list As Object) As Integer
        Return DirectCast(list, List(Of SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item)).Count
    End Function

    Friend Sub SaveLocationSettings()
        _comodSerialise.WriteLocationSettings()
    End Sub

    Friend Function IsNullOrEmptyString(text As Object) As Boolean
        ' Both Nothing and "" give True; any value that is not a String throws instead of
        ' returning False.
        Return String.IsNullOrEmpty(DirectCast(text, String))
    End Function

    Friend Function StringToChar(text As Object) As Char
        ' CChar keeps only the first character, so "Yes" becomes "Y".
        Return CChar(DirectCast(text, String))
    End Function

    Friend Function SubstringFrom(text As Object, startIndex As Integer) As Object
        ' A startIndex equal to the string's length returns ""; a larger or negative index throws
        ' ArgumentOutOfRangeException.
        Return DirectCast(text, String).Substring(startIndex)
    End Function

    Friend Function GetSecurePassword(credential As Object) As Object
        ' The password is returned as a SecureString rather than as plain text.
        Return DirectCast(credential, System.Net.NetworkCredential).SecurePassword
    End Function

    Friend Sub SwitchToTestServer(apiCore As Object)
        DirectCast(apiCore, ObsaTo.Core).RouteToTestingServer()
    End Sub

    Friend Sub ApplyApiPermissions(user As Object, key As Object, permissions As Object)
        DirectCast(user, clAccess.User).SetAPIPermissions(DirectCast(key, String), DirectCast(permissions, SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Permissions))
    End Sub

    Friend Sub ClearApiLoginEntries(list As Object)
        ' Clear empties the list in place, so every holder of the same list reference sees it
        ' empty.
        DirectCast(list, List(Of clLocOpts.clAPILoginEntry)).Clear()
    End Sub

    Friend Function CheckSessionActive() As Boolean
        Return CanAccessTestingFeatures()
    End Function

    Friend Function ConvertLocationOptionsFormat(locationOptions As Object, loginSettings As Object) As Object
        Return LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToOldLocOptsFormat(DirectCast(locationOptions, ObsaTo.Core.LocationOptions), DirectCast(loginSettings, ObsaTo.Core.LoginSettings))
    End Function

    Friend Function CountSites2(list As Object) As Integer
        Return DirectCast(list, List(Of clAccess.Site)).Count
    End Function

    Friend Function StringStartsWith(string1 As Object, string2 As Object) As Boolean
        ' StartsWith with a String argument uses the current culture's comparison and is
        ' case-sensitive.
        Return DirectCast(string1, String).StartsWith(DirectCast(string2, String))
    End Function

    Friend Function GetAccessUserType(access As Object) As SecurityUtilsv2_0.UserType
        Return DirectCast(access, clAccess).UserType
    End Function

    Friend Function CreateControlGraphics(targetControl As Object) As Object
        ' The returned Graphics belongs to the caller and should be disposed after use, for
        ' example with DisposeObject once MeasureTextSize is done.
        Return DirectCast(targetControl, Control).CreateGraphics()
    End Function

    Friend Function MeasureTextSize(canvas As Object, text As Object, textFont As Object) As SizeF
        ' The size comes back in the Graphics object's page units, so it matches drawing on that
        ' control but not on other surfaces.
        Return DirectCast(canvas, Graphics).MeasureString(DirectCast(text, String), DirectCast(textFont, Font))
    End Function

    Friend Sub DisposeComponent(comp As Object)
        DirectCast(comp, System.ComponentModel.Component).Dispose()
    End Sub

    Friend Function GetGroupAt(groups As Object, PeriodStartDate As Date) As Object
        Return DirectCast(groups, clGroups).At(PeriodStartDate)
    End Function

    Friend Function CountDepartments(list As Object) As Integer
        Return DirectCast(list, List(Of clGarviDexSettings.clDepartment)).Count
    End Function

    Friend Function CountRosterShifts(list As Object) As Integer
        Return DirectCast(list, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift)).Count
    End Function

    Friend Sub RemoveRosterSplitAt(list As Object, index As Integer)
        ' RemoveAt shifts later items down by one, so a loop that removes by index has to run from
        ' the end to avoid skipping items.
        DirectCast(list, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)).RemoveAt(index)
    End Sub

    Friend Function GetDayByDate2(dayList As Object, dayDate As Date) As Object
        Return DirectCast(dayList, ObsaTo.Core.Roster.DayList)(dayDate)
    End Function

    Friend Sub RemoveRosterShiftAt(list As Object, index As Integer)
        ' The same rule applies to shifts: when removing several, go from the highest index to the
        ' lowest.
        DirectCast(list, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift)).RemoveAt(index)
    End Sub

    Friend Function GetParentForm(container As Object) As Object
        Return DirectCast(container, ContainerControl).ParentForm
    End Function

    Friend Function ComputeAdjustedValue(number As Double) As Double
        ' Despite its name, this only forwards to DegreesToRadians, so 180 becomes about 3.14159
        ' before any of the trigonometric wrappers below are applied.
        Return DegreesToRadians(number)
    End Function

    Friend Function SineValue(number As Double) As Double
        Return Math.Sin(number)
    End Function

    Friend Function CosineValue(number As Double) As Double
        Return Math.Cos(number)
    End Function

    Friend Function SquareRootValue(number As Double) As Double
        ' Math.Sqrt of a negative number returns NaN rather than throwing.
        Return Math.Sqrt(number)
    End Function

    Friend Function MinimumValue(number1 As Double, number2 As Double) As Double
        Return Math.Min(number1, number2)
    End Function

    Friend Function ArcSineValue(number As Double) As Double
        ' Math.Asin returns NaN outside -1 to 1. A value pushed slightly above 1 by rounding must
        ' be clamped first, and MinimumValue(1, x) can do this.
        Return Math.Asin(number)
    End Function

    Friend Function UsesFourWeekException(payGroup As Object) As Boolean
        Return DirectCast(payGroup, clGroups.clPayGroup).ExceptionUses4WeeksWorked()
    End Function

    Friend Function GetSubmittedPeriodReport(ownerForm As Object, isMainUser As Boolean, ignoreBaseTimesheet As Boolean, username As Object, numOfSubmitted As Integer, startDate As Date, produceCosts As Boolean, userHasViewHourlyRates As Boolean) As Object
        ' Every flag and count is passed through unchanged; only ownerForm and username are cast,
        ' and they must be a Form and a String.
        Return Global.ClockOn.Rules.ClockOnHelpers.BuildSubmittedPeriodReport(DirectCast(ownerForm, Form), isMainUser, ignoreBaseTimesheet, DirectCast(username, String), numOfSubmitted, startDate, produceCosts, userHasViewHourlyRates)
    End Function

    Friend Function GetSubmittedReport(ownerForm As Object, isMainUser As Boolean, username As Object, numOfSubmitted As Integer, startDate As Date, produceCosts As Boolean, userHasViewHourlyRates As Boolean) As Object
        ' This matches the period report call except that it has no ignoreBaseTimesheet flag.
        Return Global.ClockOn.Rules.ClockOnHelpers.BuildSubmittedReport(DirectCast(ownerForm, Form), isMainUser, DirectCast(username, String), numOfSubmitted, startDate, produceCosts, userHasViewHourlyRates)
    End Function

    Friend Function GetRunningProcesses() As Object
        ' Returns a Process() snapshot taken at the moment of the call; processes that start or
        ' exit later are not reflected.
        Return Process.GetProcesses()
    End Function

    Friend Function GetProcessModules(runningProcess As Object) As Object
        ' Reading Modules can throw Win32Exception for processes this one cannot inspect, so
        ' callers walking every process must expect failures.
        Return DirectCast(runningProcess, Process).Modules
    End Function

    Friend Function GetProcessModuleAt(modules As Object, index As Integer) As Object
        ' The index is zero-based, and an index outside the collection throws.
        Return DirectCast(modules, ProcessModuleCollection)(index)
    End Function

    Friend Function GetModuleFileName(processModule As Object) As Object
        Return DirectCast(processModule, ProcessModule).FileName
    End Function

    Friend Function SerialiseToJson(value As Object, propertyNames As Object) As Object
        ' propertyNames must already be a String() array; a List(Of String) will not pass the
        ' cast.
        Return ObsaTo.Core.JSONSerialise(value, DirectCast(propertyNames, String()))
    End Function

    Friend Function GetSessionHost() As Object
        Return Cloud.Session.modSession.Host
    End Function

    Friend Function CreateNewSaveFile(undoRedo As Object) As Object
        Return DirectCast(undoRedo, clsUndoRedo).NewSaveFile()
    End Function

    Friend Function GetRosterPath(paths As Object, firstKey As Object, secondKey As Object) As Object
        Return DirectCast(paths, clPaths).Roster(DirectCast(firstKey, String), DirectCast(secondKey, String))
    End Function

End Module
End Namespace
