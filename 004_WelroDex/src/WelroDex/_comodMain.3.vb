' Utility routines for the roster module. They cover staff lookups, weekday index arithmetic
' relative to the configured starting weekday, deep cloning through binary serialisation, gzip
' file compression and decompression, error logging, list duplicate checks, and building role-name
' lists from pay groups plus site allowances. CompressFile and DecompressFile pair with their
' private GZip helpers. DecompressFile reads its size field from a position that matches the extra
' trailing byte GZipCompress adds. Clone builds on Serialise, and RemoveInapplicableRoles uses
' Clone so the splits it returns are independent copies.
Option Strict On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module _comodMain

#Region "New"

    Public Function GetFixedHours(ByVal stfUse As clStaff, ByVal StaffCode As String) As Single

        ' An unknown staff code yields 0 rather than an error, so callers cannot tell a missing
        ' staff member from one with zero fixed hours.
        Dim StaffIndex As Integer = GetStaffIndex(stfUse, StaffCode, False)
        If StaffIndex = -1 Then Return 0
        Return stfUse(StaffIndex).FixedHours

    End Function

    Public Function GetGarviDexDayIndexFromDate(ByVal ThisDate As Date) As Integer

        ' Builds the seven weekday names in GarviDex order and matches the date's
        ' culture-formatted day name against them, so the result is -1 if no name matches.
        Dim GenericDays As New List(Of String)
        For i As Integer = 0 To 6
            GenericDays.Add(GetWeekdayNameFromGarviDexDayIndex(i, False))
        Next
        Dim ThisDay As String = ThisDate.ToString("dddd")
        Return GenericDays.IndexOf(ThisDay)

    End Function

    Public Function ConvertDayIndexToMondayBasedDayIndex(ByVal StartingWeekDayIndex As Integer, ByVal ToConvert As Integer) As Integer

        ' Shifts an index counted from the starting weekday into a Monday-based one. For example,
        ' start 2 and index 6 give 8 Mod 7 = 1, which is Tuesday.
        Return (StartingWeekDayIndex + ToConvert) Mod 7

    End Function

    Public Function GetWeekdayNameFromIndex(DayIndex As Integer, StartingWeekDayIndex As Integer, Abbreviate As Boolean) As String
        ' WeekdayName is 1-based with Monday as day 1 here, hence the +1. For example, start 2 and
        ' DayIndex 3 give 5, so WeekdayName(6) is Saturday.
        Dim WeekdayIndex As Integer = (StartingWeekDayIndex + DayIndex) Mod 7
        Return WeekdayName(WeekdayIndex + 1, Abbreviate, FirstDayOfWeek.Monday)
    End Function

    Public Function GetWeekdayNameFromGarviDexDayIndex(DayIndex As Integer, Abbreviate As Boolean) As String
        ' Same arithmetic as GetWeekdayNameFromIndex, but the start comes from the loaded GarviDex
        ' settings, so results change if those settings change.
        Dim WeekdayIndex As Integer = (_comodFiles.GarviDex.StartingWeekDayIndex + DayIndex) Mod 7
        Return WeekdayName(WeekdayIndex + 1, Abbreviate, FirstDayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Deep-clones an object by serialising and deserialising it.
    ''' </summary>
    Public Function Serialise(ByVal obj As Object) As Object
        ' BinaryFormatter needs every type in the object graph to be serialisable, or Serialize
        ' throws; the deserialised graph shares no references with the input.
        Dim stream As New MemoryStream()
        Dim serializer As BinaryFormatter = New BinaryFormatter()
        serializer.Serialize(stream, obj)
        stream.Seek(0, SeekOrigin.Begin)
        Return serializer.Deserialize(stream)
    End Function

    Public Sub CompressFile(InFileName As String, OutFileName As String)

        Dim SourceFile As New StreamReader(InFileName)
        ' The whole file is read into one array sized from the stream length; an empty file gives
        ' a zero-length array.
        Dim Data(CInt(SourceFile.BaseStream.Length - 1)) As Byte
        SourceFile.BaseStream.Read(Data, 0, CInt(SourceFile.BaseStream.Length))
        SourceFile.Close()
        Dim CompressedData = GZipCompress(Data)
        Dim DestinationFile As New StreamWriter(OutFileName)
        DestinationFile.BaseStream.Write(CompressedData, 0, CompressedData.Length)
        DestinationFile.Close()

    End Sub

    Private Function GZipCompress(data As Byte()) As Byte()
        Dim output As Byte()
        Dim ms As New MemoryStream()
        Dim cs As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)
        cs.Write(data, 0, data.Length)
        cs.Close()
        ms.Position = 0
        ' ReDim takes an upper bound, so the array is one byte longer than the compressed stream
        ' and ends in a zero byte. Files written by CompressFile therefore carry that extra
        ' trailing byte.
        ReDim output(CInt(ms.Length))
        ms.Read(output, 0, output.Length)
        ms.Close()
        Return output
    End Function

    Public Function DecompressFile(InFileName As String, OutFileName As String) As Boolean

        Dim Gzip As StreamReader = Nothing
        Dim Data As Byte() = Nothing
        Dim UncompressedData As Byte() = Nothing
        Try
            Gzip = New StreamReader(InFileName)
            ReDim Data(CInt(Gzip.BaseStream.Length - 1))
            Gzip.BaseStream.Read(Data, 0, CInt(Gzip.BaseStream.Length))
            Gzip.Close()
            UncompressedData = GZipDecompress(Data)
            ' A Nothing result means GZipDecompress hit an exception, and this is reported as
            ' False without creating the output file.
            If UncompressedData Is Nothing Then Return False
            Dim SaveDecomp As New StreamWriter(OutFileName)
            SaveDecomp.BaseStream.Write(UncompressedData, 0, UncompressedData.Length)
            SaveDecomp.Close()
            Return True
        Catch
            ' Any I/O or decompression exception is swallowed and reported only through the False
            ' return.
            Return False
        End Try

    End Function

    Private Function GZipDecompress(gzip As Byte()) As Byte()

        Dim decompressed As Byte()

        Try
            Dim ms As New MemoryStream(gzip)
            'create a gzip stream from the original input data
            Dim cs As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Decompress)
            'the first four bytes at the end of the gzip stream contain the decompressed size
            Dim sizeData(3) As Byte
            ' Reads the size field from five bytes before the end, one further back than the
            ' standard gzip trailer. This matches the extra zero byte that GZipCompress appends to
            ' its output.
            ms.Position = ms.Length - (sizeData.Length + 1)
            ms.Read(sizeData, 0, sizeData.Length)
            Dim originalSize As Integer = BitConverter.ToInt32(sizeData, 0)
            'reset position in input stream to zero
            ms.Position = 0

            ' The buffer is sized from the stored length, so the read loop fills at most that many
            ' bytes and stops early if the stream ends first.
            ReDim decompressed(originalSize - 1)
            Dim totalRead As Integer = 0
            Do While totalRead < originalSize
                Dim bytesRead As Integer = cs.Read(decompressed, totalRead, originalSize - totalRead)
                If bytesRead = 0 Then Exit Do
                totalRead += bytesRead
            Loop
            cs.Close()
            ms.Close()
        Catch ex As Exception
            Return Nothing
        End Try

        Return decompressed

    End Function

    Public Function StringToByteArray(ByVal Str As String) As Byte()
        ' ASCII encoding turns any character outside 0-127 into '?', so non-ASCII text does not
        ' survive a round trip through ByteArrayToString.
        Dim enc As System.Text.Encoding = New System.Text.ASCIIEncoding()
        Return enc.GetBytes(Str)
    End Function

    Public Function ByteArrayToString(ByVal ByteArray() As Byte) As String
        Dim enc As System.Text.Encoding = New System.Text.ASCIIEncoding()
        Return enc.GetString(ByteArray)
    End Function

    Public Function Clone(Of objType)(ByVal ToClone As objType) As objType
        ' A Nothing input returns Nothing without serialising, since serialising Nothing would
        ' throw.
        If ToClone Is Nothing Then Return Nothing
        Return DirectCast(Serialise(ToClone), objType)
    End Function

    Public Function Clone(ByVal ToClone As clAccess) As clAccess

        If ToClone Is Nothing Then Return Nothing
        ' After the serialisation clone, each cloned user is paired with the original user at the
        ' same index. SetAPIPermissionsAfterClone then receives values read from that original, so
        ' both Users lists must have the same order and count.
        Dim ClonedAccess As clAccess = Clone(Of clAccess)(ToClone)
        For i As Integer = 0 To ClonedAccess.Users.Count - 1
            ClonedAccess.Users(i).SetAPIPermissionsAfterClone(ToClone.Users(i).GetMainSiteAPIPermissionsBeforeClone, ToClone.Users(i).GetAPIPermissionsBeforeClone)
        Next
        Return ClonedAccess
    End Function

    Public Sub LogError(e As Exception, Optional Location As String = "")

        Dim FilePath As String
        ' Each assembly appends to its own log file under the user's roaming application data
        ' folder; CreateDirectory does nothing if the folder already exists.
        FilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BridaTo Cloud Roster\Errors\CloudRoster_" & My.Application.Info.AssemblyName & ".log"
        My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(FilePath))
        Dim ToWrite As String = My.Application.Info.AssemblyName & "App Version: " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision & vbNewLine
        Dim ErrorBreak As String = "-----------------------------------------------------------------------------------------------------------------------------" & vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "-----------------------------------------------------------------------------------------------------------------------------"
        ToWrite &= Format(Now, "")
        If Not Location = "" Then
            ToWrite &= "Within: " & Location & vbNewLine & GetError(e)
        Else
            ToWrite &= GetError(e)
        End If
        ' Only one level of inner exception is logged; deeper nested exceptions are not written.
        If e.InnerException IsNot Nothing Then
            ToWrite &= vbNewLine & "Inner Exception: " & GetError(e.InnerException)
        End If
        ToWrite &= vbNewLine & ErrorBreak & vbNewLine
        ' The final True appends, so the log keeps growing across runs.
        My.Computer.FileSystem.WriteAllText(FilePath, ToWrite, True)

    End Sub

    Public Function GetDayIndex(FromDate As Date) As Integer

        Dim DayIndex As Integer = DatePart(DateInterval.Weekday, FromDate, FirstDayOfWeek.Monday) - 1
        ' This is the inverse of GetWeekdayNameFromGarviDexDayIndex. Adding 7 keeps the value
        ' non-negative. For example, with start 2 (Wednesday), a Monday (0) gives (7 - 2 + 0) Mod
        ' 7 = 5.
        Return (7 - GarviDex.StartingWeekDayIndex + DayIndex) Mod 7

    End Function

    Public Function GetDayIndexFromMonday(FromDate As Date) As Integer

        ' DatePart with Monday as first day returns 1 to 7, so this gives 0 for Monday through 6
        ' for Sunday; the +7 Mod 7 leaves that range unchanged.
        Dim DayIndex As Integer = DatePart(DateInterval.Weekday, FromDate, FirstDayOfWeek.Monday) - 1
        Return (7 + DayIndex) Mod 7

    End Function

    Public Function ListAlreadyContains(ByVal ListToCheck As ListView, ByVal ItemToCheck As String, ByVal IgnoreSelectedItem As Boolean, Optional ByVal IgnoreCasing As Boolean = False) As Boolean

        ' The first matching text decides the result, except that a selected match is skipped when
        ' IgnoreSelectedItem is True, letting an item being edited keep its own name.
        For i As Integer = 0 To ListToCheck.Items.Count - 1
            Dim AlreadyContains As Boolean
            If IgnoreCasing Then
                AlreadyContains = ListToCheck.Items(i).Text.ToUpper = ItemToCheck.ToUpper
            Else
                AlreadyContains = ListToCheck.Items(i).Text = ItemToCheck
            End If
            If AlreadyContains Then
                ' A selected match returns True unless IgnoreSelectedItem is set; an unselected
                ' match returns True at the next check either way.
                If ListToCheck.SelectedItems.Contains(ListToCheck.Items(i)) Then
                    If IgnoreSelectedItem Then
                        Continue For
                    Else
                        Return True
                    End If
                End If
                Return True
            End If
        Next
        Return False

    End Function

    Public Function GetAllRoles(payUse As clGroups.clPayGroup) As List(Of String)

        ' Pay group role names come first, then every site allowance name; duplicates between the
        ' two are not removed.
        Dim RolesToReturn As New List(Of String)
        For i As Integer = 0 To payUse.Roles.Count - 1
            RolesToReturn.Add(payUse.Roles(i).Name)
        Next
        For i As Integer = 0 To SiteSettings.Allowances.Count - 1
            RolesToReturn.Add(SiteSettings.Allowances(i).Name)
        Next
        Return RolesToReturn

    End Function

    ''' <summary>
    ''' Same as the clGroups.clPayGroup overload, for the PayGroup type.
    ''' </summary>
    Public Function GetAllRoles(payUse As PayGroup) As List(Of String)

        Dim RolesToReturn As New List(Of String)
        For i As Integer = 0 To payUse.Roles.Count - 1
            RolesToReturn.Add(payUse.Roles(i).Name)
        Next
        For i As Integer = 0 To SiteSettings.Allowances.Count - 1
            RolesToReturn.Add(SiteSettings.Allowances(i).Name)
        Next
        Return RolesToReturn

    End Function

    Public Function GetRolesCountedInWorkedHours(payUse As clGroups.clPayGroup, Optional includeLeave As Boolean = False, Optional IncludePaidHoursInLeave As Boolean = True) As List(Of String)

        Dim RolesToReturn As New List(Of String)
        For i As Integer = 0 To payUse.Roles.Count - 1
            ' Leave roles are checked against their rule columns only when IncludePaidHoursInLeave
            ' is False. The scan stops at the first rule column marked ExclFromHrsPaid, and rules
            ' whose column is not found leave the flag unchanged.
            Dim ExclFromHrsPaid As Boolean = False
            If Not IncludePaidHoursInLeave Then
                For i2 As Integer = 0 To payUse.Roles(i).Rules.Count - 1
                    Dim ColToCheck As String = payUse.Roles(i).Rules(i2).Col
                    Dim ColIndex As Integer = payUse.IndexOfColumn(ColToCheck)
                    If ColIndex <> -1 Then
                        ExclFromHrsPaid = payUse.Columns(ColIndex).ExclFromHrsPaid
                    End If
                    If ExclFromHrsPaid Then Exit For
                Next
            End If
            ' Worked roles are always included. A leave role needs includeLeave, and when
            ' IncludePaidHoursInLeave is False it must have no excluded column. For example, a
            ' leave role with rules on columns A (not excluded) and B (excluded) is dropped when
            ' called with True, False.
            If payUse.Roles(i).IsWorked OrElse (includeLeave AndAlso payUse.Roles(i).IsLeave AndAlso (IncludePaidHoursInLeave OrElse Not ExclFromHrsPaid)) Then
                RolesToReturn.Add(payUse.Roles(i).Name)
            End If
        Next
        ' Allowance names are appended regardless of the flags.
        For i As Integer = 0 To SiteSettings.Allowances.Count - 1
            RolesToReturn.Add(SiteSettings.Allowances(i).Name)
        Next
        Return RolesToReturn

    End Function

    Public Function GetRolesCountedInWorkedHours(payUse As PayGroup, Optional includeLeave As Boolean = False, Optional IncludePaidHoursInLeave As Boolean = True) As List(Of String)

        Dim RolesToReturn As New List(Of String)
        For i As Integer = 0 To payUse.Roles.Count - 1
            Dim ExclFromHrsPaid As Boolean = False
            If Not IncludePaidHoursInLeave Then
                For i2 As Integer = 0 To payUse.Roles(i).Rules.Count - 1
                    Dim ColToCheck As String = payUse.Roles(i).Rules(i2).Col
                    ' Column lookup goes through the API helper module because this overload works
                    ' on PayGroup rather than clPayGroup; the selection rules are the same.
                    Dim ColIndex As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payUse, ColToCheck)
                    If ColIndex <> -1 Then
                        ExclFromHrsPaid = payUse.Columns(ColIndex).ExclFromHrsPaid
                    End If
                    If ExclFromHrsPaid Then Exit For
                Next
            End If
            If payUse.Roles(i).IsWorked OrElse (includeLeave AndAlso payUse.Roles(i).IsLeave AndAlso (IncludePaidHoursInLeave OrElse Not ExclFromHrsPaid)) Then
                RolesToReturn.Add(payUse.Roles(i).Name)
            End If
        Next
        For i As Integer = 0 To SiteSettings.Allowances.Count - 1
            RolesToReturn.Add(SiteSettings.Allowances(i).Name)
        Next
        Return RolesToReturn

    End Function

    Public Function RemoveInapplicableRoles(ByVal Splits As List(Of clSubmitted.clPaidSplit), ByVal ApplicableRoles As List(Of String)) As List(Of clSubmitted.clPaidSplit)

        Dim SplitsToReturn As New List(Of clSubmitted.clPaidSplit)
        For i As Integer = 0 To Splits.Count - 1
            ' Splits with no role type are always kept. Matching against ApplicableRoles is exact
            ' and case-sensitive.
            If Splits(i).RoleType = "" OrElse ApplicableRoles.Contains(Splits(i).RoleType) Then
                ' Kept splits are deep copies, so changing the returned list does not affect the
                ' input splits.
                SplitsToReturn.Add(Clone(Of clSubmitted.clPaidSplit)(Splits(i)))
            End If
        Next
        Return SplitsToReturn

    End Function

    Public Function ShowOnTimesheet(stfUse As clStaff, StaffCode As String, ForReportOnly As Boolean) As Boolean

        Dim StaffIndex As Integer = GetStaffIndex(stfUse, StaffCode, True)
        ' Unknown staff and staff without DoNotShowOnTimesheet are shown. Hidden staff appear only
        ' in reports, and only when HideOnReports is False.
        If StaffIndex = -1 Then Return True
        If Not stfUse(StaffIndex).DoNotShowOnTimesheet Then Return True
        If ForReportOnly Then
            Return Not stfUse(StaffIndex).HideOnReports
        End If
        Return False

    End Function

#End Region

End Module
End Namespace
