' Wraps the server API for timesheets and paysheets, user settings, mappings and upgrade checks,
' and supplies the JSON deserialisation helpers the rest of the class uses. Every call goes
' through SendAPIQuery, and a Type of PAYROLL switches the target directory from "Timesheets" to
' "Paysheets". Read methods hand back an original object plus a separate editable copy. The update
' methods then diff that pair with GetJSONDiff and PATCH only the changed fields, so callers must
' keep the original untouched between the get and the update. Methods that change server data
' return True at once, sending nothing, while mbDoNotChangeDataOnServer is set.
Option Explicit On
Imports System.Reflection
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Partial Public Class Core

#Region "Public Functions for using the API"

#Region "Timesheets"
#Region "Public Functions for Timesheets/Paysheets"
  ''' <summary>
  ''' Sends both ShiftsOnly and PayrollOnly, always to the "Timesheets" directory, so no
  ''' TimesheetType is taken. Dates go out as yyyy-MM-dd, for example 2 March of any year becomes
  ''' "YYYY-03-02", and the time part is dropped.
  ''' </summary>
  Public Function GetTimesheetShiftsOnlyForPayroll(ByVal Client As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outResult As TimesheetShiftsList, ByRef outError As String) As Boolean
    ' GETs just the shift list for payroll timesheets in a given timesheet period
    Return SendAPIQuery(Of TimesheetShiftsList)(RequestType.GET, "", Client, "Timesheets", outResult, New Query("ShiftsOnly", True, "PayrollOnly", True, "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing)
  End Function

  ''' <summary>
  ''' Unlike the payroll-only variant, this picks the directory from Type and sends no PayrollOnly
  ''' flag.
  ''' </summary>
  Public Function GetTimesheetShiftsOnly(ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outResult As TimesheetShiftsList, ByRef outError As String) As Boolean
    ' GETs just the shift list for a given timesheet period
    Dim sAPIDirectory As String = "Timesheets"

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    Return SendAPIQuery(Of TimesheetShiftsList)(RequestType.GET, "", Client, sAPIDirectory, outResult, New Query("ShiftsOnly", True, "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing)
  End Function

#Region "Public Function GetTimesheetsXXX()"
#Region "Public updated functions - use updated dates in the supplied timesheets."
  ''' <summary>
  ''' With an empty Query the server picks the current period. No dates are sent.
  ''' </summary>
  Public Function GetTimesheets(ByVal Client As String, ByVal Type As TimesheetType, ByRef outResult As TimesheetList, ByRef outError As String) As Boolean
    ' NB this function will get the current timesheets or paysheets (as indicated by Type)
    ' Note that the current user does not change the state of the timesheets.
    Dim sAPIDirectory As String = "Timesheets"

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    Return SendAPIQuery(Of TimesheetList)(RequestType.GET, "", Client, sAPIDirectory, outResult, New Query, outError, "", Nothing, Nothing)
  End Function

  ''' <summary>
  ''' Fills both ByRef timesheets on success. When the request fails, neither branch reaches a
  ''' Return, so the function gives the default False and outError holds the reason.
  ''' </summary>
  Public Function GetTimesheets(ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigTimesheet As Timesheet, ByRef outTimesheetToChange As Timesheet, ByRef outError As String) As Boolean
    ' Gets the specified timesheet for the specified period, if Type = TimesheetType.EMPLOYEE, otherwise paysheet
    ' This is the method to use when editing timesheets in the UI. Note that the current user does not change the state of the timesheets.
    Dim sAPIDirectory As String = "Timesheets"

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    ' With Core.FASTER set, one SendAPIQuery overload fills both the original and the copy from
    ' the same response. Otherwise only the original is fetched and the copy is built locally.
    If Core.FASTER Then
      If SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, sAPIDirectory, outOrigTimesheet, outTimesheetToChange, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing) Then
        With outOrigTimesheet
          ' The period fields are non-public, so they are written by reflection. This stamps the
          ' requested StartDate and EndDate onto the object in place of whatever was deserialised.
          ' UpdateTimesheet later reads EndDate from the edited copy.
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, EndDate)
        End With
        With outTimesheetToChange
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChange, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChange, EndDate)
        End With
        Return True
      End If
    Else
      If SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, sAPIDirectory, outOrigTimesheet, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
        With outOrigTimesheet
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, EndDate)
          ' A serialise-and-deserialise round trip gives a separate instance built from the JSON
          ' text. Edits to outTimesheetToChange then leave outOrigTimesheet as the baseline
          ' GetJSONDiff compares against. The dates are set before the copy, so the copy carries
          ' them too.
          outTimesheetToChange = JSONDeserialise(Of Timesheet)(JSONSerialise(outOrigTimesheet))
        End With
        Return True
      End If
    End If
  End Function

  ''' <summary>
  ''' Works like the dated GetTimesheets overload but adds PreSubmit. Here the flag goes out as the
  ''' string "True", not the Boolean True.
  ''' </summary>
  Public Function GetTimesheetsPreSubmit(ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigTimesheet As Timesheet, ByRef outTimesheetToChange As Timesheet, ByRef outError As String) As Boolean
    ' Gets the specified timesheet for the specified period, if Type = TimesheetType.EMPLOYEE, otherwise paysheet
    ' This is the method to use when editing timesheets in the UI. Note that the current user does not change the state of the timesheets.
    Dim sAPIDirectory As String = "Timesheets"

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    If Core.FASTER Then
      If SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, sAPIDirectory, outOrigTimesheet, outTimesheetToChange, New Query("PreSubmit", "True", "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing) Then
        With outOrigTimesheet
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, EndDate)
        End With
        With outTimesheetToChange
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChange, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChange, EndDate)
        End With
        Return True
      End If
    Else
      If SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, sAPIDirectory, outOrigTimesheet, New Query("PreSubmit", "True", "StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing) Then
        With outOrigTimesheet
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheet, EndDate)
          outTimesheetToChange = JSONDeserialise(Of Timesheet)(JSONSerialise(outOrigTimesheet))
        End With
        Return True
      End If
    End If
  End Function

  ''' <summary>
  ''' Adds StaffCode to the dated query and returns a single Timesheet with no editable copy. It is
  ''' suited to read-only use, not the original-and-copy editing pattern.
  ''' </summary>
  Public Function GetTimesheets(ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByVal EndDate As Date, ByVal StaffCode As String, ByRef outResult As Timesheet, ByRef outError As String) As Boolean
    ' Gets the specified dated timesheet for the specified StaffId, if Type = TimesheetType.EMPLOYEE, otherwise dated paysheet
    ' Note that the current user does not change the state of the timesheets.

    Dim sAPIDirectory As String = "Timesheets"

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    Return SendAPIQuery(Of Timesheet)(RequestType.GET, "", Client, sAPIDirectory, outResult, New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(EndDate, "yyyy-MM-dd"), "StaffCode", StaffCode), outError, "", Nothing, Nothing)
  End Function
#End Region
#End Region

#End Region

#Region "Public Function UpdateTimesheet(ByVal AuditDescription As String, ByVal Client As String, ByVal Timesheet As Timesheet, ByRef outError As String) As Boolean"
  ''' <summary>
  ''' OrigTimesheet, UpdatedTimesheet and RefreshLocalCopies are ByRef. After a successful refresh
  ''' the caller's two timesheets are replaced with fresh ones, and RefreshLocalCopies reports
  ''' whether that reload worked.
  ''' </summary>
  Public Function UpdateTimesheet(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByRef OrigTimesheet As Timesheet, ByRef UpdatedTimesheet As Timesheet, ByRef RefreshLocalCopies As LocalCopyRefresh, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    ' EndDate can be sent as different from the end date in the timesheets if you want to change the timesheet period
    ' Note that the current user does not change the state of the timesheets.
    ' OrigTimesheet was the start point for changes in UpdatedTimesheet and must have the same start date.

    If mbDoNotChangeDataOnServer = True Then Return True

    Dim NewTS As Result(Of Timesheet)
    Dim sAPIDirectory As String = "Timesheets"
    Dim sUpdate As String = ""
    Dim loQuery As Query
    Dim lbSent As Boolean

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    NewTS = New Result(Of Timesheet)

    ' See if we need to update anything
    sUpdate = GetJSONDiff(Of Timesheet)(OrigTimesheet, UpdatedTimesheet)

    ' Spaces are stripped before the compare, so a diff of "{ }" also counts as no change. Nothing
    ' is sent then. With a refresh requested, both timesheets are reloaded through GetTimesheets;
    ' otherwise it returns True.
    If sUpdate.Replace(" ", "") = "{}" Then
      ' No changes.
      If RefreshLocalCopies.DoRefresh Then
        Return GetTimesheets(Client, Type, StartDate, UpdatedTimesheet.EndDate, OrigTimesheet, UpdatedTimesheet, outError)
      Else
        Return True
      End If
    End If

    ' StartDate identifies the sheet, while EndDate comes from UpdatedTimesheet. Editing the
    ' copy's EndDate is how the period is changed on the server.
    loQuery = New Query("StartDate", Format(StartDate, "yyyy-MM-dd"), "EndDate", Format(UpdatedTimesheet.EndDate, "yyyy-MM-dd"), "Update", sUpdate)
    If RefreshLocalCopies.DoRefresh Then
      ' Asks the server to return the re-read timesheet in the same PATCH response, which saves a
      ' separate GET.
      loQuery.Parameters.Add(New QueryParameter("Refresh", "True"))
    End If
    lbSent = SendAPIQuery(Of Result(Of Timesheet))(RequestType.PATCH, AuditDescription, Client, sAPIDirectory, NewTS, _
                                                   loQuery, outError, "", Nothing, Nothing)
    ' Warnings are copied whether or not the send succeeded, so callers get any the server
    ' returned even when lbSent is False.
    outWarnings = New List(Of String)
    For liLoop As Integer = 0 To NewTS.Warnings.Count - 1
      outWarnings.Add(NewTS.Warnings(liLoop))
    Next
    ' The local copies are touched only when the PATCH succeeded and a refresh was requested.
    ' Otherwise RefreshLocalCopies keeps its incoming RefreshFailed and FailReason values.
    If lbSent AndAlso RefreshLocalCopies.DoRefresh Then
      If Not NewTS.ReadItemFailed Then
        With NewTS.ReadItem
          ' The returned item gets the same period stamping as in GetTimesheets, with EndDate
          ' taken from the caller's edited copy so a changed period is kept.
          GetType(Timesheet).GetField("mtStartDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(NewTS.ReadItem, StartDate)
          GetType(Timesheet).GetField("mtEndDate", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(NewTS.ReadItem, UpdatedTimesheet.EndDate)
          If Core.FASTER Then
            OrigTimesheet = APIClone(Of Timesheet)(NewTS.ReadItem, UpdatedTimesheet)
          Else
            ' Two separate round trips give independent original and editable objects, so the next
            ' UpdateTimesheet diffs from the server's saved state.
            OrigTimesheet = JSONDeserialise(Of Timesheet)(JSONSerialise(NewTS.ReadItem))
            UpdatedTimesheet = JSONDeserialise(Of Timesheet)(JSONSerialise(NewTS.ReadItem))
          End If
        End With
      End If
      ' The failure flag and reason are recorded even when ReadItemFailed is True. In that case
      ' the caller's timesheets keep their pre-update contents.
      RefreshLocalCopies.RefreshFailed = NewTS.ReadItemFailed
      RefreshLocalCopies.FailReason = NewTS.ReadItemFailReason
    End If
    Return lbSent

  End Function
#End Region

#Region "Public Function DeleteTimesheet(ByVal AuditDescription As String, ByVal Client As String, ByVal FromDate As Date, ByVal ToDate As Date, ByRef outError as string) As Boolean"
  ''' <summary>
  ''' Only StartDate identifies the sheet, and a payroll delete may also remove matching entries in
  ''' the paysheet. The Result is created only to receive the response and is not passed back.
  ''' </summary>
  Public Function DeleteTimesheet(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As TimesheetType, ByVal StartDate As Date, ByRef outError As String) As Boolean
    ' Deletes the specified timesheet
    ' This function is intended to delete an entire payroll timesheet.
    ' Will also cause to be deleted all matching shifts/absence in the corresponding paysheet.

    Dim ts As Result(Of Timesheet)
    Dim sAPIDirectory As String = "Timesheets"

    If mbDoNotChangeDataOnServer = True Then Return True

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    ts = New Result(Of Timesheet)

    Return SendAPIQuery(Of Result(Of Timesheet))(RequestType.DELETE, AuditDescription, Client, sAPIDirectory, ts, New Query("StartDate", Format(StartDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing)

  End Function
#End Region

#Region "Public Function ReplaceTimesheet(ByVal Client As String, ByVal Replacement As Timesheet, ByVal StartDate As Date, ByRef outError as string) As Boolean"
  ''' <summary>
  ''' Replacement is ByRef because API IDs are written into its shifts and splits before sending.
  ''' The caller's object ends up holding the IDs that were sent.
  ''' </summary>
  Public Function ReplaceTimesheet(ByVal AuditDescription As String, ByVal Client As String, ByVal Type As TimesheetType, ByRef Replacement As Timesheet, ByRef outError As String) As Boolean
    ' Replaces the specified timesheet with Replacement.

    Dim sReplacement As String
    Dim loQuery As Query
    Dim sAPIDirectory As String = "Timesheets"
    Dim llNextID As Long
    Dim llNextSplitID As Long

    If mbDoNotChangeDataOnServer = True Then Return True

    If Type = TimesheetType.PAYROLL Then
      sAPIDirectory = "Paysheets"
    End If

    ' Set API_IDs for any new elements
    For liDay As Integer = 0 To Replacement.Days.Count - 1
      ' Runs once per day. A shift or split with an API ID of 0 is treated as new and gets the
      ' next number from its owning list's private counter.
      With Replacement.Days(Replacement.Days.Item(liDay))
        ' Copies the list's next-ID counter locally, assigns from it, then writes it back after
        ' the loop. For example, shifts with IDs 3, 0, 0 and a counter of 4 become 3, 4, 5, and
        ' the counter is stored as 6.
        llNextID = GetType(APIIDList).GetField("mlNextAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(.Shifts)
        For liShift As Integer = 0 To .Shifts.Count - 1
          If GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(.Shifts.Item(liShift)) = 0 Then
            GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(.Shifts.Item(liShift), llNextID)
            llNextID += 1
          End If
          ' Also splits
          llNextSplitID = GetType(APIIDList).GetField("mlNextAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(.Shifts.Item(liShift).Splits)
          For liSplit As Integer = 0 To .Shifts.Item(liShift).Splits.Count - 1
            With .Shifts.Item(liShift)
              If GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(.Splits.Item(liSplit)) = 0 Then
                GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(.Splits.Item(liSplit), llNextSplitID)
                llNextSplitID += 1
              End If
            End With
          Next
          ' Writing the counter back keeps later additions from reusing an ID assigned here. This
          ' holds even when no split was new, since the value is then unchanged.
          GetType(APIIDList).GetField("mlNextAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(.Shifts.Item(liShift).Splits, llNextSplitID)
        Next
        GetType(APIIDList).GetField("mlNextAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(.Shifts, llNextID)
      End With
    Next

    ' The whole timesheet is sent as one query value under "Replace", not as a diff, so every
    ' field in Replacement overwrites the server copy.
    sReplacement = JSONSerialise(Replacement)

    loQuery = New Query("Replace", sReplacement)

    Return SendAPIQuery(Of String)(RequestType.PATCH, AuditDescription, Client, sAPIDirectory, "", loQuery, outError, "", Nothing, Nothing)

  End Function
#End Region

#Region "Public Function MarkAccrualsProcessedFromCentral(ByVal AuditDescription As String, ByVal Client As String, ByVal StartDate as Date, ByRef outErrorAs String) as Boolean"
  ''' <summary>
  ''' Always targets "Paysheets", and the start date goes in the AccrualsProcessed parameter itself,
  ''' not in a separate StartDate.
  ''' </summary>
  Public Function MarkAccrualsProcessedFromCentral(ByVal AuditDescription As String, ByVal Client As String, ByVal StartDate As Date, ByRef outError As String) As Boolean
    ' This will mark the specified payroll timesheet as having had its accruals processed.
    ' If the timesheet is locked, the lock will be removed.
    ' If accruals are not pending, this function will do nothing.

    Dim ts As Result(Of Timesheet)

    If mbDoNotChangeDataOnServer = True Then Return True

    ts = New Result(Of Timesheet)

    Return SendAPIQuery(Of Result(Of Timesheet))(RequestType.PATCH, AuditDescription, Client, "Paysheets", ts, New Query("AccrualsProcessed", Format(StartDate, "yyyy-MM-dd")), outError, "", Nothing, Nothing)
  End Function
#End Region

#Region "Public Function GetUpgradeVersion(ByVal Client as String, ByVal Software as String, ByVal FullPathToParentDirForDLLFiles as String,ByVal CurrentDLLFileNames as List(Of String), ByRef outVersionDetails As VersionDetails, byref outError as string) As Boolean"
  ''' <summary>
  ''' Each listed file is fingerprinted with GetFileChecksum and sent with the software name. A
  ''' missing file makes FileStream throw, and the exception leaves this function before any request
  ''' is sent.
  ''' </summary>
  Public Function GetUpgradeVersion(ByVal Client As String, ByVal Software As String, ByVal FullPathToParentDirForDLLFiles As String, ByVal CurrentDLLFileNames As List(Of String), ByRef outVersionDetails As VersionDetails, ByRef outError As String) As Boolean
    ' e.g. GetUpgradeVersion(Client,"WageLoch"|"WebClock",ParentDir,DLLFileNames)

    ' NB the DLLs are to be stored in the parent directory with the software name as the directory name.

    ' The most recent version of the application files will be returned for listing.

    Dim sCheckDLLs As String
    Dim liLoop As Integer
    Dim lsFilePath As String
    Dim lsHash As String
    Dim lsFullPathToDLLFiles As String
    Dim lbLoadedUsingReflection As Boolean

    ' The check list is built by hand as JSON with unquoted keys, for example
    ' {DLLs:[{File:"a.dll",Checksum:"..."}]}. An empty name list gives {DLLs:[]}.
    sCheckDLLs = "{DLLs:["
    For liLoop = 0 To CurrentDLLFileNames.Count - 1
      ' Names are joined to the parent directory with a backslash, so CurrentDLLFileNames should
      ' hold bare file names or paths relative to it.
      lsFilePath = FullPathToParentDirForDLLFiles & "\" & CurrentDLLFileNames(liLoop)
      lsHash = GetFileChecksum(lsFilePath)

      ' Only the lower-cased file name is sent, not its directory, and both values are escaped so
      ' quotes or backslashes cannot break the JSON.
      sCheckDLLs &= If(liLoop = 0, "", ",") & "{File:""" & EscapeJSONStringValueWithoutQuotes(My.Computer.FileSystem.GetName(lsFilePath).ToLower) & """,Checksum:""" & EscapeJSONStringValueWithoutQuotes(lsHash) & """}"
    Next
    sCheckDLLs &= "]}"

    lsFullPathToDLLFiles = ""

    lbLoadedUsingReflection = False
    Try
      ' System.Reflection.ReflectionContext exists only from .NET Framework 4.5, so finding it
      ' sets the NET45 flag. Any exception from the lookup is ignored and the flag stays False.
      If Type.GetType("System.Reflection.ReflectionContext", False) IsNot Nothing Then
        lbLoadedUsingReflection = True
      End If
    Catch ex As Exception

    End Try

    ' lsFullPathToDLLFiles is passed as an empty string in the SendAPIQuery argument slot after
    ' outError.
    Return SendAPIQuery(Of VersionDetails)(RequestType.GET, "", Client, "Upgrades", outVersionDetails, New Query("Software", Software, "CheckDLLs", sCheckDLLs, "NET45", lbLoadedUsingReflection), outError, lsFullPathToDLLFiles, Nothing, Nothing)
  End Function

  ''' <summary>
  ''' The digest is MD5 over at most 264 bytes, returned as Base64, so every result is a
  ''' 24-character string.
  ''' </summary>
  Public Shared Function GetFileChecksum(ByVal FullPathToFile As String) As String
    Dim llLength As Long = 0

    'Calculated as follows:
    'If filesize is more than 127 bytes (4 x 32 bytes)
    '- Read the first 4 x 32 bytes and the last 4 x 32 bytes.
    'Then add the total size as an 8-byte Long and compute the md5.
    Dim lBytes As New List(Of Byte)
    Dim lbytesContent() As Byte

    Using lFile As New FileStream(FullPathToFile, FileMode.Open, FileAccess.Read)
      Using lReader As New BinaryReader(lFile)
        llLength = lFile.Length
        ' A file of 128 bytes or more contributes its first and last 128 bytes. For a 200-byte
        ' file that is bytes 0–127 and 72–199, which overlap. A file of 127 bytes or fewer
        ' contributes no content, so its checksum depends on its length alone.
        If llLength > 127 Then
          lReader.BaseStream.Position = 0
          lBytes.AddRange(lReader.ReadBytes(4 * 32))
          lReader.BaseStream.Position = llLength - (4 * 32)
          lBytes.AddRange(lReader.ReadBytes(4 * 32))

          lReader.Close()

          lFile.Close()
        End If
      End Using
    End Using
    ' The length is appended as eight bytes in BitConverter's machine byte order. Two files with
    ' the same head and tail still differ if their sizes differ.
    lBytes.AddRange(BitConverter.GetBytes(llLength))

    Using x = New MD5CryptoServiceProvider()
      lbytesContent = x.ComputeHash(lBytes.ToArray())
    End Using

    Return Convert.ToBase64String(lbytesContent)
  End Function
#End Region

#Region "User Settings"
#Region "Public Function GetUserSettings(ByVal Client As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, ByRef outError As String) As Boolean"
  ''' <summary>
  ''' Follows the same FASTER-or-round-trip pattern as GetTimesheets. On failure in the non-FASTER
  ''' branch it falls through and returns False.
  ''' </summary>
  Public Function GetUserSettings(ByVal Client As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, ByRef outError As String) As Boolean
    If Core.FASTER Then
      Return SendAPIQuery(Of UserSettings)(RequestType.GET, "", Client, "UserSettings", outOrigUserSettings, outUserSettingsToChange, New Query, outError, "", Nothing)
    Else
      If SendAPIQuery(Of UserSettings)(RequestType.GET, "", Client, "UserSettings", outOrigUserSettings, New Query, outError, "", Nothing, Nothing) Then
        outUserSettingsToChange = JSONDeserialise(Of UserSettings)(JSONSerialise(outOrigUserSettings))
        Return True
      End If
    End If
  End Function
#End Region

#Region "Public Function GetUserSettings (ByVal SiteNames as List(Of String), ByVal FieldNames as List(Of String), ByRef outUserSettingsList as List (Of UserSettings), ByRef outWarnings as list(of string), ByRef outErrors as String) as boolean"
  ''' <summary>
  ''' Queries settings across several sites at once. The Client argument to SendAPIQuery is an empty
  ''' string, and the site and field lists go to the server as parameters.
  ''' </summary>
  Public Function GetUserSettings(ByVal SiteNames As List(Of String), ByVal FieldNames As List(Of String), ByRef outUserSettingsList As List(Of UserSettings), ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    Dim lResult As ResultList(Of UserSettings)
    Dim lsSiteNames As String
    Dim liLoop As Integer
    Dim lsFieldNames As String

    lResult = New ResultList(Of UserSettings)

    lsSiteNames = ""
    For liLoop = 0 To SiteNames.Count - 1
      ' Names are joined with tabs, so {"A","B"} becomes "A" & vbTab & "B". An empty list sends an
      ' empty string, and a name containing a tab would split into two.
      lsSiteNames &= If(liLoop = 0, "", vbTab) & SiteNames.Item(liLoop)
    Next

    lsFieldNames = ""
    For liLoop = 0 To FieldNames.Count - 1
      lsFieldNames &= If(liLoop = 0, "", vbTab) & FieldNames.Item(liLoop)
    Next

    If SendAPIQuery(Of ResultList(Of UserSettings))(RequestType.GET, "", "", "UserSettings", lResult, _
                                                    New Query("Sites", lsSiteNames, "Fields", lsFieldNames), _
                                                    outError, "", Nothing, Nothing) Then
      ' The output lists are assigned only on success. On failure they keep the caller's values
      ' and the function returns the default False.
      outUserSettingsList = lResult.ReadItem.Items
      outWarnings = New List(Of String)
      For liLoop = 0 To lResult.Warnings.Count - 1
        outWarnings.Add(lResult.Warnings.Item(liLoop))
      Next
      Return True
    End If

  End Function
#End Region

#Region "Public Function UpdateUserSettings(ByVal AuditDescription As String, ByVal Client As String, ByVal OrigUserSettings as UserSettings, ByVal UpdatedUserSettings As UserSettings, outWarnings as list(of string), ByRef outError As String) As Boolean"
  ''' <summary>
  ''' Uses the same diff-and-PATCH pattern as UpdateTimesheet but has no refresh option. Both
  ''' settings objects are ByVal, so the caller's copies are not replaced after sending.
  ''' </summary>
  Public Function UpdateUserSettings(ByVal AuditDescription As String, ByVal Client As String, ByVal OrigUserSettings As UserSettings, ByVal UpdatedUserSettings As UserSettings, ByRef outWarnings As List(Of String), ByRef outError As String) As Boolean
    Dim loResult As Result(Of UserSettings)
    Dim sUpdate As String
    Dim liLoop As Integer
    Dim lbSent As Boolean

    If mbDoNotChangeDataOnServer = True Then Return True

    loResult = New Result(Of UserSettings)

    sUpdate = GetJSONDiff(Of UserSettings)(OrigUserSettings, UpdatedUserSettings)

    If sUpdate.Replace(" ", "") = "{}" Then
      ' No changes.
      Return True
    End If

    lbSent = SendAPIQuery(Of Result(Of UserSettings))(RequestType.PATCH, AuditDescription, Client, "UserSettings",
                                                      loResult, New Query("Update", sUpdate), outError, "", Nothing, Nothing)
    ' As in UpdateTimesheet, warnings are collected even when lbSent is False.
    outWarnings = New List(Of String)
    For liLoop = 0 To loResult.Warnings.Count - 1
      outWarnings.Add(loResult.Warnings(liLoop))
    Next
    Return lbSent
  End Function
#End Region
#End Region

#Region "User settings and mappings"
#Region "GetUserSettingsAndMappings(ByVal Client As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, ByRef outMappings As Mappings, ByRef outError As String) As Boolean"
  ''' <summary>
  ''' A single request with MappingsAlso returns settings and mappings together, wrapped in one
  ''' UserSettingsWithExtras object that is then unpacked.
  ''' </summary>
  Public Function GetUserSettingsAndMappings(ByVal Client As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, ByRef outMappings As Mappings, ByRef outError As String) As Boolean
    Dim uswithextras As UserSettingsWithExtras

    uswithextras = New UserSettingsWithExtras
    If SendAPIQuery(Of UserSettingsWithExtras)(RequestType.GET, "", Client, "UserSettings", uswithextras, New Query("MappingsAlso", True), outError, "", Nothing, Nothing) Then
      outOrigUserSettings = uswithextras.UserSettings
      outMappings = uswithextras.Mappings
      If Core.FASTER Then
        ' Only the user settings get an editable copy. outMappings is passed back as the same
        ' object that was received.
        outUserSettingsToChange = APIClone(Of UserSettings)(outOrigUserSettings)
      Else
        outUserSettingsToChange = JSONDeserialise(Of UserSettings)(JSONSerialise(outOrigUserSettings))
      End If
      Return True
    End If
  End Function
#End Region
#End Region

#End Region

#End Region

#Region "JSON serialisation/deserialisation"

#Region "JSON Deserialise"
#Region "JSONDeserialise(Of T)(ByVal JSON As String) As T"
  ''' <summary>
  ''' Builds a schema for T, creates an instance of T with Activator.CreateInstance, and fills it
  ''' from the parsed JSON tree. T therefore needs a public parameterless constructor, or
  ''' CreateInstance throws.
  ''' </summary>
  Public Shared Function JSONDeserialise(Of T)(ByVal JSON As String) As T
    Dim lReturn As Object = Nothing
    Dim lNodeSchema As clsSchema = New clsSchema
    Dim loType As Type = GetType(T)

    ' The type's Name, not its full name, is passed as the root node name, and the same value goes
    ' to DeserialiseJSONNodeTree below.
    GetNodeSchema(loType.Name, lNodeSchema, loType)

    lReturn = Activator.CreateInstance(loType)
    DeserialiseJSONNodeTree(loType.Name, lReturn, lNodeSchema, ConvertToJSONObject(JSON))

    Return CType(lReturn, T)
  End Function
#End Region

#Region "JSONDeserialise(ByVal JSON As String, ByVal ObjectType As Type) As Object"
  ''' <summary>
  ''' Does the same work as the generic overload but takes the type at run time, so the caller must
  ''' cast the returned Object.
  ''' </summary>
  Public Shared Function JSONDeserialise(ByVal JSON As String, ByVal ObjectType As Type) As Object
    Dim lReturn As Object = Nothing
    Dim lNodeSchema As clsSchema = New clsSchema

    GetNodeSchema(ObjectType.Name, lNodeSchema, ObjectType)

    lReturn = Activator.CreateInstance(ObjectType)
    DeserialiseJSONNodeTree(ObjectType.Name, lReturn, lNodeSchema, ConvertToJSONObject(JSON))

    Return lReturn
  End Function
#End Region
#End Region
#End Region

End Class
