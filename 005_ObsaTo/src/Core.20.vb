' Reads one JSON value, including the extended forms ObjectId("…"), ISODate("…"),
' Timestamp(seconds, increment) and NumberLong(…), from a stream one character at a time, then
' stores it in a schema-described field of a target object and, if asked, of a clone. Each loop
' pass runs in one of two phases. Until FoundTypeIndicator is set, leading whitespace is skipped
' and the first character selects ValueType, consuming any fixed prefix. After that, characters
' build up in s until the value's terminator, when the value is converted, written through
' SchemaItem.SetValue and the routine returns. Objects and arrays go at once to the matching
' recursive routine in the class. outLastCharRead hands the reader's position back to the caller.
Imports System.IO
Imports System.Text

Imports Newtonsoft.Json.Linq
Imports System.Reflection
Partial Public Class Core

    ' Repeats START_ISODATE, START_OBJECTID in Core.vb (lines 9-17).
#If False Then
    Private Const START_ISODATE As String = "ISODATE(" & ControlChars.Quote
    Private Const START_OBJECTID As String = "OBJECTID(" & ControlChars.Quote
#End If


    ''' <summary>
    ''' SchemaItem set to Nothing means the value is parsed only to advance the stream, and nothing
    ''' is stored. intoObject and outClone get the same converted value, and outClone is written
    ''' only when PerformClone is True. On return, outLastCharRead holds whatever the closing helper
    ''' or recursive routine left there.
    ''' </summary>
    Private Shared Sub RecurseJSONValue(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal FromStream As Stream, ByRef outLastCharRead As Char?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)

        ' Only has meaning once FoundTypeIndicator is True, and it is set in the same pass that
        ' raises that flag.
        Dim ValueType As JSONParser.JSONValue.Type = Nothing
        ' Switches the loop from type detection to value accumulation. Whitespace clears it again,
        ' so it stays True only once a real value has started.
        Dim FoundTypeIndicator As Boolean = False
        ' Set by a backslash in STRING, OBJECT_ID, ISO_DATE and LONG values, so the next character
        ' is decoded as an escape and never treated as a terminator.
        Dim InEscape As Boolean = False
        ' Stays Nothing until a type is chosen. Every branch that leaves FoundTypeIndicator True
        ' and keeps looping creates it, so the accumulation phase can always append.
        Dim s As StringBuilder = Nothing
        ' For TIMESTAMP only: False while the seconds digits are read, and True after the comma,
        ' where the remaining digits are checked but not kept.
        Dim MillisecondsIndicated As Boolean = False

        '** Get the next character
        outLastCharRead = ReadUnicode(FromStream)
        ' A Nothing character means the stream has ended. Each valid value leaves the loop through
        ' Exit Sub, so reaching the end of the loop always leads to an exception.
        While outLastCharRead IsNot Nothing

            ' The accumulation phase. ValueType decides which characters end the value and how s
            ' is converted.
            If FoundTypeIndicator Then

                Select Case ValueType
                    Case JSONParser.JSONValue.Type.STRING
                        If InEscape Then
                            If outLastCharRead = "u" Then
                                Dim c1 As Char? = ReadUnicode(FromStream)
                                If c1 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim c2 As Char? = ReadUnicode(FromStream)
                                If c2 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim c3 As Char? = ReadUnicode(FromStream)
                                If c3 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim c4 As Char? = ReadUnicode(FromStream)
                                If c4 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim sFirstByte As String = c1 & c2
                                Dim sSecondByte As String = c3 & c4
                                Dim bytes(1) As Byte
                                ' Each hex digit is at most 15, so 15*16+15 = 255 still fits the
                                ' Byte arithmetic. A non-hex digit makes Convert.ToByte throw.
                                bytes(0) = Convert.ToByte(CStr(sSecondByte(0)), 16) * CByte(16) + Convert.ToByte(CStr(sSecondByte(1)), 16)
                                bytes(1) = Convert.ToByte(CStr(sFirstByte(0)), 16) * CByte(16) + Convert.ToByte(CStr(sFirstByte(1)), 16)
                                s.Append(ChrW(CInt(bytes(1)) * 256 + bytes(0)))
                            Else
                                ' Any other escaped character, such as n or a quote, is turned
                                ' into its literal form by ProcessEscapedStringValue.
                                s.Append(ProcessEscapedStringValue(outLastCharRead))
                            End If
                            InEscape = False
                        Else
                            Select Case outLastCharRead.Value
                                Case ControlChars.Quote
                                    ' The closing quote ends the string. The helper moves the
                                    ' reader past it, so the caller sees the character after the
                                    ' value.
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                                    ' An empty string "" is stored as an empty string, not
                                    ' Nothing.
                                    If SchemaItem IsNot Nothing Then
                                        SchemaItem.SetValue(intoObject, s.ToString)
                                        If PerformClone Then SchemaItem.SetValue(outClone, s.ToString)
                                    End If
                                    Exit Sub
                                Case "\"
                                    InEscape = True
                                Case Else
                                    s.Append(outLastCharRead)
                            End Select
                        End If

                    Case JSONParser.JSONValue.Type.NUMBER
                        Select Case outLastCharRead.Value
                            ' A number has no closing mark of its own, so it ends at the first
                            ' comma, closing bracket, closing brace or whitespace. If the stream
                            ' ends first, the loop exits and "Unterminated value" is thrown, so a
                            ' bare top-level number fails.
                            Case ","c, "]"c, "}"c, " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                GetNextNonWhitespaceChar(FromStream, outLastCharRead)

                                ' The digits are never checked while they build up. A text such as
                                ' "1-2" is caught only here by the conversion, and only when a
                                ' FieldInfo exists to convert into.
                                If SchemaItem IsNot Nothing AndAlso SchemaItem.FieldInfo IsNot Nothing Then

                                    Dim originalvalue As Object
                                    ' Enum fields are filled from the raw integer, so "-3" becomes
                                    ' the Int32 value -3, which SetValue then receives.
                                    If SchemaItem.FieldInfo.FieldType.IsEnum Then
                                        originalvalue = Convert.ToInt32(s.ToString)
                                    Else
                                        ' Convert.ChangeType parses with the invariant culture's
                                        ' number format. Values that don't fit the field type
                                        ' throw an OverflowException.
                                        originalvalue = Convert.ChangeType(s.ToString, SchemaItem.FieldInfo.FieldType, Globalization.CultureInfo.InvariantCulture)
                                    End If

                                    SchemaItem.SetValue(intoObject, originalvalue)
                                    If PerformClone Then SchemaItem.SetValue(outClone, originalvalue)
                                End If
                                ' A number skipped for lack of a SchemaItem or FieldInfo still
                                ' returns here, having consumed its terminator.
                                Exit Sub

                            Case Else
                                s.Append(outLastCharRead)
                        End Select

                    Case JSONParser.JSONValue.Type.BOOLEAN
                        ' true, false and null all use this branch. The word so far is lowercased
                        ' each time, so TRUE and True are accepted too.
                        s.Append(outLastCharRead)
                        Dim sLower As String = s.ToString.ToLower
                        ' A full word is matched only at the character that completes it. The
                        ' first character after it is left for the closing helper.
                        Select Case sLower
                            Case "true"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                If SchemaItem IsNot Nothing Then
                                    SchemaItem.SetValue(intoObject, True)
                                    If PerformClone Then SchemaItem.SetValue(outClone, True)
                                End If
                                Exit Sub

                            Case "false"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                If SchemaItem IsNot Nothing Then
                                    SchemaItem.SetValue(intoObject, False)
                                    If PerformClone Then SchemaItem.SetValue(outClone, False)
                                End If
                                Exit Sub

                            ' null reaches this branch because the N case seeds s with "NUL", so
                            ' the next character "l" completes "null" and the field is set to
                            ' Nothing.
                            Case "null"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                If SchemaItem IsNot Nothing Then
                                    SchemaItem.SetValue(intoObject, Nothing)
                                    If PerformClone Then SchemaItem.SetValue(outClone, Nothing)
                                End If
                                Exit Sub

                            ' A partial word keeps the loop reading only while it is still a
                            ' prefix of its expected word. For example, "fal" continues, while
                            ' "fax" throws at once, so a bad literal fails at its first wrong
                            ' character.
                            Case Else

                                If sLower.StartsWith("t") Then
                                    If "true".StartsWith(sLower) Then
                                        '-- Keep reading
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'true' value but found '" & s.ToString & "' instead")
                                    End If

                                ElseIf sLower.StartsWith("f") Then
                                    If "false".StartsWith(sLower) Then
                                        '-- Keep reading
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'false' value but found '" & s.ToString & "' instead")
                                    End If

                                Else
                                    If "null".StartsWith(sLower) Then
                                        '-- Keep reading
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'null' value but found '" & s.ToString & "' instead")
                                    End If
                                End If

                        End Select

                    ' The ObjectId prefix has already been consumed, so the characters up to the
                    ' next unescaped quote make up the id. The id is stored as a plain string.
                    Case JSONParser.JSONValue.Type.OBJECT_ID
                        If InEscape Then
                            s.Append(ProcessEscapedStringValue(outLastCharRead))
                            InEscape = False
                        Else
                            Select Case outLastCharRead.Value
                                Case ControlChars.Quote
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                                    ' After the closing quote, the next non-whitespace character
                                    ' must be the closing parenthesis. That parenthesis is then
                                    ' also consumed, so the caller sees the character after it.
                                    If outLastCharRead.Value <> ")"c Then Throw New Exception("Invalid JSON: Expected ')' at end of ObjectId but found '" & outLastCharRead.ToString & "' instead")
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)


                                    If SchemaItem IsNot Nothing Then
                                        SchemaItem.SetValue(intoObject, s.ToString)
                                        If PerformClone Then SchemaItem.SetValue(outClone, s.ToString)
                                    End If
                                    Exit Sub

                                Case "\"
                                    InEscape = True
                                Case Else
                                    s.Append(outLastCharRead)
                            End Select
                        End If

                    ' Same framing as ObjectId: quoted content followed by a closing parenthesis.
                    Case JSONParser.JSONValue.Type.ISO_DATE
                        If InEscape Then
                            s.Append(ProcessEscapedStringValue(outLastCharRead))
                            InEscape = False
                        Else
                            Select Case outLastCharRead.Value
                                Case ControlChars.Quote
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                                    If outLastCharRead.Value <> ")"c Then Throw New Exception("Invalid JSON: Expected ')' at end of ISODate but found '" & outLastCharRead.ToString & "' instead")
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)


                                    If SchemaItem IsNot Nothing Then
                                        ' CDate parses the text with the current culture's date
                                        ' rules, and ToUniversalTime turns the result into UTC
                                        ' before it is stored. Text that cannot be read as a date
                                        ' makes CDate throw.
                                        SchemaItem.SetValue(intoObject, CDate(s.ToString).ToUniversalTime)
                                        If PerformClone Then SchemaItem.SetValue(outClone, CDate(s.ToString).ToUniversalTime)
                                    End If
                                    Exit Sub

                                Case "\"
                                    InEscape = True
                                Case Else
                                    s.Append(outLastCharRead)
                            End Select
                        End If

                    ' Timestamp(seconds, increment) has two phases. Digits before the comma are
                    ' the seconds, and after the comma only digits and whitespace are allowed
                    ' until the closing parenthesis.
                    Case JSONParser.JSONValue.Type.TIMESTAMP
                        If MillisecondsIndicated Then
                            Select Case outLastCharRead.Value
                                Case ")"c
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                                    If SchemaItem IsNot Nothing Then

                                        ' The seconds are counted from 1970-01-01. That value's
                                        ' Kind is Unspecified, so ToLocalTime treats it as UTC.
                                        ' For example, Timestamp(86400, 1) gives one day past that
                                        ' epoch, shifted to local time. An empty seconds part such
                                        ' as Timestamp(, 1) makes Double.Parse throw.
                                        Dim originalvalue As Date = New Date(1970, 1, 1)
                                        originalvalue = originalvalue.AddSeconds(Double.Parse(s.ToString))
                                        Dim x As Date = originalvalue.ToLocalTime
                                        SchemaItem.SetValue(intoObject, x)
                                        If PerformClone Then SchemaItem.SetValue(outClone, x)
                                    End If
                                    Exit Sub

                                ' The increment digits are only checked and then dropped, so the
                                ' stored value depends on the seconds alone.
                                Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c
                                    '* These are legal

                                Case Else
                                    Throw New Exception("Invalid JSON: Found '" & outLastCharRead.ToString & "' in Timestamp")
                            End Select

                        Else
                            ' Before the comma, a closing parenthesis is not in the allowed set,
                            ' so Timestamp(5) with no increment throws.
                            Select Case outLastCharRead.Value
                                Case ","c
                                    MillisecondsIndicated = True
                                Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                    '-- Ignore whitespaces
                                Case "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c
                                    s.Append(outLastCharRead)
                                Case Else
                                    Throw New Exception("Invalid JSON: Found '" & outLastCharRead.ToString & "' in Timestamp")
                            End Select
                        End If

                    ' NumberLong content runs to the closing parenthesis. Whitespace is dropped,
                    ' and everything else, including quotes, is appended.
                    Case JSONParser.JSONValue.Type.LONG
                        If InEscape Then
                            s.Append(ProcessEscapedStringValue(outLastCharRead))
                            InEscape = False
                        Else
                            Select Case outLastCharRead.Value
                                Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF

                                Case ")"c
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                                    Dim s2 As String = s.ToString
                                    ' Removing one pair of surrounding quotes lets NumberLong(42)
                                    ' and NumberLong("42") both yield 42L. A lone quote on one
                                    ' side is left in, and Convert.ToInt64 then rejects it.
                                    If s2.StartsWith(ControlChars.Quote) AndAlso s2.EndsWith(ControlChars.Quote) Then
                                        s2 = s2.Substring(1, s2.Length - 2)
                                    End If

                                    If SchemaItem IsNot Nothing Then
                                        SchemaItem.SetValue(intoObject, Convert.ToInt64(s2))
                                        If PerformClone Then SchemaItem.SetValue(outClone, Convert.ToInt64(s2))
                                    End If
                                    Exit Sub

                                Case "\"
                                    InEscape = True

                                Case Else
                                    s.Append(outLastCharRead)
                            End Select
                        End If

                End Select

            Else

                '-- We don't want to process whitespaces at this point of the operation
                FoundTypeIndicator = True

                ' The first character is uppercased, so each type marker below is matched without
                ' regard to case, and "t" or "n" take the same branches as "T" or "N".
                Select Case outLastCharRead.ToString.ToUpper

                    Case " ", vbTab, vbCr, vbLf
                        '-- Ignore whitespaces
                        FoundTypeIndicator = False

                    ' The opening quote is not stored. s collects only the characters between the
                    ' quotes.
                    Case ControlChars.Quote
                        '-- String value
                        ValueType = JSONParser.JSONValue.Type.STRING
                        s = New StringBuilder

                    ' A leading minus sign or digit starts a number and is kept as its first
                    ' character.
                    Case "-", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        '-- Numeric value
                        ValueType = JSONParser.JSONValue.Type.NUMBER
                        s = New StringBuilder
                        s.Append(outLastCharRead)

                    Case "{"c
                        ' With no SchemaItem, the object is still walked by RecurseJSONObject so
                        ' the stream moves past it, but Nothing is passed as both targets. An
                        ' APIIDList item is read by its own routine instead.
                        If SchemaItem Is Nothing Then
                            '-- We're looking for a collection
                            RecurseJSONObject(Schema, SchemaItem, Path, False, FromStream, outLastCharRead, Nothing, Nothing, PerformClone)
                        Else
                            Select Case SchemaItem.APIType
                                Case clsSBSchema.APIType.APIIDList
                                    RecurseAPIIDList(Schema, SchemaItem, Path, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
                                Case Else
                                    RecurseJSONObject(Schema, SchemaItem, Path, False, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
                            End Select
                        End If
                        ' The recursive routine consumes the whole object and leaves
                        ' outLastCharRead set, so this routine must not read another character.
                        Exit Sub

                    ' Arrays follow the same pattern as objects, and APIDictionaryList items get
                    ' their own reader.
                    Case "["c
                        If SchemaItem Is Nothing Then
                            '-- We're looking for a collection
                            RecurseJSONArray(Schema, SchemaItem, Path, FromStream, outLastCharRead, Nothing, Nothing, PerformClone)
                        Else
                            Select Case SchemaItem.APIType
                                Case clsSBSchema.APIType.APIDictionaryList
                                    RecurseAPIDictionaryList(Schema, SchemaItem, Path, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
                                Case Else
                                    RecurseJSONArray(Schema, SchemaItem, Path, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
                            End Select
                        End If
                        Exit Sub

                    ' A closing bracket where a value should start is rejected here rather than
                    ' falling through to the general error.
                    Case "]"c
                        '-- Unexpected
                        Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")

                    ' T can start either true or Timestamp, and only the second character tells
                    ' them apart, so it is read at once.
                    Case "T"
                        '-- Boolean value or Timestamp(seconds, increment)
                        s = New StringBuilder
                        s.Append(outLastCharRead)
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & CStr(outLastCharRead) & "'")
                        If UCase(outLastCharRead.Value) = "I"c Then
                            For i As Integer = 2 To START_TIMESTAMP.Length - 1
                                outLastCharRead = ReadUnicode(FromStream)
                                If outLastCharRead Is Nothing OrElse UCase(outLastCharRead.Value) <> START_TIMESTAMP.Substring(i, 1) Then Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                            Next
                            ValueType = JSONParser.JSONValue.Type.TIMESTAMP
                            s = New StringBuilder
                        Else
                            ' Not I, so this is taken to be true. Both characters already read go
                            ' into s, and the boolean prefix check then confirms the word.
                            ValueType = JSONParser.JSONValue.Type.BOOLEAN
                            s.Append(outLastCharRead)
                        End If

                    Case "F"
                        '-- Boolean value
                        ValueType = JSONParser.JSONValue.Type.BOOLEAN
                        s = New StringBuilder
                        s.Append(outLastCharRead)

                    ' The O is already matched, so each following character is uppercased and
                    ' compared with START_OBJECTID from its second character onward.
                    Case "O"
                        '-- Object ID value
                        For i As Integer = 1 To START_OBJECTID.Length - 1
                            outLastCharRead = ReadUnicode(FromStream)
                            If outLastCharRead Is Nothing OrElse UCase(outLastCharRead.Value) <> START_OBJECTID.Substring(i, 1) Then Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                        Next
                        ValueType = JSONParser.JSONValue.Type.OBJECT_ID
                        s = New StringBuilder

                    ' ISODate uses the same prefix check, against START_ISODATE.
                    Case "I"
                        '-- ISO date value
                        For i As Integer = 1 To START_ISODATE.Length - 1
                            outLastCharRead = ReadUnicode(FromStream)
                            If outLastCharRead Is Nothing OrElse UCase(outLastCharRead.Value) <> START_ISODATE.Substring(i, 1) Then Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                        Next
                        ValueType = JSONParser.JSONValue.Type.ISO_DATE
                        s = New StringBuilder

                    ' Three characters are needed to tell NumberLong from null, since both begin
                    ' with "Nu".
                    Case "N"
                        '-- Invalid value--must be "NumberLong" or "null"
                        Dim s2 As String = "N"
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & CStr(outLastCharRead) & "'")
                        s2 &= outLastCharRead.ToString
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & CStr(outLastCharRead) & "'")
                        s2 &= outLastCharRead.ToString

                        Select Case s2.ToUpper
                            ' "NUL" is handed to the boolean branch, which finishes reading
                            ' "null". A value such as "Nulx" fails there at the final character.
                            Case "NUL"
                                ValueType = JSONParser.JSONValue.Type.BOOLEAN
                                s = New StringBuilder
                                s.Append("NUL")
                                '* Already read the null
                            Case "NUM"
                                ' N, U and M are already matched, so the rest of START_NUMBERLONG
                                ' is checked from its fourth character.
                                For i As Integer = 3 To START_NUMBERLONG.Length - 1
                                    outLastCharRead = ReadUnicode(FromStream)
                                    If outLastCharRead Is Nothing OrElse UCase(outLastCharRead.Value) <> START_NUMBERLONG.Substring(i, 1) Then Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                                Next
                                ValueType = JSONParser.JSONValue.Type.LONG
                                s = New StringBuilder

                            Case Else
                                Throw New Exception("Invalid JSON: Expected 'NumberLong' or 'null' but found '" & s2 & "' instead")
                        End Select

                    Case Else
                        '-- Unexpected
                        Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                End Select
            End If

            ' Both phases move forward here, except for branches that return or that consume their
            ' own characters through the helpers.
            outLastCharRead = ReadUnicode(FromStream)
        End While

        ' A value was started but never closed, for example a string without its closing quote or
        ' a number at the very end of the stream.
        If FoundTypeIndicator Then
            '-- We ran out of data before encountering a terminator for the value
            Throw New Exception("Invalid JSON: Unterminated value")
        End If

        '-- We ran out of data before encountering the start of anything!
        Throw New Exception("Invalid JSON: Unable to determine value type")

    End Sub

End Class
