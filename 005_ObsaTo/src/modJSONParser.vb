''' <summary>
''' Converts between JSON text and the JSONParser object model (JSONObject, JSONArray, JSONPair,
''' JSONValue), including shell-style extended values written as ObjectId(...), ISODate(...),
''' Timestamp(...) and NumberLong(...). Writing runs through a set of recursive StringFrom routines
''' that all append to one StringBuilder, with StringFromJSONValue dispatching on the value type.
''' Reading works on a stream of UTF-16 little-endian chars, fetched two bytes at a time by
''' ReadUnicode; the string entry points first encode their text into a MemoryStream. The recursive
''' readers pass each other, through a ByRef outNextChar, the first non-whitespace char after the
''' value they consumed. The caller then decides from that char whether a separator, a closing
''' bracket or trailing data follows.
''' </summary>
Public Module modJSONParser

#Region "Code for generating JSON strings from JSON objects"

    ''' <summary>Returns JSON string from a JSONObject</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONString(JSONObject As JSONParser.JSONObject) As String
        ' The public string converters all lead into the private StringFrom routines, which append
        ' to this one builder rather than joining partial strings; a Nothing object comes out as
        ' null.
        Dim sBuilder As New Text.StringBuilder
        StringFromJSONObject(JSONObject, sBuilder)
        Return sBuilder.ToString
    End Function

    ''' <summary>Returns JSON string from a JSONPair</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONString(JSONPair As JSONParser.JSONPair) As String
        ' Produces a bare name:value fragment with no braces around it, e.g. a pair named ab
        ' holding the number 1 gives ab:1.
        Dim outString As String
        ' Unlike StringFromJSONPair, the name here is not escaped and is quoted only when it is
        ' empty or holds a dot, a colon, a brace or a bracket.
        If JSONPair.Name = "" OrElse JSONPair.Name.IndexOfAny(".:{}[]".ToCharArray) >= 0 Then
            ' Example: a pair named a.b with a true value gives "a.b":true; the value side still
            ' goes through the full value writer.
            outString = """" & JSONPair.Name & """" & ":" & ConvertToJSONString(JSONPair.Value)
        Else
            outString = JSONPair.Name & ":" & ConvertToJSONString(JSONPair.Value)
        End If
        Return outString
    End Function

    ''' <summary>Returns JSON string from a JSONValue</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONString(JSONValue As JSONParser.JSONValue) As String
        Dim sBuilder As New Text.StringBuilder
        StringFromJSONValue(JSONValue, sBuilder)
        Return sBuilder.ToString
    End Function

    ''' <summary>Returns JSON string from a JSONArray</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONString(JSONValue As JSONParser.JSONArray) As String
        Dim sBuilder As New Text.StringBuilder
        ' The array is wrapped in an ARRAY-typed JSONValue so the shared dispatcher writes it; a
        ' Nothing array still prints as [] because the array writer emits the brackets
        ' unconditionally.
        StringFromJSONValue(New JSONParser.JSONValue(JSONParser.JSONValue.Type.ARRAY, JSONValue), sBuilder)
        Return sBuilder.ToString
    End Function

#End Region

#Region "Code for parsing JSON objects from Strings or Streams"

    ''' <summary>Returns a JSONObject from a JSON string</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONObject(JSONString As String) As JSONParser.JSONObject
        ' The string is written into a MemoryStream so that text input and stream input share one
        ' parser.
        Dim retValue As JSONParser.JSONObject

        'Create a stream of the JSON string
        Using outStream As New IO.MemoryStream
            ' Encoding.Unicode is UTF-16 little-endian, the same two-bytes-per-char,
            ' low-byte-first layout that ReadUnicode decodes, and a writer on a fresh stream puts
            ' the encoding's byte-order mark first.
            Using writer As New IO.StreamWriter(outStream, Text.Encoding.Unicode)
                writer.Write(JSONString)
                writer.Flush()
                ' Rewinding is required because the writer leaves the position at the end; the
                ' ReadUnicode call that follows drops exactly one char, the byte-order mark the
                ' writer emitted.
                outStream.Position = 0

                'Skip past Unicode flag if it is there
                ReadUnicode(outStream)

                'Pass the stream to the stream-based parse function
                retValue = ConvertToJSONObject(outStream)
            End Using
        End Using

        ' The Using blocks dispose the writer and stream only after the whole tree is built, so
        ' the parser never reads from a closed stream.
        Return retValue
    End Function

    ''' <summary>Returns a JSONArray from a JSON string</summary>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Function ConvertToJSONArray(JSONString As String) As JSONParser.JSONArray
        ' Same steps as the object version but ending in the array parser, so the text must start
        ' with '[' after any whitespace.
        Dim retValue As JSONParser.JSONArray

        'Create a stream of the JSON string
        Using outStream As New IO.MemoryStream
            Using writer As New IO.StreamWriter(outStream, Text.Encoding.Unicode)
                writer.Write(JSONString)
                writer.Flush()
                outStream.Position = 0

                'Skip past Unicode flag if it is there
                ReadUnicode(outStream)

                'Pass the stream to the stream-based parse function
                retValue = ConvertToJSONArray(outStream)
            End Using
        End Using

        Return retValue
    End Function

    ''' <summary>
    ''' Decodes one UTF-16 little-endian code unit from two bytes, low byte first: bytes 7B 00 give
    ''' 7B hex, the '{' char. It returns Nothing at the end of the stream and also when only one
    ''' byte is left, so a dangling odd byte counts as end of data. Every reader here gets its chars
    ''' only through this function, so streams passed to the public Stream overloads must hold
    ''' UTF-16 little-endian text with no byte-order mark.
    ''' </summary>
    Private Function ReadUnicode(Stream As IO.Stream) As System.Nullable(Of Char)
        Dim read As Integer = Stream.ReadByte
        If read = -1 Then Return Nothing
        Dim read2 As Integer = Stream.ReadByte
        If read2 = -1 Then Return Nothing
        Return ChrW(read2 * 256 + read)
    End Function

    ''' <summary>Returns a JSONObject from a JSON stream</summary>
    Public Function ConvertToJSONObject(Stream As IO.Stream) As JSONParser.JSONObject
        ' Skips leading whitespace, requires '{' as the first other char and hands the rest to
        ' RecurseJSONObject. nextChar receives the first non-whitespace char after the closing
        ' brace, or Nothing at the end of data, so the object is accepted only when nothing but
        ' whitespace follows it.
        Dim nextChar As System.Nullable(Of Char)

        Dim read As System.Nullable(Of Char) = ReadUnicode(Stream)

        'Loop through any whitespace at the start of the stream
        While read.HasValue
            Select Case read.Value
                Case " ", vbTab, vbCr, vbLf
                    'Continue reading
                    read = ReadUnicode(Stream)

                Case "{"
                    'Like expected
                    'Read as JSONObject into retValue and exit
                    Dim retValue As JSONParser.JSONObject = RecurseJSONObject(Stream, nextChar)

                    ' RecurseJSONObject has already skipped whitespace, so any char that arrives
                    ' here is trailing data and ends in the exception below.
                    While nextChar.HasValue
                        Select Case nextChar.Value
                            Case " ", vbTab, vbCr, vbLf
                                'Acceptable data immediately after a JSONObject
                                read = ReadUnicode(Stream)
                                If read Is Nothing Then
                                    'Reached end of the stream, exit
                                    Return retValue
                                Else
                                    nextChar = read
                                End If

                            Case Else
                                'Bad data
                                Throw New Exception("Invalid JSON: Unexpected data after end of object")
                        End Select
                    End While

                    Return retValue

                ' Any other first char, such as '[' for a top-level array, is rejected; arrays
                ' have their own entry point.
                Case Else
                    'Confused
                    Throw New Exception("Invalid JSON: Expected '{' but found '" & read & "' instead")
            End Select
        End While

        ' Reached only when the stream ends before any non-whitespace char, which covers empty and
        ' whitespace-only input.
        Throw New Exception("Invalid JSON: Expected '{'")
    End Function

    ''' <summary>Returns a JSONArray from a JSON stream</summary>
    Public Function ConvertToJSONArray(Stream As IO.Stream) As JSONParser.JSONArray
        ' Array counterpart of the object reader: leading whitespace, then a required '[', then
        ' RecurseJSONArray parses the elements and reports what follows.
        Dim nextChar As System.Nullable(Of Char)

        Dim read As System.Nullable(Of Char) = ReadUnicode(Stream)

        'Loop through any whitespace at the start of the stream
        While read.HasValue
            Select Case read.Value
                Case " ", vbTab, vbCr, vbLf
                    'Continue reading
                    read = ReadUnicode(Stream)


                Case "["
                    'Like expected
                    'Read as JSONArray into retValue and exit
                    Dim retValue As JSONParser.JSONArray = RecurseJSONArray(Stream, nextChar)

                    ' RecurseJSONArray hands back the first non-whitespace char after ']', or
                    ' Nothing at the end of data, so any char present is trailing data and throws.
                    While nextChar.HasValue
                        Select Case nextChar.Value
                            Case " ", vbTab, vbCr, vbLf
                                'Acceptable data immediately after a JSONArray
                                read = ReadUnicode(Stream)
                                If read Is Nothing Then
                                    'Reached end of the stream, exit
                                    Return retValue
                                Else
                                    nextChar = read
                                End If

                            Case Else
                                'Bad data
                                Throw New Exception("Invalid JSON: Unexpected data after end of array")
                        End Select
                    End While

                    Return retValue

                ' A top-level object is rejected here; text starting with '{' needs the object
                ' entry point.
                Case Else
                    'Confused
                    Throw New Exception("Invalid JSON: Expected '[' but found '" & read & "' instead")
            End Select
        End While

        Throw New Exception("Invalid JSON: Expected '['")
    End Function

#End Region

#Region "Private code used by both parsing and JSON code generation"

    ''' <summary>
    ''' Builds an ISO 8601 sortable string: format "s" gives date and time to whole seconds,
    ''' milliseconds are added only when nonzero and are padded to three digits (5 ms becomes .005),
    ''' and Z is appended. No time-zone conversion happens here; ISO_DATE values made by the parser
    ''' are already in UTC.
    ''' </summary>
    Private Function GetISODateString(DateTime As DateTime) As String
        Return Format(DateTime, "s") & If(DateTime.Millisecond = 0, "", "." & Format(DateTime.Millisecond, "000")) & "Z"
    End Function

    'Generates a JSON string from a JSONObject
    Private Sub StringFromJSONObject(JSONObject As JSONParser.JSONObject, ByRef sBuilder As Text.StringBuilder)
        ' A Nothing object is written as the literal null, which the reader turns back into an
        ' OBJECT value with no object. Members go out in index order with a comma between them and
        ' none after the last, so an empty object gives {}.
        If JSONObject Is Nothing Then
            sBuilder.Append("null")
        Else
            sBuilder.Append("{")
            For i As Integer = 0 To JSONObject.Count - 1
                ' Names go through EscapeJSONStringName, so they may come out bare (ab:) or quoted
                ' ("a.b":) depending on the chars they hold.
                sBuilder.Append(EscapeJSONStringName(JSONObject(i).Name) & ":")
                StringFromJSONValue(JSONObject(i).Value, sBuilder)

                If i < JSONObject.Count - 1 Then sBuilder.Append(",")
            Next
            sBuilder.Append("}")
        End If
    End Sub

    'Generates a JSON string from a JSONPair
    Private Sub StringFromJSONPair(JSONPair As JSONParser.JSONPair, ByRef sBuilder As Text.StringBuilder)
        ' Writes one member the same way StringFromJSONObject does inside its loop: escaped name,
        ' colon, then the value.
        sBuilder.Append(EscapeJSONStringName(JSONPair.Name) & ":")
        StringFromJSONValue(JSONPair.Value, sBuilder)
    End Sub

    'Generates a JSON string from a JSONArray
    Private Sub StringFromJSONArray(JSONArray As JSONParser.JSONArray, ByRef sBuilder As Text.StringBuilder)
        ' The brackets are written even for a Nothing array, so a missing array serialises as []
        ' rather than null.
        sBuilder.Append("[")
        If JSONArray IsNot Nothing Then
            For i As Integer = 0 To JSONArray.Count - 1
                StringFromJSONValue(JSONArray(i), sBuilder)
                If i < JSONArray.Count - 1 Then sBuilder.Append(",")
            Next
        End If
        sBuilder.Append("]")
    End Sub

    'Generates a JSON string from a JSONValue
    Private Sub StringFromJSONValue(JSONValue As JSONParser.JSONValue, ByRef sBuilder As Text.StringBuilder)
        ' Central dispatcher for writing: containers recurse back into the object and array
        ' writers, and scalar types are formatted here.
        Select Case JSONValue.ValueType
            Case JSONParser.JSONValue.Type.ARRAY
                StringFromJSONArray(JSONValue.ArrayVal, sBuilder)

            Case JSONParser.JSONValue.Type.BOOLEAN
                ' Boolean.ToString gives True or False, so it is lowercased to JSON's true and
                ' false.
                sBuilder.Append(JSONValue.BoolVal.ToString.ToLower)

            Case JSONParser.JSONValue.Type.LONG
                ' LONG values use the shell form NumberLong(n), built from NumVal, which the
                ' reader's N branch recognises.
                sBuilder.Append("NumberLong(" & JSONValue.NumVal.ToString & ")")

            Case JSONParser.JSONValue.Type.NUMBER
                ' The invariant culture keeps a dot as the decimal separator whatever the
                ' machine's locale, matching the invariant Double.Parse used when reading: 1.5 is
                ' written as 1.5, never 1,5.
                sBuilder.Append(JSONValue.NumVal.ToString(Globalization.CultureInfo.InvariantCulture))

            Case JSONParser.JSONValue.Type.OBJECT
                StringFromJSONObject(JSONValue.ObjVal, sBuilder)

            Case JSONParser.JSONValue.Type.OBJECT_ID
                ' The id is written as a quoted, escaped string inside ObjectId(...), e.g.
                ' ObjectId("abc"), the shape the reader's O branch expects.
                sBuilder.Append("ObjectId(" & EscapeJSONStringValue(JSONValue.StringVal) & ")")

            Case JSONParser.JSONValue.Type.ISO_DATE
                ' Dates go out as ISODate("...") wrapping the string from GetISODateString.
                sBuilder.Append("ISODate(""" & GetISODateString(JSONValue.DateVal) & """)")

            Case JSONParser.JSONValue.Type.TIMESTAMP
                ' Whole seconds since the Unix epoch: DateVal minus the epoch is a TimeSpan, and
                ' assigning its TotalSeconds to a Long rounds off the fraction, so 90.6 seconds
                ' after the epoch is written as Timestamp(91,1). The second argument is always 1,
                ' and the reader discards it.
                Dim startDate As New DateTime(1970, 1, 1)
                Dim unixTS As Long = (JSONValue.DateVal - startDate).TotalSeconds

                sBuilder.Append("Timestamp(" & unixTS & ",1)")

            Case Else
                ' STRING, and any type not listed above, is written as a quoted, escaped string
                ' taken from StringVal.
                sBuilder.Append(EscapeJSONStringValue(JSONValue.StringVal))


        End Select
    End Sub

    'Returns an escape string for a JSON object name
    Private Function EscapeJSONStringName(Name As String) As String
        ' Applies the same escaping as EscapeJSONStringValueWithoutQuotes, then decides whether
        ' the name needs quotes.
        Dim retValue As String

        ' Backslashes must be doubled first; doing this after the other replacements would also
        ' double the backslashes those replacements insert, breaking the escape for a quote.
        retValue = Name.Replace("\", "\\")
        retValue = retValue.Replace("""", "\""")
        retValue = retValue.Replace("/", "\/")
        retValue = retValue.Replace(vbLf, "\n")
        retValue = retValue.Replace(vbCr, "\r")
        retValue = retValue.Replace(vbTab, "\t")

        'Escape all other unicode values
        For i As Integer = retValue.Count - 1 To 0 Step -1
            If AscW(retValue(i)) > 255 Then
                'Value is not ascii, convert to \u hex character
                retValue = retValue.Substring(0, i) & "\u" & AscW(retValue(i)).ToString("X4") & retValue.Substring(i + 1)
            End If
        Next

        ' Names go out bare, in shell style, unless they are empty or hold a dot, a space, a
        ' colon, a brace or a bracket: a.b is written "a.b" while ab stays ab.
        If retValue.Length = 0 OrElse retValue.IndexOfAny(". :{}[]".ToCharArray) >= 0 Then
            retValue = """" & retValue & """"
        End If

        ' A name whose only special char is a quote, such as a"b, still goes out bare as a\"b, and
        ' the reader's bare-name branch resolves the escape back to a quote.
        Return retValue
    End Function

    'Returns an escaped, quoted string for a JSON value
    Public Function EscapeJSONStringValue(Value As String) As String
        ' Wraps the escaped text in quotes; this is the form used for STRING values and inside
        ' ObjectId(...).
        Return """" & EscapeJSONStringValueWithoutQuotes(Value) & """"
    End Function

    'Returns an escaped string for a JSON value, without quotes
    Public Function EscapeJSONStringValueWithoutQuotes(Value As String) As String
        Dim retValue As String

        ' Same ordered replacements as for names: backslash first so later inserted backslashes
        ' are not doubled, then quote, slash, newline, carriage return and tab. Other control
        ' chars, such as backspace, pass through unchanged.
        retValue = Value.Replace("\", "\\")
        retValue = retValue.Replace("""", "\""")
        retValue = retValue.Replace("/", "\/")
        retValue = retValue.Replace(vbLf, "\n")
        retValue = retValue.Replace(vbCr, "\r")
        retValue = retValue.Replace(vbTab, "\t")

        'Escape all other unicode values
        For i As Integer = retValue.Count - 1 To 0 Step -1
            If AscW(retValue(i)) > 255 Then
                'Value is not ascii, convert to \u hex character
                retValue = retValue.Substring(0, i) & "\u" & AscW(retValue(i)).ToString("X4") & retValue.Substring(i + 1)
            End If
        Next

        Return retValue
    End Function

    'Returns an unescaped string for a JSON value
    Public Function UnescapeJSONStringValue(Value As String) As String
        ' Undoes escapes in place, one backslash at a time. After each replacement the search
        ' resumes one past the backslash's old position, where the unescaped char now sits, so
        ' that char is never read as the start of another escape: a, backslash, backslash, b
        ' becomes a, backslash, b, and the search restarts after the surviving backslash.
        Dim lastPos As Integer = 0
        Dim retstring As String = Value

        Dim thisPos As Integer = retstring.IndexOf("\")
        While thisPos <> -1
            ' A lone backslash at the very end has nothing to escape and stays in the result.
            If thisPos = retstring.Length - 1 Then
                Exit While
            End If

            'Convert this string-escape char
            Select Case retstring(thisPos + 1)
                Case """", "/", "\"
                    ' Dropping only the backslash leaves the escaped char itself in place.
                    retstring = retstring.Substring(0, thisPos) & retstring.Substring(thisPos + 1)

                Case "n"
                    ' The backslash and the letter, two chars, are replaced by the single control
                    ' char they stand for.
                    retstring = retstring.Substring(0, thisPos) & vbLf & retstring.Substring(thisPos + 2)

                Case "r"
                    retstring = retstring.Substring(0, thisPos) & vbCr & retstring.Substring(thisPos + 2)

                Case "t"
                    retstring = retstring.Substring(0, thisPos) & vbTab & retstring.Substring(thisPos + 2)

                Case "u"
                    'Used for escaping unicode characters
                    If thisPos > retstring.Length - 6 Then
                        Exit While
                    End If

                    Dim byte0 As Integer = Convert.ToInt32(retstring.Substring(thisPos + 2, 2), 16)
                    Dim byte1 As Integer = Convert.ToInt32(retstring.Substring(thisPos + 4, 2), 16)

                    retstring = retstring.Substring(0, thisPos) & ChrW(byte0 * 256 + byte1) & retstring.Substring(thisPos + 6)

            End Select

            'Find next occurence
            lastPos = thisPos + 1
            ' Escape letters without a case here, b and f among them, are left as written with
            ' their backslash, and the search moves on past them.
            thisPos = retstring.IndexOf("\", lastPos)
        End While

        Return retstring
    End Function

    ''' <summary>
    ''' Called with the stream just past '{'. Reads pairs until a '}' ends the object; on return
    ''' outNextChar holds the first non-whitespace char after that brace, or Nothing at the end of
    ''' data, matching the contract of the value and array readers.
    ''' </summary>
    Private Function RecurseJSONObject(FromStream As IO.Stream, ByRef outNextChar As System.Nullable(Of Char)) As JSONParser.JSONObject
        Dim retPairs As New JSONParser.JSONObject
        Dim nextChar As Char
        Do
            ' nextChar comes back holding the char after the pair's value, already consumed: ','
            ' or '}' in well-formed input. For {} the pair reader meets '}' at once, returns
            ' Nothing and sets nextChar to '}', so the object ends empty.
            Dim thisPair As JSONParser.JSONPair = RecurseJSONPair(FromStream, nextChar)
            If thisPair IsNot Nothing Then
                retPairs.Add(thisPair)
            End If

            ' A trailing comma before '}' is accepted, since the next pair read returns Nothing on
            ' '}'. ControlChars.NullChar, the default of an unset Char, counts as a separator.
            Select Case nextChar
                Case " "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ","c, Nothing
                    'Keep trying to read more JSONPairs until we reach a }

                Case "}"c
                    'End of the object
                    Exit Do

                Case Else
                    Throw New Exception("Invalid JSON: Expected ',' or '}' but found '" & nextChar & "' instead")

            End Select
        Loop

        ' The closing brace has been consumed, so the next char is read fresh and whitespace is
        ' skipped, leaving the caller to judge what follows.
        outNextChar = ReadUnicode(FromStream)
        If outNextChar.HasValue Then
            While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                outNextChar = ReadUnicode(FromStream)

                If outNextChar.HasValue = False Then
                    'End of data
                    Exit While
                End If
            End While
        End If

        Return retPairs
    End Function

    ''' <summary>
    ''' State machine for one name:value member. nameBuilder stays Nothing until the name starts,
    ''' isInString marks a quoted name, isEscapeChar means the previous char was a backslash, and
    ''' isEndOfName means only whitespace and a ':' may come next. Once the colon is seen,
    ''' RecurseJSONValue reads the value and the char after it is passed out through outNextChar.
    ''' </summary>
    Private Function RecurseJSONPair(FromStream As IO.Stream, ByRef outNextChar As Char) As JSONParser.JSONPair
        Dim isEndOfName As Boolean = False
        Dim isEscapeChar As Boolean = False
        Dim nameBuilder As Text.StringBuilder = Nothing
        Dim readChar As System.Nullable(Of Char)
        Dim isInString As Boolean = False
        Dim isContinuing As Boolean = False

        'Parse the name
        readChar = ReadUnicode(FromStream)
        While readChar.HasValue
            If isEndOfName Then
                Select Case readChar.Value
                    Case " ", vbTab, vbCr, vbLf
                        'Skip whitespace

                    Case ":"
                        'Parse the value
                        Return New JSONParser.JSONPair(nameBuilder.ToString, RecurseJSONValue(FromStream, outNextChar, False))

                    Case Else
                        'Error
                        Throw New Exception("Invalid JSON: Expected ':' but found '" & readChar & "' instead")
                End Select
            ElseIf nameBuilder Is Nothing Then
                'We are expecting the start of the name
                Select Case readChar.Value
                    Case " ", vbTab, vbCr, vbLf
                        'Skip whitespace

                    Case """"
                        'Start of the name
                        isInString = True
                        nameBuilder = New Text.StringBuilder

                    ' Meeting '}' where a name should start ends the object with no pair; this is
                    ' how both {} and a trailing comma before '}' are handled.
                    Case "}"
                        'End of JSON data...just return
                        outNextChar = "}"
                        Return Nothing

                    Case Else
                        'Start of a string name that isn't in quotes
                        nameBuilder = New Text.StringBuilder
                        Select Case readChar.Value
                            Case ":", "}", "{", "[", "]"
                                Throw New Exception("Invalid JSON: Expected name for JSON pair but found '" & readChar & "' instead")

                            Case "\"
                                'Escape character
                                isEscapeChar = True

                            Case Else
                                nameBuilder.Append(readChar)
                        End Select
                End Select
            ElseIf isEscapeChar Then
                'Add the escaped value
                If readChar.Value = "u" Then
                    Dim hexText As String = ""
                    For i As Integer = 1 To 4
                        Dim hexChar As System.Nullable(Of Char) = ReadUnicode(FromStream)
                        If hexChar.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of data")
                        hexText &= hexChar.Value
                    Next
                    nameBuilder.Append(ChrW(Convert.ToInt32(hexText, 16)))
                Else
                    ' Other escape letters map through ProcessEscapedStringValue, which throws on
                    ' any letter it does not know.
                    nameBuilder.Append(ProcessEscapedStringValue(readChar.Value))
                End If
                isEscapeChar = False
            Else
                'We are reading the name
                Select Case readChar.Value
                    ' In a bare name a quote is ordinary text, so a"b:1 gives the name a"b.
                    Case """"
                        If isInString Then
                            'End of the name, keep scanning for the data
                            isEndOfName = True
                        Else
                            'A quote inside a name that isn't in quotes
                            nameBuilder.Append(readChar)
                        End If

                    Case ":"
                        If isInString Then
                            nameBuilder.Append(readChar)
                        Else
                            ' A colon ends a bare name, and isContinuing makes the loop process
                            ' this same colon again in the isEndOfName branch instead of reading
                            ' past it. Example: ab:1 collects a and b, then the colon is handled
                            ' twice, first closing the name and then starting the value read.
                            isEndOfName = True
                            isContinuing = True
                        End If

                    Case "\"
                        'Escape character
                        isEscapeChar = True

                    Case Else
                        ' Everything else, spaces and commas included, becomes part of the name,
                        ' so a bare name followed by a space before its colon keeps that trailing
                        ' space.
                        nameBuilder.Append(readChar)
                End Select
            End If

            If isContinuing = False Then
                readChar = ReadUnicode(FromStream)
            End If

            isContinuing = False
        End While

        ' The stream ran out before the name was closed.
        If isEndOfName = False Then
            Throw New Exception("Invalid JSON: Expected name of object")
        End If

        ' Reached when a name was complete but the data ended before its colon.
        Throw New Exception("Error: should never reach here")
    End Function

    ''' <summary>
    ''' Reads one value and puts into outNextChar the first non-whitespace char after it, or Nothing
    ''' at the end of data. The first phase skips whitespace and picks the type from the first
    ''' significant char; the second phase collects chars into sBuilder until that type's
    ''' terminator. AddingToArray lets a ']' in place of a value mean the end of an array, reported
    ''' by returning Nothing.
    ''' </summary>
    Private Function RecurseJSONValue(FromStream As IO.Stream, ByRef outNextChar As System.Nullable(Of Char), AddingToArray As Boolean) As JSONParser.JSONValue
        'Will only accept:
        'Whitespace, opens-quotes for string values, {, [, t, f, digits

        'Based partly on http://json.org/example.html

        'Will read chars until the type is determined: (From http://www.json.org/json-zh.html)
        'Per http://www.ietf.org/rfc/rfc4627.txt

        Dim readChar As System.Nullable(Of Char)
        Dim vtype As JSONParser.JSONValue.Type
        Dim typeDetermined As Boolean = False
        Dim inEscape As Boolean = False
        Dim sBuilder As Text.StringBuilder = Nothing
        Dim inTimestamp As Boolean = False

        readChar = ReadUnicode(FromStream)
        While readChar.HasValue

            If typeDetermined Then
                'Read untill the terminating character
                Select Case vtype
                    Case JSONParser.JSONValue.Type.STRING

                        ' The char after a backslash in a string value: u starts a four-hex-digit
                        ' escape, and any other letter goes through ProcessEscapedStringValue.
                        If inEscape Then
                            If readChar.Value = "u" Then
                                'A unicode escape

                                Dim txt1 As System.Nullable(Of Char) = ReadUnicode(FromStream)
                                If txt1.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim txt2 As System.Nullable(Of Char) = ReadUnicode(FromStream)
                                If txt2.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim txt3 As System.Nullable(Of Char) = ReadUnicode(FromStream)
                                If txt3.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim txt4 As System.Nullable(Of Char) = ReadUnicode(FromStream)
                                If txt4.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of data")

                                Dim txtA As String = txt1 & txt2
                                Dim txtB As String = txt3 & txt4

                                Dim bytes(1) As Byte
                                bytes(0) = Convert.ToInt32(txtB(0), 16) * 16 + Convert.ToInt32(txtB(1), 16)
                                bytes(1) = Convert.ToInt32(txtA(0), 16) * 16 + Convert.ToInt32(txtA(1), 16)

                                sBuilder.Append(ChrW(CInt(bytes(1)) * 256 + bytes(0)))
                            Else
                                sBuilder.Append(ProcessEscapedStringValue(readChar.Value))
                            End If
                            inEscape = False
                        Else
                            Select Case readChar.Value
                                Case """"
                                    'End of string value...
                                    'Read until white space, discard it
                                    outNextChar = ReadUnicode(FromStream)
                                    ' A string's closing quote is its own terminator, so the
                                    ' reader fetches the next char itself and skips whitespace,
                                    ' leaving outNextChar on the separator or bracket that
                                    ' follows, e.g. ',' after a string written with spaces before
                                    ' its comma.
                                    If outNextChar.HasValue Then
                                        While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.STRING, sBuilder.ToString)

                                Case "\"
                                    'Escape character
                                    inEscape = True

                                Case Else
                                    sBuilder.Append(readChar)
                            End Select
                        End If

                    Case JSONParser.JSONValue.Type.NUMBER
                        Select Case readChar.Value
                            ' Numbers have no closing mark, so the char that ends one (comma,
                            ' bracket, brace or whitespace) has already been consumed and is
                            ' itself handed back as outNextChar, after skipping on past any
                            ' whitespace.
                            Case ",", "]", "}", " ", vbTab, vbCr, vbLf
                                'End of number
                                'Preserve it as outNextChar
                                outNextChar = readChar

                                'Skip past whitespace
                                While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                    outNextChar = ReadUnicode(FromStream)

                                    If outNextChar.HasValue = False Then
                                        'End of data
                                        Exit While
                                    End If
                                End While

                                ' Every char not listed as a terminator was appended, so text like
                                ' 12x reaches Double.Parse and fails there with a FormatException;
                                ' the invariant culture expects a dot for decimals, e.g. -1.5e3
                                ' gives -1500.
                                Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.NUMBER, Double.Parse(sBuilder.ToString, Globalization.CultureInfo.InvariantCulture))

                            Case Else
                                'Just adding the digit
                                sBuilder.Append(readChar)
                        End Select


                    ' This branch also reads null: after every char the text is lowercased and
                    ' compared, so TRUE, True and true are all accepted.
                    Case JSONParser.JSONValue.Type.BOOLEAN
                        'Just building the string true/false/null
                        sBuilder.Append(readChar)
                        Dim boolText As String = sBuilder.ToString.ToLower
                        Select Case boolText
                            Case "true"
                                ' Once a word is complete the next char is read and whitespace
                                ' skipped; no separator check happens here, so truex leaves x in
                                ' outNextChar for the object or array reader to reject.
                                outNextChar = ReadUnicode(FromStream)
                                If outNextChar.HasValue Then
                                    While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                        outNextChar = ReadUnicode(FromStream)

                                        If outNextChar.HasValue = False Then
                                            'End of data
                                            Exit While
                                        End If
                                    End While
                                End If

                                Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.BOOLEAN, True)

                            Case "false"
                                outNextChar = ReadUnicode(FromStream)
                                If outNextChar.HasValue Then
                                    While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                        outNextChar = ReadUnicode(FromStream)

                                        If outNextChar.HasValue = False Then
                                            'End of data
                                            Exit While
                                        End If
                                    End While
                                End If

                                Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.BOOLEAN, False)

                            Case "null"
                                outNextChar = ReadUnicode(FromStream)
                                If outNextChar.HasValue Then
                                    While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                        outNextChar = ReadUnicode(FromStream)

                                        If outNextChar.HasValue = False Then
                                            'End of data
                                            Exit While
                                        End If
                                    End While
                                End If

                                ' null becomes an OBJECT value holding no object, which the writer
                                ' prints back as null.
                                Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.OBJECT, Nothing)

                            Case Else
                                ' An incomplete word goes on only while it is still a prefix of
                                ' its target: tr keeps reading, tx throws.
                                If boolText.StartsWith("t") Then
                                    If "true".StartsWith(boolText) Then
                                        'Keep going
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'true' value but found '" & sBuilder.ToString & "' instead")
                                    End If
                                ElseIf boolText.StartsWith("f") Then
                                    If "false".StartsWith(boolText) Then
                                        'Keep going
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'false' value but found '" & sBuilder.ToString & "' instead")
                                    End If
                                Else
                                    ' Only text that began with N, preloaded as NUL, reaches this
                                    ' branch, so it is checked against null.
                                    If "null".StartsWith(boolText) Then
                                        'Keep going
                                    Else
                                        Throw New Exception("Invalid JSON: Expected 'null' value but found '" & sBuilder.ToString & "' instead")
                                    End If
                                End If

                        End Select

                    ' ObjectId text runs to the closing quote; the opening ObjectId(" prefix was
                    ' already consumed during type detection.
                    Case JSONParser.JSONValue.Type.OBJECT_ID
                        If inEscape Then
                            sBuilder.Append(ProcessEscapedStringValue(readChar.Value))
                            inEscape = False
                        Else
                            Select Case readChar.Value
                                Case """"
                                    'End of value...
                                    'Read until ')', then end of line
                                    outNextChar = ReadUnicode(FromStream)
                                    If outNextChar.HasValue Then
                                        While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    ' After the closing quote only whitespace and then ')' may
                                    ' appear, so ObjectId("abc" ) is accepted and yields the value
                                    ' abc.
                                    If outNextChar.Value <> ")" Then
                                        Throw New Exception("Invalid JSON: Expected ')' at end of ObjectId but found '" & outNextChar.ToString & "' instead")
                                    End If

                                    ' The ')' is consumed, so the char after it is read and
                                    ' whitespace skipped to give outNextChar.
                                    outNextChar = ReadUnicode(FromStream)
                                    If outNextChar.HasValue Then
                                        While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.OBJECT_ID, sBuilder.ToString)

                                Case "\"
                                    'Escape character
                                    inEscape = True

                                Case Else
                                    sBuilder.Append(readChar)
                            End Select
                        End If

                    ' Same shape as ObjectId: quoted text, optional whitespace, then ')'.
                    Case JSONParser.JSONValue.Type.ISO_DATE
                        If inEscape Then
                            sBuilder.Append(ProcessEscapedStringValue(readChar.Value))
                            inEscape = False
                        Else
                            Select Case readChar.Value
                                Case """"
                                    'End of value...
                                    'Read until ')', then end of line
                                    outNextChar = ReadUnicode(FromStream)
                                    If outNextChar.HasValue Then
                                        While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    If outNextChar.Value <> ")" Then
                                        Throw New Exception("Invalid JSON: Expected ')' at end of ISODate but found '" & outNextChar.ToString & "' instead")
                                    End If

                                    outNextChar = ReadUnicode(FromStream)
                                    If outNextChar.HasValue Then
                                        While {" ", vbTab, vbCr, vbLf}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    ' VB's implicit String-to-Date conversion parses the collected
                                    ' text and throws if it is not a date; the result is converted
                                    ' to UTC, which is what GetISODateString relies on when it
                                    ' appends Z on output.
                                    Dim xDate As DateTime = sBuilder.ToString
                                    Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.ISO_DATE, xDate.ToUniversalTime)

                                Case "\"
                                    'Escape character
                                    inEscape = True

                                Case Else
                                    sBuilder.Append(readChar)
                            End Select
                        End If

                    ' Timestamp(seconds, increment): inTimestamp turns true at the comma. Before
                    ' it only digits and whitespace are allowed and the digits form the seconds;
                    ' after it, digits are checked but discarded, and ')' ends the value.
                    Case JSONParser.JSONValue.Type.TIMESTAMP
                        If inTimestamp Then
                            'Reading the milliseconds delimited by ", "
                            Select Case readChar.Value
                                Case ")"
                                    'End of value
                                    'Skip past the terminating character
                                    outNextChar = SkipWhitespace(FromStream, ReadUnicode(FromStream))

                                    'Convert string to date
                                    Dim timeStamp As New DateTime(1970, 1, 1)
                                    ' The seconds are added to the Unix epoch and the result is
                                    ' converted to local time, so Timestamp(60, 1) becomes one
                                    ' minute past the epoch, shifted to the machine's zone.
                                    timeStamp = timeStamp.AddSeconds(CDbl(sBuilder.ToString))

                                    Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.TIMESTAMP, timeStamp.ToLocalTime)

                                Case " ", vbTab, vbCr, vbLf
                                    'Skip whitespace between comma and millisecond value
                                    outNextChar = readChar

                                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                                    'Part of the milliseconds, ignored

                                Case Else
                                    'Unexpected data
                                    Throw New Exception("Invalid JSON: Found '" & readChar.ToString & "' in Timestamp")
                            End Select
                        Else
                            'Reading the seconds part of the timestamp until ", "
                            Select Case readChar.Value
                                Case ","
                                    'End of seconds part
                                    'Read in the millisecond part now
                                    'We need to preserve this second terminating char so as to properly catch the " " end character
                                    outNextChar = readChar
                                    inTimestamp = True

                                Case " ", vbTab, vbCr, vbLf
                                    'Skip whitespace between value and comma
                                    outNextChar = readChar

                                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                                    'Part of the seconds part
                                    sBuilder.Append(readChar)

                                Case Else
                                    'Unexpected data
                                    Throw New Exception("Invalid JSON: Found '" & readChar.ToString & "' in Timestamp")
                            End Select
                        End If

                    ' NumberLong keeps its raw text: whitespace is dropped, escapes are resolved
                    ' and everything else up to ')' is collected.
                    Case JSONParser.JSONValue.Type.LONG
                        If inEscape Then
                            sBuilder.Append(ProcessEscapedStringValue(readChar.Value))
                            inEscape = False
                        Else
                            Select Case readChar.Value
                                Case " ", vbTab, vbCr, vbLf
                                    'Ignore whitespace, keep building the name

                                Case ")"
                                    'End of value
                                    'Preserve value, skip past terminating char and any white spaces
                                    outNextChar = ReadUnicode(FromStream)
                                    If outNextChar.HasValue Then
                                        ' ControlChars.NullChar is skipped here as well as whitespace.
                                        While {" ", vbTab, vbCr, vbLf, ControlChars.NullChar}.Contains(outNextChar.Value)
                                            outNextChar = ReadUnicode(FromStream)

                                            If outNextChar.HasValue = False Then
                                                'End of data
                                                Exit While
                                            End If
                                        End While
                                    End If

                                    ' Quotes are stripped only when present at both ends, so
                                    ' NumberLong("42") and NumberLong(42) both give 42; the value
                                    ' is stored as that text, not parsed here.
                                    Dim str As String = sBuilder.ToString
                                    If str.StartsWith("""") AndAlso str.EndsWith("""") Then str = str.Substring(1, str.Length - 2)

                                    Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.LONG, str)

                                Case "\"
                                    'Escape character
                                    inEscape = True

                                Case Else
                                    sBuilder.Append(readChar)
                            End Select
                        End If

                End Select
            Else
                'Still determining type

                Select Case readChar.ToString.ToUpper
                    ' Type detection compares the upper-cased char, so f and F both start a false
                    ' value; whitespace before a value is skipped here.
                    Case " ", vbTab, vbCr, vbLf
                        'Skip whitespace
                        typeDetermined = False

                    Case """"
                        vtype = JSONParser.JSONValue.Type.STRING
                        sBuilder = New Text.StringBuilder
                        typeDetermined = True

                    ' A minus sign or a digit starts a number, and that char is kept as its first
                    ' char.
                    Case "-", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        vtype = JSONParser.JSONValue.Type.NUMBER
                        sBuilder = New Text.StringBuilder
                        sBuilder.Append(readChar)
                        typeDetermined = True

                    Case "{"
                        ' Containers are read recursively and return at once, since their readers
                        ' set outNextChar themselves.
                        Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.OBJECT, RecurseJSONObject(FromStream, outNextChar))

                    Case "["
                        Return New JSONParser.JSONValue(JSONParser.JSONValue.Type.ARRAY, RecurseJSONArray(FromStream, outNextChar))

                    ' In an array this ']' means no value follows, which happens for [] and for a
                    ' trailing comma as in [1,]; anywhere else a ']' here is an error.
                    Case "]"
                        'End of array...finished object
                        If AddingToArray Then
                            Return Nothing
                        Else
                            Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")
                        End If

                    Case "F"
                        vtype = JSONParser.JSONValue.Type.BOOLEAN
                        sBuilder = New Text.StringBuilder
                        sBuilder.Append(readChar)
                        typeDetermined = True

                    Case "T"
                        'Could be true or a Timestamp()
                        sBuilder = New Text.StringBuilder
                        sBuilder.Append(readChar)
                        readChar = ReadUnicode(FromStream)
                        If readChar.HasValue = False Then Throw New Exception("Invalid JSON: Unterminated value")
                        If UCase(readChar.Value) = "I" Then
                            For i As Integer = 2 To "TIMESTAMP(".Length - 1
                                readChar = ReadUnicode(FromStream)
                                If readChar.HasValue = False OrElse UCase(readChar.Value) <> "TIMESTAMP(".Substring(i, 1) Then
                                    Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")
                                End If
                            Next
                            vtype = JSONParser.JSONValue.Type.TIMESTAMP
                            sBuilder = New Text.StringBuilder
                        Else
                            vtype = JSONParser.JSONValue.Type.BOOLEAN
                            sBuilder.Append(readChar.Value)
                        End If
                        typeDetermined = True

                    Case "O"
                        'Could be an ObjectId()
                        For i As Integer = 1 To "OBJECTID(""".Length - 1
                            readChar = ReadUnicode(FromStream)
                            If readChar.HasValue = False OrElse UCase(readChar.Value) <> "OBJECTID(""".Substring(i, 1) Then
                                Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")
                            End If
                        Next

                        vtype = JSONParser.JSONValue.Type.OBJECT_ID
                        sBuilder = New Text.StringBuilder
                        typeDetermined = True

                    Case "I"
                        'Could be an ISODate()
                        For i As Integer = 1 To "ISODATE(""".Length - 1
                            readChar = ReadUnicode(FromStream)
                            If readChar.HasValue = False OrElse UCase(readChar.Value) <> "ISODATE(""".Substring(i, 1) Then
                                Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")
                            End If
                        Next

                        vtype = JSONParser.JSONValue.Type.ISO_DATE
                        sBuilder = New Text.StringBuilder
                        typeDetermined = True

                    Case "N"
                        'Could be the start of "null" or "NumberLong(...)"
                        Dim b As String = "N"
                        readChar = ReadUnicode(FromStream)
                        If readChar.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & readChar & "'")
                        b &= readChar.ToString
                        readChar = ReadUnicode(FromStream)
                        If readChar.HasValue = False Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & readChar & "'")
                        b &= readChar.ToString

                        ' NUL hands over to the boolean-word branch with NUL already collected,
                        ' whose lowercased check then expects a final l; NUM continues matching
                        ' NumberLong( from index 3.
                        If b.ToUpper = "NUL" Then
                            vtype = JSONParser.JSONValue.Type.BOOLEAN
                            sBuilder = New Text.StringBuilder
                            sBuilder.Append("NUL")
                            typeDetermined = True

                        ElseIf b.ToUpper = "NUM" Then
                            'Read in the rest of "NumberLong("
                            For i As Integer = 3 To "NUMBERLONG(".Length - 1
                                readChar = ReadUnicode(FromStream)
                                If readChar.HasValue = False OrElse UCase(readChar.Value) <> "NUMBERLONG(".Substring(i, 1) Then
                                    Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")
                                End If
                            Next

                            vtype = JSONParser.JSONValue.Type.LONG
                            sBuilder = New Text.StringBuilder
                            typeDetermined = True
                        Else
                            Throw New Exception("Invalid JSON: Expected 'NumberLong' or 'null' but found '" & b & "' instead")
                        End If

                    Case Else
                        Throw New Exception("Invalid JSON: Unexpected value '" & readChar & "'")

                End Select

            End If

            readChar = ReadUnicode(FromStream)
        End While

        ' The stream ended inside a value, e.g. a string without its closing quote or a number
        ' with nothing after it.
        If typeDetermined Then
            Throw New Exception("Invalid JSON: Unterminated value")
        End If

        ' Only whitespace was left before the end of data.
        Throw New Exception("Invalid JSON: Unable to determine value type")
    End Function

    ''' <summary>
    ''' Called with the stream just past '['. Like the object reader, sets outNextChar to the first
    ''' non-whitespace char after ']', or Nothing at the end of data.
    ''' </summary>
    Private Function RecurseJSONArray(FromStream As IO.Stream, ByRef outNextChar As System.Nullable(Of Char)) As JSONParser.JSONArray
        ' nextChar receives, from each value read, the first significant char after that value:
        ' ',' continues the loop and ']' ends it. Example [1, 2]: 1 ends at the comma, 2 ends at
        ' ']', so the loop stops with nextChar holding ']'.
        Dim retVals As New JSONParser.JSONArray
        Dim nextChar As Char

        'Add any values that are in the array
        Do
            Dim thisValue As JSONParser.JSONValue = RecurseJSONValue(FromStream, nextChar, True)

            ' Nothing means the value reader met ']' where a value should start, which ends an
            ' empty array or one with a trailing comma.
            If thisValue Is Nothing Then
                'End of array
                outNextChar = SkipWhitespace(FromStream, ReadUnicode(FromStream))

                Return retVals
            Else
                retVals.Add(thisValue)
            End If

        Loop While nextChar = ","

        If nextChar = "]" Then
            ' The ']' was already consumed by the value reader, so the next char is read fresh and
            ' whitespace skipped for the caller.
            outNextChar = SkipWhitespace(FromStream, ReadUnicode(FromStream))

            Return retVals
        Else
            ' Any other char, such as '}' inside an array, is rejected.
            Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & nextChar & "' instead")
        End If
    End Function

    ''' <summary>
    ''' Returns Current when it is not whitespace, otherwise reads on until a non-whitespace char or
    ''' the end of data, which gives Nothing.
    ''' </summary>
    Private Function SkipWhitespace(FromStream As IO.Stream, Current As System.Nullable(Of Char)) As System.Nullable(Of Char)
        While Current.HasValue AndAlso {" ", vbTab, vbCr, vbLf}.Contains(Current.Value)
            Current = ReadUnicode(FromStream)
        End While
        Return Current
    End Function

    ''' <summary>
    ''' Maps the char after a backslash to the char it stands for; quote, slash and backslash stand
    ''' for themselves. The u escape is not handled here, so callers deal with it before calling,
    ''' and any unknown letter throws.
    ''' </summary>
    Private Function ProcessEscapedStringValue(Value As Char) As Char
        'See https://github.com/mongodb/bson-ruby/blob/master/lib/bson/json.rb
        Select Case Value
            Case "/", """", "\"
                'Just a normal character
                Return Value

            Case "b"
                Return vbBack

            Case "f"
                Return vbFormFeed

            Case "n"
                Return vbLf

            Case "r"
                Return vbCr

            Case "t"
                Return vbTab

            Case Else
                Throw New Exception("Invalid JSON: Unknown string escape character '" & Value & "'")

        End Select
    End Function

#End Region

End Module
