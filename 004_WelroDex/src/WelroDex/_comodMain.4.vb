Imports System.Data.SqlClient
Imports System.Xml
Imports System.Security
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports SolriNia
Imports ObsaTo.ClientAPI.WageLochEntities

Imports System.Collections.Generic ' List
Imports System.Web.Script.Serialization ' JavaScriptSerializer
Imports System.Xml.Serialization ' XmlSerializer

Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports C1.C1Excel
Imports MemCompressor
Imports System.Reflection


Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Determine the pay group of a staff member.
    ''' </summary>
    ''' <param name="stfUse">Reference to a staff object, currently being processed.</param>
    ''' <param name="StaffCode">The Staff Member to use.</param>
    ''' <returns>Return the pay group, if found (otherwise returns an empty string).
    ''' </returns>
    Public Function GetPayGroupName(ByVal stfUse As clStaff, ByVal StaffCode As String) As String
        Dim I As Integer
        Dim strReturn As String

        I = stfUse.IndexOf(StaffCode, True)
        ' IndexOf returns -1 when the staff code is not found.
        If I = -1 Then
            Return ""
        End If

        strReturn = stfUse(I).PayGroup

        Return strReturn

    End Function

    ''' <summary>
    ''' Check that the selected start date falls on the first day of the pay week and,
    ''' for fortnightly processing, on an appropriate week of the fortnight.
    ''' </summary>
    ''' <param name="CheckDate">Start date to check.</param>
    ''' <param name="ForRoster">True if checking a roster date rather than a timesheet date.</param>
    ''' <param name="SiteSettings">Settings of the current site.</param>
    ''' <returns>An empty string if the date is valid, otherwise the message to display.</returns>
    Public Function CheckStartDateFallsOnValidDay(ByVal CheckDate As Date, ByVal ForRoster As Boolean, ByVal SiteSettings As clSiteSettings) As String
        Dim dtmPayDate As Date
        Dim blnPayFortnightly As Boolean

        Dim strReturn As String

        Dim fortnightlyCheck As Boolean
        Dim bln2ndWeek As Boolean

        ' Formatting and parsing back drops the time of day, so the later equality checks against
        ' the pay date compare whole days.
        CheckDate = CDate(Format(CheckDate, "dd-MM-yyyy"))

        ' Weekday with Monday first gives 1 to 7, so subtracting 1 makes Monday 0. For example,
        ' Wednesday gives 3 - 1 = 2, which is then compared with the 0-based StartingWeekDayIndex.
        If Weekday(CheckDate, FirstDayOfWeek.Monday) - 1 = GarviDex.StartingWeekDayIndex Then
            If ForRoster Then
                blnPayFortnightly = GarviDex.FortnightlyRoster
            Else
                blnPayFortnightly = GarviDex.FortnightlyTimesheet
            End If

            If blnPayFortnightly Then
                If GarviDex.CentralisedPayrollBureau Then
                    dtmPayDate = CDate(Format(GarviDex.CentralisedPayrollStartDate, "dd-MM-yyyy"))
                Else
                    dtmPayDate = SiteSettings.StartDateOfFirstTimesheet
                End If

                ' A weekly site accepts any date on the starting weekday, even when the
                ' fortnightly flag is set.
                If GarviDex.Sites(0).ProcessWeekly Then
                    strReturn = ""
                ElseIf dtmPayDate > CheckDate AndAlso Not ForRoster Then
                    strReturn = "Date selected MUST match the commencing date of payroll period enterred from the payroll code screen." & CStr(dtmPayDate) & "."
                Else
                    While dtmPayDate > CheckDate
                        dtmPayDate = dtmPayDate.AddDays(-14)
                    End While

                    ' Steps the anchor forward a fortnight at a time until it reaches or passes
                    ' CheckDate. With anchor 1st, CheckDate 15th lands exactly (first week) and
                    ' CheckDate 8th stops at 15th (second week).
                    While dtmPayDate < CheckDate
                        dtmPayDate = dtmPayDate.AddDays(14)
                    End While

                    'Determine if checkdate is valid or not.
                    bln2ndWeek = (dtmPayDate <> CheckDate)
                    fortnightlyCheck = True
                    ' Alternate-fortnight sites accept only second-week dates; all other sites
                    ' accept only dates that begin a fortnight.
                    If GarviDex.Sites(0).ProcessOnAlternateFortnights Then
                        fortnightlyCheck = bln2ndWeek
                    Else
                        fortnightlyCheck = Not bln2ndWeek
                    End If

                    If fortnightlyCheck Then
                        strReturn = ""
                    Else
                        strReturn = "Date selected MUST start on an appropriate week, NOT processed week."
                    End If
                End If
            Else
                strReturn = ""
            End If
        Else
            ' WeekdayName is 1-based from Monday, so the index is shifted back up by one.
            strReturn = "Date selected MUST start on " & WeekdayName(GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) & "."
        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' Get the correct clock file name based on the date passed in.
    ''' </summary>
    ''' <param name="ClockDate">The clock date for which we need to get the filename.</param>
    ''' <returns>String filename of the start of the week, with the .csv extension if requested.</returns>
    Public Function GetClockFileName(ByVal ClockDate As Date, Optional ByVal IncludeExtension As Boolean = True) As String
        Dim strReturn As String
        Dim dtmClockdate As Date

        ' DayOfWeek counts from Sunday = 0, so this backs up to the Sunday of that week. For
        ' example, Wednesday (3) goes back 3 days, and a Sunday is unchanged.
        dtmClockdate = ClockDate.AddDays(-ClockDate.DayOfWeek)
        ' The time of day does not affect the name; only the date and DateFormatName do.
        strReturn = Format$(dtmClockdate, clClockTimes.CLOCKFILE_DATE_FORMAT)
        If IncludeExtension Then strReturn = strReturn & ".csv"

        Return strReturn

    End Function

    ''' <summary>
    ''' Determine if the start date falls in the second week of a fortnight.
    ''' </summary>
    ''' <param name="IsFortnightly">True if fortnightly processing.</param>
    ''' <param name="StartDate">The date to calculate from.</param>
    ''' <param name="StartDateOfFirsttimesheet">The initial start date.</param>
    ''' <returns>True if it is the second week (relevent for fortnightly processing).</returns>
    ''' <remarks>
    ''' if it is weekly then it should always return false (i.e. the first week)
    ''' </remarks>
    Public Function IsSecondWeekOfFortnight(ByVal IsFortnightly As Boolean, ByVal StartDate As Date, ByVal StartDateOfFirsttimesheet As Date) As Boolean
        Dim blnReturn As Boolean
        Dim TS1 As TimeSpan
        Dim strDate As String
        Dim strFirstDate As String

        If IsFortnightly Then
            strDate = Format$(StartDate, "dd-MM-yyyy")
            strFirstDate = Format$(StartDateOfFirsttimesheet, "dd-MM-yyyy")

            ' Both dates were reduced to whole days, so Days counts calendar days with no
            ' partial-day rounding.
            TS1 = CDate(strDate) - CDate(strFirstDate)
            ' Mod keeps the sign of the day count, so earlier dates give negative remainders and
            ' Abs folds them. 21 days gives 7, the second week, and 28 days gives 0, the first
            ' week.
            blnReturn = (Math.Abs(TS1.Days Mod 14) >= 7)

        Else
            blnReturn = False
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' This function will sort in ascending order of Code.
    ''' Codes that are both numeric are compared as numbers, otherwise as strings.
    ''' Empty codes are placed after non-empty codes.
    ''' When both codes are empty it will consider the Name.
    ''' </summary>
    ''' <param name="Name1">Name of first item to be compared.</param>
    ''' <param name="Name2">Name of second item to be compared.</param>
    ''' <param name="Code1">Code of first item to be compared.</param>
    ''' <param name="Code2">Code of second item to be compared.</param>
    ''' <returns>Comparison of the two items.</returns>
    Public Function ComparePayrollCodes(ByVal Name1 As String, ByVal Name2 As String,
                                        ByVal Code1 As String, ByVal Code2 As String) As Integer
        Dim intReturn As Integer
        Dim dblCode As Single

        ' Empty codes sort after every non-empty code; only when both are empty do the names
        ' decide.
        If Code1 = "" Then
            'Can't tell yet
            If Code2 = "" Then
                GoTo PASS_THROUGH
            Else
                Return 1
            End If
        ElseIf Code2 = "" Then
            Return -1
        End If

        ' Numeric codes compare by value, so "9" sorts before "10". Numerically equal codes return
        ' 0 without looking at the names.
        If IsNumeric(Code1) Then
            If IsNumeric(Code2) Then
                dblCode = CSng(Code1)
                Return dblCode.CompareTo(CSng(Code2))
            Else
                Return String.Compare(Code1, Code2)
            End If
        Else
            Return String.Compare(Code1, Code2)
        End If
PASS_THROUGH:
        'If it got to here they are equal so they can be sorted whichever way.
        Return String.Compare(Name1, Name2)

    End Function

    ''' <summary>
    ''' Ensure string contains only numbers.
    ''' </summary>
    ''' <param name="Value">String to check.</param>
    ''' <returns>Returns true if only numbers.</returns>
    Private Function IsValidNumericString(ByVal Value As String) As Boolean
        'Tests that a string contains only numbers

        Dim j As Integer
        Dim str As String
        Dim z As Char

        str = Value
        ' An empty string skips the loop and returns True. Only the characters 0 to 9 pass, so
        ' signs, points and spaces fail.
        For j = 0 To str.Length - 1
            z = str.Chars(j)
            If z < "0"c OrElse z > "9"c Then
                GoTo INVALID_EXIT
            End If
        Next j
        Return True
INVALID_EXIT:
        Return False

    End Function

    ''' <summary>
    ''' Gets the HourlyRate loaded and multiplied by the Multiplier
    '''  based on the CasLoad structure.
    ''' </summary>
    ''' <param name="BaseRate">HourlyRate we're dealing with (is either the BaseRate and CalcRate).</param>
    ''' <param name="Multiplier">Multiplier to apply.</param>
    ''' <param name="CasLoad">CASual LOADing to be applied to HourlyRate.</param>
    ''' <param name="NoCasLoadApplicToCol">True if casual loading does not apply to the column.</param>
    ''' <returns>CasLoadRate</returns>
    ''' <remarks>
    ''' This function is to be used when the CasLoadRate is being applied to the BaseRate.
    ''' This should also be used to get the cas load rate on an incremental (non-base rate).
    ''' </remarks>
    Public Function GetHourlyRateLoadedAndMultiplied(ByVal BaseRate As Single, ByVal Multiplier As Single, ByVal CasLoad As clGroups.clCasLoad, ByVal NoCasLoadApplicToCol As Boolean) As Single
        Dim CasLoadRate As Single
        Dim BaseRateBeforeCasLoad As Single
        Dim NewCalcRate As Single

        ' With loading unused or excluded for this column, the result is just rate times
        ' multiplier.
        If CasLoad.Use AndAlso NoCasLoadApplicToCol = False Then
            ' With a 25% loading already in a BaseRate of 25, the unloaded rate is 20. At
            ' multiplier 1.5, AddToCalc gives 20 * 1.75 = 35, BeforeCalc gives 37.5, and After
            ' gives 30. At multiplier 1, After keeps 25.
            If CasLoad.InBase Then
                'Need to remove the cas loading rate from the base rate.
                BaseRateBeforeCasLoad = ((BaseRate * 100) / (100 + CasLoad.Percent))

                If CasLoad.AddToCalc Then
                    CasLoadRate = BaseRateBeforeCasLoad * (Multiplier + CasLoad.Percent / 100)
                ElseIf CasLoad.BeforeCalc Then
                    CasLoadRate = BaseRate * Multiplier
                Else
                    'After Calculation
                    CasLoadRate = IIf(Multiplier = 1, BaseRate, BaseRateBeforeCasLoad * Multiplier)
                End If
            Else
                'Not contained in the base rate. This is the easy one.

                'Get Pay plus Casual
                NewCalcRate = BaseRate * (100 + CasLoad.Percent) / 100

                If CasLoad.AddToCalc Then
                    ' A zero multiplier yields 0 here rather than the loading alone (20 * 0.25 =
                    ' 5).
                    If Multiplier = 0 Then
                        CasLoadRate = 0
                    Else
                        CasLoadRate = BaseRate * (Multiplier + CasLoad.Percent / 100)
                    End If

                ElseIf CasLoad.BeforeCalc Then
                    CasLoadRate = NewCalcRate * Multiplier

                Else
                    'After Calculation
                    CasLoadRate = IIf(Multiplier = 1, NewCalcRate, BaseRate * Multiplier)
                End If
            End If
        Else
            CasLoadRate = BaseRate * Multiplier
        End If

        Return CasLoadRate
    End Function

    ''' <summary>
    ''' This overload repeats the same calculation for the ObsaTo.Core.CasLoad type, so any
    ''' change to one must be made to both.
    ''' </summary>
    Public Function GetHourlyRateLoadedAndMultiplied(ByVal BaseRate As Single, ByVal Multiplier As Single, ByVal CasLoad As ObsaTo.Core.CasLoad, ByVal NoCasLoadApplicToCol As Boolean) As Single

        Dim CasLoadRate As Single
        Dim BaseRateBeforeCasLoad As Single
        Dim NewCalcRate As Single

        If CasLoad.Use AndAlso NoCasLoadApplicToCol = False Then
            If CasLoad.InBase Then
                'Need to remove the cas loading rate from the base rate.
                BaseRateBeforeCasLoad = ((BaseRate * 100) / (100 + CasLoad.Percent))

                If CasLoad.AddToCalc Then
                    CasLoadRate = BaseRateBeforeCasLoad * (Multiplier + CasLoad.Percent / 100)
                ElseIf CasLoad.BeforeCalc Then
                    CasLoadRate = BaseRate * Multiplier
                Else
                    'After Calculation
                    CasLoadRate = IIf(Multiplier = 1, BaseRate, BaseRateBeforeCasLoad * Multiplier)
                End If
            Else
                'Not contained in the base rate. This is the easy one.

                'Get Pay plus Casual
                NewCalcRate = BaseRate * (100 + CasLoad.Percent) / 100

                If CasLoad.AddToCalc Then
                    If Multiplier = 0 Then
                        CasLoadRate = 0
                    Else
                        CasLoadRate = BaseRate * (Multiplier + CasLoad.Percent / 100)
                    End If

                ElseIf CasLoad.BeforeCalc Then
                    CasLoadRate = NewCalcRate * Multiplier

                Else
                    'After Calculation
                    CasLoadRate = IIf(Multiplier = 1, NewCalcRate, BaseRate * Multiplier)
                End If
            End If
        Else
            CasLoadRate = BaseRate * Multiplier
        End If

        Return CasLoadRate
    End Function


End Module
End Namespace
