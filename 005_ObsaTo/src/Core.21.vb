' Reads JSON text from a stream one character at a time, including the ObjectId, ISODate,
' Timestamp and NumberLong wrappers, and either fills schema-described target objects or parses
' and discards data that no schema covers. RecurseJSONValue reads single scalar values.
' RecurseJSONArray and RecurseAPIDictionaryListCollection loop over array items, hand each item to
' RecurseJSONValue, RecurseJSONObject or another reader, and then check the shared outLastCharRead
' for ',' or ']'. The ByRef outLastCharRead is the only cursor: readers finish by leaving it on
' the delimiter after what they consumed, and the caller must branch on it before reading further.
' When PerformClone is set, a second object graph is filled in step with the first.
Option Explicit On
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports ObsaTo.JSONParser

Partial Public Class Core

    ' Repeats START_ISODATE, START_OBJECTID in Core.vb (lines 9-17).
#If False Then
    Private Const START_ISODATE As String = "ISODATE(" & ControlChars.Quote
    Private Const START_OBJECTID As String = "OBJECTID(" & ControlChars.Quote
#End If

    ''' <summary>
    ''' Reads one scalar value and returns it: a string, a number as its raw text, a boolean, null,
    ''' ObjectId contents, ISODate and Timestamp as DateTime, and NumberLong as Int64. It works as a
    ''' small state machine: the first non-whitespace character fixes oValueType, and each later
    ''' character goes to that type's branch until the value closes. FirstCharAlreadyRead is for
    ''' callers that have already placed the value's first character in outLastCharRead.
    ''' AllowEmptyArray lets a ']' where a value was expected return Nothing and leave ']' for the
    ''' caller's loop.
    ''' </summary>
    Private Shared Function RecurseJSONValue(ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, Optional ByVal AllowEmptyArray As Boolean = False, Optional ByVal FirstCharAlreadyRead As Boolean = False) As Object

        Dim oValueType As JSONValue.Type
        Dim bValueTypeDetected As Boolean = False
        ' Set after a backslash so that the next character is taken as an escape code rather than
        ' as a delimiter; the string, ObjectId, ISODate and NumberLong branches all use it.
        Dim bNowInsideEscapedString As Boolean = False
        Dim oBuilder As StringBuilder = Nothing
        ' Inside Timestamp(seconds, increment) this switches on at the comma: digits before the
        ' comma are collected, and digits after it are only checked.
        Dim bInsideTimeStamp As Boolean = False

        If Not FirstCharAlreadyRead Then
            outLastCharRead = ReadUnicode(FromStream)
        End If

        While outLastCharRead IsNot Nothing
            If bValueTypeDetected Then
                Select Case oValueType
                    Case JSONValue.Type.STRING
                        If bNowInsideEscapedString Then
                            If CStr(outLastCharRead.Value) = "u" Then
                                'unicode character
                                Dim MSB1 = ReadUnicode(FromStream)
                                If MSB1 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim MSB2 = ReadUnicode(FromStream)
                                If MSB2 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim LSB1 = ReadUnicode(FromStream)
                                If LSB1 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")
                                Dim LSB2 = ReadUnicode(FromStream)
                                If LSB2 Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of data")

                                Dim MSB As String = CStr(MSB1) & CStr(MSB2)
                                Dim LSB As String = CStr(LSB1) & CStr(LSB2)

                                Dim UnicodeBytes(1) As Byte
                                ' Each byte is high digit times 16 plus low digit, at most
                                ' 15*16+15 = 255, so it fits in a Byte.
                                UnicodeBytes(0) = Convert.ToByte(CStr(LSB(0)), 16) * Convert.ToByte(16) + Convert.ToByte(CStr(LSB(1)), 16)
                                UnicodeBytes(1) = Convert.ToByte(CStr(MSB(0)), 16) * Convert.ToByte(16) + Convert.ToByte(CStr(MSB(1)), 16)
                                oBuilder.Append(ChrW(CInt(UnicodeBytes(1)) * 256 + UnicodeBytes(0)))
                            Else
                                oBuilder.Append(ProcessEscapedStringValue(CChar(outLastCharRead)))
                            End If

                            bNowInsideEscapedString = False
                            ' Jumping past the closing-quote and backslash checks keeps an escaped
                            ' quote or backslash as content instead of ending the string.
                            GoTo CONTINUE_WHILE
                        End If

                        Select Case CChar(outLastCharRead)
                            Case """"c
                                ' Moves past the closing quote to the next non-whitespace
                                ' character, which is the delimiter the caller inspects.
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Return oBuilder.ToString()
                            Case "\"c
                                bNowInsideEscapedString = True
                            Case Else
                                oBuilder.Append(CChar(outLastCharRead))
                        End Select

                    Case JSONValue.Type.NUMBER
                        Select Case CChar(outLastCharRead)
                            ' Numbers have no closing mark, so the first delimiter or whitespace
                            ' ends them. The characters between are not checked, and the text
                            ' comes back unparsed, so "-12.5" is returned as that string.
                            Case ","c, "]"c, "}"c, " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                ' The terminator, such as ',' or ']', belongs to the enclosing
                                ' structure, so it must stay available to the caller rather than
                                ' be stepped over the way a closing quote is.
                                GetNextNonWhitespaceChar(FromStream, outLastCharRead)
                                Return oBuilder.ToString()
                            Case Else
                                oBuilder.Append(CChar(outLastCharRead))
                        End Select

                    Case JSONValue.Type.BOOLEAN
                        oBuilder.Append(CChar(outLastCharRead))
                        ' Compared in lower case after every added character, so "TRUE" and "True"
                        ' both give True.
                        Select Case oBuilder.ToString().ToLower()
                            Case "true"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Return True
                            Case "false"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Return False
                            ' null also ends here, because the "N" path preloads the builder with
                            ' "NUL" and the next 'l' completes the word.
                            Case "null"
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Return Nothing
                            Case Else
                                ' A partial word is accepted while it is still a prefix; "tx"
                                ' fails at once because "true" does not start with it.
                                If oBuilder.ToString().ToLower().StartsWith("t") Then
                                    If Not "true".StartsWith(oBuilder.ToString().ToLower()) Then Throw New Exception("Invalid JSON: Expected 'true' value but found '" & oBuilder.ToString() & "' instead")
                                ElseIf oBuilder.ToString().ToLower().StartsWith("f") Then
                                    If Not "false".StartsWith(oBuilder.ToString().ToLower()) Then Throw New Exception("Invalid JSON: Expected 'false' value but found '" & oBuilder.ToString() & "' instead")
                                Else
                                    If Not "null".StartsWith(oBuilder.ToString().ToLower()) Then Throw New Exception("Invalid JSON: Expected 'null' value but found '" & oBuilder.ToString() & "' instead")
                                End If
                        End Select

                    Case JSONValue.Type.OBJECT_ID
                        If bNowInsideEscapedString Then
                            oBuilder.Append(ProcessEscapedStringValue(CChar(outLastCharRead)))
                            bNowInsideEscapedString = False
                            GoTo CONTINUE_WHILE
                        End If

                        Select Case CChar(outLastCharRead)
                            Case """"c
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                ' After the content's closing quote, and after optional
                                ' whitespace, the next character must be ')'.
                                If CChar(outLastCharRead) <> ")"c Then Throw New Exception("Invalid JSON: Expected ')' at end of ObjectId but found '" & outLastCharRead.ToString() & "' instead")
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Return oBuilder.ToString()
                            Case "\"c
                                bNowInsideEscapedString = True
                            Case Else
                                oBuilder.Append(CChar(outLastCharRead))
                        End Select

                    Case JSONValue.Type.ISO_DATE
                        If bNowInsideEscapedString Then
                            oBuilder.Append(ProcessEscapedStringValue(CChar(outLastCharRead)))
                            bNowInsideEscapedString = False
                            GoTo CONTINUE_WHILE
                        End If

                        Select Case CChar(outLastCharRead)
                            Case """"c
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                If CChar(outLastCharRead) <> ")"c Then Throw New Exception("Invalid JSON: Expected ')' at end of ISODate but found '" & outLastCharRead.ToString() & "' instead")
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                ' CDate parses with the current culture's date rules, and the
                                ' result is converted to UTC; a value of unspecified kind is
                                ' treated as local time.
                                Dim oDate = CDate(oBuilder.ToString())
                                Return oDate.ToUniversalTime
                            Case "\"c
                                bNowInsideEscapedString = True
                            Case Else
                                oBuilder.Append(CChar(outLastCharRead))
                        End Select

                    Case JSONValue.Type.TIMESTAMP
                        ' For Timestamp(90, 3), "90" is collected, the comma switches state, 3 is
                        ' checked and dropped, and ')' yields 90 seconds past the Unix epoch.
                        If bInsideTimeStamp Then
                            Select Case CChar(outLastCharRead)
                                Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                    ' whitespace, ignore

                                Case ")"c
                                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                    ' The epoch value has unspecified kind, which ToLocalTime
                                    ' treats as UTC, so the result is the local time for those
                                    ' seconds.
                                    Dim oDate = New DateTime(1970, 1, 1)
                                    ' An empty seconds part, as in Timestamp(,1), makes
                                    ' Double.Parse throw.
                                    oDate = oDate.AddSeconds(Double.Parse(oBuilder.ToString))
                                    Return oDate.ToLocalTime

                                Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                    ' do nothing

                                Case Else
                                    Throw New Exception("Invalid JSON: Found '" & outLastCharRead.ToString() & "' in Timestamp")
                            End Select

                        Else
                            ' A ')' is not accepted before the comma, so the increment part is
                            ' required.
                            Select Case CChar(outLastCharRead)
                                Case ","c
                                    bInsideTimeStamp = True

                                Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                    ' whitespace, ignore

                                Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                    oBuilder.Append(CChar(outLastCharRead))

                                Case Else
                                    Throw New Exception("Invalid JSON: Found '" & outLastCharRead.ToString() & "' in Timestamp")
                            End Select
                        End If

                    ' Accepts both NumberLong(42) and NumberLong("42"); whitespace anywhere inside
                    ' is dropped rather than collected.
                    Case JSONValue.Type.LONG
                        If bNowInsideEscapedString Then
                            oBuilder.Append(ProcessEscapedStringValue(CChar(outLastCharRead)))
                            bNowInsideEscapedString = False
                            GoTo CONTINUE_WHILE
                        End If

                        Select Case CChar(outLastCharRead)
                            Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
                                ' whitespace, ignore

                            Case ")"c
                                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                                Dim sValue = oBuilder.ToString()
                                ' Strips one pair of surrounding quotes, so NumberLong("42")
                                ' arrives as "42" in quotes and converts to 42. Convert.ToInt64
                                ' throws on text that is not numeric or is out of range.
                                If sValue.StartsWith(ControlChars.Quote) AndAlso sValue.EndsWith(ControlChars.Quote) Then sValue = sValue.Substring(1, sValue.Length - 2)
                                Return Convert.ToInt64(sValue)

                            Case "\"c
                                bNowInsideEscapedString = True

                            Case Else
                                oBuilder.Append(CChar(outLastCharRead))

                        End Select

                    Case Else
                        ' default.

                End Select

            Else
                ' Set before matching so that any recognised first character moves to the typed
                ' branches; the whitespace case clears it again so the loop keeps waiting.
                bValueTypeDetected = True
                ' Upper-casing makes the leading type letters case-insensitive, so t, f, n, o and
                ' i work as well.
                Select Case outLastCharRead.ToString().ToUpper()
                    Case " ", ControlChars.Tab, ControlChars.Cr, ControlChars.Lf
                        ' whitespace, wait for next char
                        bValueTypeDetected = False

                    Case ControlChars.Quote   ' "
                        oValueType = JSONValue.Type.STRING
                        oBuilder = New StringBuilder()

                    Case "-", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                        oValueType = JSONValue.Type.NUMBER
                        oBuilder = New StringBuilder()
                        oBuilder.Append(CChar(outLastCharRead))

                    ' One more character decides the type: 'I' means Timestamp, and anything else
                    ' continues as a true literal, so "tr" goes on as a boolean prefix.
                    Case "T"
                        ' either true or Timestamp(seconds, increment)
                        oBuilder = New StringBuilder()
                        oBuilder.Append(CChar(outLastCharRead))
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value")
                        ' The prefix loop starts at index 2 because 'T' and 'I' are already
                        ' consumed; each further character must equal the next character of
                        ' START_TIMESTAMP once upper-cased, with no whitespace allowed.
                        If UCase(CChar(outLastCharRead)) = "I"c Then
                            ' check for "TIMESTAMP("
                            For i = 2 To START_TIMESTAMP.Length - 1
                                outLastCharRead = ReadUnicode(FromStream)
                                If outLastCharRead Is Nothing OrElse UCase(CChar(outLastCharRead)) <> START_TIMESTAMP.Substring(i, 1) Then
                                    Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                                End If
                            Next
                            oValueType = JSONValue.Type.TIMESTAMP
                            oBuilder = New StringBuilder()
                        Else
                            oValueType = JSONValue.Type.BOOLEAN
                            oBuilder.Append(CChar(outLastCharRead))
                        End If

                    Case "F"
                        oValueType = JSONValue.Type.BOOLEAN
                        oBuilder = New StringBuilder()
                        oBuilder.Append(CChar(outLastCharRead))

                    ' The rest of START_OBJECTID must follow exactly, ignoring case, and the
                    ' content is then read up to the next unescaped quote.
                    Case "O"
                        ' check for "OBJECTID("
                        For i = 1 To START_OBJECTID.Length - 1
                            outLastCharRead = ReadUnicode(FromStream)
                            If outLastCharRead Is Nothing OrElse UCase(CChar(outLastCharRead)) <> START_OBJECTID.Substring(i, 1) Then
                                Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                            End If
                        Next
                        oValueType = JSONValue.Type.OBJECT_ID
                        oBuilder = New StringBuilder()

                    Case "I"
                        ' check for "ISODATE("
                        For i = 1 To START_ISODATE.Length - 1
                            outLastCharRead = ReadUnicode(FromStream)
                            If outLastCharRead Is Nothing OrElse UCase(CChar(outLastCharRead)) <> START_ISODATE.Substring(i, 1) Then
                                Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                            End If
                        Next
                        oValueType = JSONValue.Type.ISO_DATE
                        oBuilder = New StringBuilder()

                    ' Three characters are needed to tell null from NumberLong: "NUL" goes to the
                    ' boolean branch with the builder preloaded, and "NUM" goes on matching
                    ' START_NUMBERLONG from index 3.
                    Case "N"
                        ' either NumberLong ("NumberLong(longint)") or null
                        Dim sNTorNL As String = "N"
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & CStr(outLastCharRead) & "'")
                        sNTorNL &= outLastCharRead.ToString()
                        outLastCharRead = ReadUnicode(FromStream)
                        If outLastCharRead Is Nothing Then Throw New Exception("Invalid JSON: Unexpected end of value at '" & CStr(outLastCharRead) & "'")
                        sNTorNL &= outLastCharRead.ToString()

                        If sNTorNL.ToUpper() = "NUL" Then
                            oValueType = JSONValue.Type.BOOLEAN
                            oBuilder = New StringBuilder()
                            oBuilder.Append("NUL")
                        ElseIf sNTorNL.ToUpper() = "NUM" Then

                            ' this is a NumberLong
                            ' check for "NUMBERLONG("
                            For i = 3 To START_NUMBERLONG.Length - 1
                                outLastCharRead = ReadUnicode(FromStream)
                                If outLastCharRead Is Nothing OrElse UCase(CChar(outLastCharRead)) <> START_NUMBERLONG.Substring(i, 1) Then
                                    Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")
                                End If
                            Next
                            oValueType = JSONValue.Type.LONG
                            oBuilder = New StringBuilder()

                        Else
                            Throw New Exception("Invalid JSON: Expected 'NumberLong' or 'null' but found '" & sNTorNL & "' instead")

                        End If

                    ' Returning Nothing leaves ']' in outLastCharRead, so the calling loop sees it
                    ' and closes the array; with FirstCharAlreadyRead set, "[1,]" ends this way
                    ' too. Since null also returns Nothing, the result alone does not tell the two
                    ' cases apart.
                    Case "]"
                        '' Empty array (not supported by BridaTo)
                        If AllowEmptyArray Then Return Nothing
                        Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")

                    Case Else
                        Throw New Exception("Invalid JSON: Unexpected value '" & CStr(outLastCharRead) & "'")

                End Select

            End If

CONTINUE_WHILE:
            ' Each branch that does not return reaches this point and reads the next character.
            outLastCharRead = ReadUnicode(FromStream)

        End While

        ' If the stream ends inside a value, including a bare number with nothing after it, the
        ' error is Unterminated; if it ends before any value starts, the error is about the value
        ' type.
        If bValueTypeDetected Then
            Throw New Exception("Invalid JSON: Unterminated value")
        Else
            Throw New Exception("Invalid JSON: Unable to determine value type")
        End If

    End Function

    ''' <summary>
    ''' Parses an array whose '[' is the current character. With no SchemaItem, the items are parsed
    ''' and discarded, with recursion into nested arrays and objects. Otherwise the schema chooses a
    ''' dictionary-list reader, a collection reader, or filling intoObject by index. The item loops
    ''' here finish by moving past ']'.
    ''' </summary>
    Private Shared Sub RecurseJSONArray(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)
        ' We should currently be at the '[' character
        ' array can contain any JSON value
        ' [ "ab{c", "d","e" ]
        ' [  {"a":1,"b":2},{"c":3,"d":3},{"e":5,"f":6}]
        ' [["a"],["b"],["c"]]
        ' ["a",["b"],["c"]]
        ' [[[{"a":1}]]]

        If SchemaItem Is Nothing Then
            Dim bArrayContainsObjects As Boolean = False
            Dim bIsFirstItem As Boolean = True

            Do
                GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)

                ' Only the first item can be ']' here; a ']' after a comma is handled by
                ' RecurseJSONValue through its AllowEmptyArray path.
                If bIsFirstItem Then
                    If outLastCharRead = "]"c Then
                        ' empty array
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Return
                    End If

                    ' If the first item starts with '{', every item is parsed as an object.
                    bArrayContainsObjects = (CStr(outLastCharRead.Value) = "{")
                    bIsFirstItem = False
                End If

                ' In [{"a":1},2], the 2 is also sent to RecurseJSONObject, because the first item
                ' fixed the array as objects.
                If bArrayContainsObjects OrElse CStr(outLastCharRead.Value) = "{" Then
                    RecurseJSONObject(Schema, SchemaItem, Path, True, FromStream, outLastCharRead, Nothing, Nothing, False)
                ElseIf CStr(outLastCharRead.Value) = "[" Then
                    RecurseJSONArray(Schema, SchemaItem, Path, FromStream, outLastCharRead, Nothing, Nothing, False)
                Else
                    ' FirstCharAlreadyRead is True because the advance at the top of the loop
                    ' already put the item's first character in outLastCharRead.
                    RecurseJSONValue(FromStream, outLastCharRead, True, True)
                End If

                ' The nested readers leave the delimiter after the item here; ',' loops back and
                ' advances onto the next item.
                Select Case outLastCharRead.Value
                    Case ","c

                    Case "]"c
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Return

                    Case Else
                        Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & CStr(outLastCharRead) & "' instead")

                End Select

            Loop

        ElseIf SchemaItem.APIType = clsSBSchema.APIType.APIDictionaryList Then
            ' recurse value
            RecurseJSONValue(Schema, SchemaItem, Path, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
        ElseIf SchemaItem.IsCollection Then
            ' recurse collection
            RecurseJSONCollection(Schema, SchemaItem, Path, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
        Else
            ' intoObject is indexed from 0 and never grown here, so it must already have a slot
            ' for every item.
            Dim iIndex As Integer = 0

            Do
                ' Object items get a new instance for each slot, parsed by the schema-aware
                ' RecurseJSONValue overload; when PerformClone is set, a separate clone instance
                ' is parsed in step.
                If SchemaItem.Array.ItemTypeCode = TypeCode.Object Then
                    Dim oValue = SchemaItem.Array.CreateItem
                    Dim oClone As Object = Nothing
                    If PerformClone Then
                        oClone = SchemaItem.Array.CreateItem()
                    End If
                    RecurseJSONValue(Schema, SchemaItem, Path, FromStream, outLastCharRead, oValue, oClone, PerformClone)
                    ' If the overload leaves oValue as Nothing, that is taken as an empty array,
                    ' and parsing ends after moving past the current character.
                    If oValue Is Nothing Then
                        ' Empty array
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Return
                    End If
                    intoObject(iIndex) = oValue
                    If PerformClone Then outClone(iIndex) = oClone

                    iIndex += 1
                Else
                    ' Without FirstCharAlreadyRead, the reader first reads past the current '[' or
                    ' ','; a ']' as the first item therefore puts Nothing in slot 0 and ends the
                    ' loop.
                    intoObject(iIndex) = RecurseJSONValue(FromStream, outLastCharRead, True)
                    ' The clone slot gets the same scalar value rather than a separately parsed
                    ' one.
                    If PerformClone Then outClone(iIndex) = intoObject(iIndex)

                    iIndex += 1
                End If

                Select Case outLastCharRead.Value
                    Case ","c

                    Case "]"c
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                        Return

                    Case Else
                        Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & CStr(outLastCharRead) & "' instead")

                End Select

            Loop
        End If

    End Sub

    ''' <summary>
    ''' Reads a JSON array into a new list created by SchemaItem and stores it in intoObject under
    ''' Key, and stores the clone list in outClone under KeyClone when PerformClone is set. The item
    ''' schema comes from the "\Items" child of Path. Object items are built with
    ''' ValueItemConstructor and parsed by RecurseJSONObject; all other items are read by
    ''' RecurseJSONValue.
    ''' </summary>
    Private Shared Sub RecurseAPIDictionaryListCollection(ByVal Schema As clsSBSchema,
                                               ByVal SchemaItem As clsSBSchema.SchemaItem,
                                               ByVal Key As Object,
                                               ByVal KeyClone As Object,
                                               ByVal Path As String,
                                               ByVal ValueItemType As Type,
                                               ByVal ValueItemTypeCode As TypeCode,
                                               ByVal ValueItemConstructor As ConstructorInfo,
                                               ByVal FromStream As IO.Stream,
                                               ByRef outLastCharRead As Char?,
                                               ByRef intoObject As Object,
                                               ByRef outClone As Object,
                                               ByVal PerformClone As Boolean)
        ' We have just parsed property key of phrase '"Key"'

        Dim sItemsPath As String = Path & "\Items"
        Dim oSchemaItemItems = Schema.GetSchema(sItemsPath)
        ' The value after the key is expected to start with '[' as its next non-whitespace
        ' character.
        MatchNextNonWhitespaceCharAfterThis("["c, FromStream, outLastCharRead, False)

        Dim oArrayList = SchemaItem.Create()
        Dim oArrayListClone As Object = Nothing
        If PerformClone Then
            oArrayListClone = SchemaItem.Create()
        End If

        While True
            If ValueItemTypeCode = TypeCode.Object Then

                Dim oValue = modExtensions.Create(ValueItemTypeCode, ValueItemConstructor)
                Dim oValueClone As Object = Nothing
                If PerformClone Then
                    oValueClone = modExtensions.Create(ValueItemTypeCode, ValueItemConstructor)
                End If

                RecurseJSONObject(Schema, oSchemaItemItems, sItemsPath, True, FromStream, outLastCharRead, oValue, oValueClone, PerformClone)
                oArrayList.Add(oValue)
                If PerformClone Then oArrayListClone.Add(oValueClone)
            Else

                ' AllowEmptyArray lets "[]", or a ']' right after a comma, return Nothing instead
                ' of throwing.
                Dim oValue = RecurseJSONValue(FromStream, outLastCharRead, True)
                ' Results of Nothing, whether from an empty array or a null item, are not added,
                ' so [1,null,2] yields two items.
                If oValue IsNot Nothing Then
                    oArrayList.Add(oValue)
                    If PerformClone Then oArrayListClone.Add(oValue)
                End If
            End If

            Select Case outLastCharRead.Value
                Case ","c
                    ' Only object items advance past the ','. RecurseJSONValue reads past it on
                    ' its own, while RecurseJSONObject is started on the item's first character,
                    ' as in RecurseJSONArray.
                    If ValueItemTypeCode = TypeCode.Object Then
                        GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                    End If
                Case "]"c
                    GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
                    ' The list is stored only when ']' is reached, so if an error is thrown
                    ' earlier, the target key is left unassigned.
                    intoObject(Key) = oArrayList
                    If PerformClone Then outClone(KeyClone) = oArrayListClone
                    Exit While
                Case Else
                    Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & CStr(outLastCharRead) & "' instead")
            End Select

        End While

    End Sub

End Class
