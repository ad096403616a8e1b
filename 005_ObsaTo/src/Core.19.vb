' Converts JSON text into typed objects by streaming UTF-16LE characters through a hand-written
' recursive-descent reader, and turns JSONObject, JSONArray and JSONValue trees back into text.
' ConvertToObject caches a clsSBSchema per type, then RecurseJSONObject walks the name/value
' pairs, looking each member up by a backslash-joined path such as Root\Member and handing
' collection-shaped members to RecurseAPIDictionaryList or RecurseAPIIDList. The readers share one
' lookahead convention: outLastCharRead holds the most recently read character, and most routines
' leave it on the first non-whitespace character after what they parsed, so callers choose their
' next step from it without rereading. When a clone is requested, every object and value that is
' created is mirrored into a second object graph passed as outClone. The StringFrom methods append
' their output recursively to one shared StringBuilder.
Imports System.Text
Imports System.Collections.ObjectModel
Imports ObsaTo.JSONParser
Imports ObsaTo.modJSONParser
Imports System.Web
Imports System.IO
Imports System.Reflection
Imports System.IO.Compression
Imports System.Collections.Generic
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Collections.Concurrent
Imports System.Security.Cryptography

Partial Public Class Core
	
	' <summary>
	' Deserialize the specified JSON to an object of type T.
	' </summary>
	<System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
	Public Shared Function ConvertToObject(Of T As New)(ByVal JSONString As String) As T
		' Writing through a StreamWriter with Encoding.Unicode produces UTF-16LE bytes, which is
		' the only encoding that ReadUnicode understands.
		Using ms As New IO.MemoryStream
			Using sw As New IO.StreamWriter(ms, System.Text.Encoding.Unicode)
				sw.Write(JSONString)
				sw.Flush()
				ms.Position = 0
				' Consumes the two-byte byte order mark that the writer emits at the start of the
				' stream, so the parser's first character is real JSON text.
				ReadUnicode(ms)
				' Nothing and False are passed, so no clone graph is built.
				Return ConvertToObject(Of T)(ms, Nothing, False)
			End Using
		End Using
	End Function
	' <summary>
	' Deserialize the specified JSON to an object of type T.
	' </summary>
	<System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
	Public Shared Function ConvertToObject(Of T As New)(ByVal JSONString As String, ByRef outClone As T) As T
		Using ms As New IO.MemoryStream
			Using sw As New IO.StreamWriter(ms, System.Text.Encoding.Unicode)
				sw.Write(JSONString)
				sw.Flush()
				ms.Position = 0
				ReadUnicode(ms)
				' Follows the same path as the single-argument overload, but outClone receives a
				' second, separately built instance filled from the same JSON.
				Return ConvertToObject(Of T)(ms, outClone, True)
			End Using
		End Using
	End Function
	
	''' <summary>
	''' Reads one UTF-16LE code unit, low byte first. Example: the bytes 0x7B then 0x00 give
	''' 0*256+123, which is '{'. It returns Nothing at end of stream, including when only one byte
	''' of a pair remains, and every reader treats that as end of input.
	''' </summary>
	Private Shared Function ReadUnicode(ByVal Stream As IO.Stream) As Char?
		Dim LSB As Integer = Stream.ReadByte
		If LSB = -1 Then Return Nothing
		Dim MSB As Integer = Stream.ReadByte
		If MSB = -1 Then Return Nothing
		Return ChrW((MSB * 256) + LSB)
	End Function
	
	' <summary>
	' Deserialize the specified JSON Stream to an object of type T.
	' The Stream must begin with Utf-16LE Encoding
	' </summary>
	Private Shared Function ConvertToObject(Of T As New)(ByVal Stream As IO.Stream, ByRef outClone As T, ByVal PerformClone As Boolean) As T
		' Ends up holding the first non-whitespace character after the root object's closing
		' brace, or Nothing when the stream ends there.
		Dim CharAfterObject As Char?
		Dim LastCharRead As Char?
		Dim Schema As clsSBSchema = Nothing
		' Schemas are built once per type and shared across threads, so lookup and insert
		' happen under one lock. The key is the type's AssemblyQualifiedName, as in APIClone.
		SyncLock Schemas
			If Not Schemas.TryGetValue(GetType(T).AssemblyQualifiedName, Schema) Then
				'Need to create
				Schema = New clsSBSchema
				Schema.AddRoot(Of T)()
				' Schema entries are keyed by paths rooted at the type's short Name, and the
				' parser below builds its paths from the same root, so both must use
				' GetType(T).Name.
				GetNodeSBSchema(GetType(T).Name, Schema, GetType(T))
				Schemas.Add(GetType(T).AssemblyQualifiedName, Schema)
			End If
		End SyncLock
		
		' Only whitespace may come before the root object. Any other character except '{' throws,
		' and a stream with no characters falls through to the final throw.
		LastCharRead = ReadUnicode(Stream)
		Do Until Not LastCharRead.HasValue
			Select Case LastCharRead.Value
				Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
					'skip whitespace
					LastCharRead = ReadUnicode(Stream)
				Case "{"c
					' The New constraint guarantees the public parameterless constructor that
					' Activator needs.
					Dim ret As T = Activator.CreateInstance(Of T)()
					If PerformClone Then outClone = Activator.CreateInstance(Of T)()
					' The '{' counts as consumed at this point. RecurseJSONObject starts by
					' reading the first pair name and returns with CharAfterObject set to whatever
					' follows the matching '}'.
					RecurseJSONObject(Schema, Nothing, GetType(T).Name, False, Stream, CharAfterObject, ret, outClone, PerformClone)
					'everything after the object has to be whitespace
					Do
						If Not CharAfterObject.HasValue Then Return ret
						Select Case CharAfterObject.Value
							Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF
							'everything is fine, keep going.
							Case Else
								Throw New Exception("Invalid JSON: Unexpected data after end of object")
						End Select
						LastCharRead = ReadUnicode(Stream)
						If Not LastCharRead.HasValue Then Return ret
						CharAfterObject = LastCharRead
					Loop
				Case Else
					Throw New Exception("Invalid JSON: Expected '{' but found '" & LastCharRead & "' instead")
			End Select
		Loop
		Throw New Exception("Invalid JSON: Expected '{'")
	End Function
	
	
	

	''' <summary>
	''' Writes a JSONObject as {name:value,...}. A Nothing object is written as null, and names go
	''' through EscapeJSONStringName, so simple names stay unquoted.
	''' </summary>
	Private Sub StringFromJSONObject(ByVal JSONObject As JSONObject, ByRef sBuilder As StringBuilder)
		If JSONObject Is Nothing Then
			sBuilder.Append("null")
		Else
			sBuilder.Append("{")
			For i As Integer = 0 To JSONObject.Count - 1
				sBuilder.Append(EscapeJSONStringName(JSONObject(i).Name) & ":")
				StringFromJSONValue(JSONObject(i).Value, sBuilder)
				' Commas go only between pairs, never after the last one.
				If i < JSONObject.Count - 1 Then sBuilder.Append(",")
			Next
			sBuilder.Append("}")
		End If
	End Sub
	Private Sub StringFromJSONPair(ByVal JSONPair As JSONPair, ByRef sBuilder As StringBuilder)
		sBuilder.Append(EscapeJSONStringName(JSONPair.Name) & ":")
		StringFromJSONValue(JSONPair.Value, sBuilder)
	End Sub
	''' <summary>
	''' Unlike objects, a Nothing array is written as an empty [] rather than null.
	''' </summary>
	Private Sub StringFromJSONArray(ByVal JSONArray As JSONArray, ByRef sBuilder As StringBuilder)
		sBuilder.Append("[")
		If JSONArray IsNot Nothing Then
			For i As Integer = 0 To JSONArray.Count - 1
				StringFromJSONValue(JSONArray(i), sBuilder)
				If i < JSONArray.Count - 1 Then sBuilder.Append(",")
			Next
		End If
		sBuilder.Append("]")
	End Sub
	
	''' <summary>
	''' Numbers use the invariant culture, so the decimal separator is always a period. LONG,
	''' OBJECT_ID, ISO_DATE and TIMESTAMP are written as shell-style wrapper calls rather than plain
	''' JSON values, and any other type falls back to an escaped string.
	''' </summary>
	Private Sub StringFromJSONValue(ByVal JSONValue As JSONValue, ByRef sBuilder As StringBuilder)
		With JSONValue
			Select Case .ValueType
				Case JSONValue.Type.ARRAY
					StringFromJSONArray(.ArrayVal, sBuilder)
				Case JSONValue.Type.BOOLEAN
					' Boolean.ToString gives True or False, and lower-casing turns that into
					' JSON's true or false.
					sBuilder.Append(.BoolVal.ToString.ToLower)
				Case JSONValue.Type.LONG
					sBuilder.Append("NumberLong(" & .NumVal.ToString & ")")
				Case JSONValue.Type.NUMBER
					sBuilder.Append(.NumVal.ToString(System.Globalization.CultureInfo.InvariantCulture))
				Case JSONValue.Type.OBJECT
					StringFromJSONObject(.ObjVal, sBuilder)
				Case JSONValue.Type.OBJECT_ID
					sBuilder.Append("ObjectId(" & modJSONParser.EscapeJSONStringValue(.StringVal) & ")")
				Case JSONValue.Type.ISO_DATE
					sBuilder.Append("ISODate(""" & GetISODateString(.DateVal) & """)")
				Case JSONValue.Type.TIMESTAMP
					Dim start As New DateTime(1970, 1, 1)
					' Counts the whole seconds between DateVal and start, rounded by
					' Convert.ToInt64. The second argument of Timestamp is always 1.
					Dim secs As Int64 = Convert.ToInt64((.DateVal - start).TotalSeconds)
					sBuilder.Append("Timestamp(" & secs & ",1)")
				Case Else
					sBuilder.Append(modJSONParser.EscapeJSONStringValue(.StringVal))
			End Select
		End With
	End Sub
	''' <summary>
	''' Escapes a pair name. Backslashes are doubled first, so the backslashes added by the later
	''' replacements are not doubled again.
	''' </summary>
	Private Function EscapeJSONStringName(ByVal Name As String) As String
		Dim n As String = Name.Replace("\", "\\")
		n = n.Replace(ControlChars.Quote, "\" & ControlChars.Quote)
		n = n.Replace("/", "\/")
		n = n.Replace(vbLf, "\n")
		n = n.Replace(vbCr, "\r")
		n = n.Replace(vbTab, "\t")
		For i As Integer = n.Count - 1 To 0 Step -1
			If AscW(n(i)) > 255 Then 'extended characters are escaped as \uXXXX
				n = n.Substring(0, i) & "\u" & AscW(n(i)).ToString("X4") & n.Substring(i + 1)
			End If
		Next
		' A name is quoted only when it contains a period or a space. For example, a.b is written
		' as "a.b", but ab stays ab.
		If n.Contains(".") OrElse n.Contains(" ") Then Return ControlChars.Quote & n & ControlChars.Quote
		Return n
	End Function
	''' <summary>
	''' Undoes JSON string escapes in place, searching again for the next backslash after each
	''' replacement.
	''' </summary>
	Public Function UnescapeJSONStringValue(ByVal Value As String) As String
		Dim s As String = Value
		Dim FromIndex As Integer = 0
		Dim idx As Integer = s.IndexOf("\")
		While idx <> -1
			If idx = s.Length - 1 Then Exit While
			Select Case s(idx + 1)
				' Dropping the backslash keeps the escaped character, so \\ becomes \ and \"
				' becomes ".
				Case ControlChars.Quote, "/"c, "\"c
					s = s.Substring(0, idx) & s.Substring(idx + 1)
				Case "n"c
					s = s.Substring(0, idx) & vbLf & s.Substring(idx + 2)
				Case "r"c
					s = s.Substring(0, idx) & vbCr & s.Substring(idx + 2)
				Case "t"c
					s = s.Substring(0, idx) & vbTab & s.Substring(idx + 2)
				Case "u"c
					If idx > s.Length - 6 Then Exit While
					Dim HexVal1 As Byte = Convert.ToByte(s.Substring(idx + 2, 2), 16)
					Dim HexVal2 As Byte = Convert.ToByte(s.Substring(idx + 4, 2), 16)
					s = s.Substring(0, idx) & ChrW(CInt(HexVal1) * 256 + HexVal2) & s.Substring(idx + 6)
			End Select
			' Searching from idx+1 skips the character just produced, so a backslash that came
			' from \\ is not treated as the start of a new escape. Unknown escapes such as \x are
			' left untouched.
			FromIndex = idx + 1
			idx = s.IndexOf("\", FromIndex)
		End While
		Return s
	End Function

	
	' <summary>
	' Recurses a JSON Object into the object being built; throws if the JSON is invalid
	' </summary>
	' <param name="intoObject">The object that is being built</param>
	' <param name="outClone">The equivalent clone object, stripped of nulls</param>
	Private Shared Sub RecurseJSONObject(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal PathAlreadyLookedUp As Boolean, ByVal FromStream As System.IO.Stream, ByRef outLastCharRead As Char?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)
		' iSchema describes this object itself. PathAlreadyLookedUp lets callers that already hold
		' the SchemaItem skip the lookup by Path.
		Dim iSchema As clsSBSchema.SchemaItem, APIType As clsSBSchema.APIType
		If PathAlreadyLookedUp Then
			iSchema = SchemaItem
		Else
			iSchema = Schema.GetSchema(Path)
		End If
		If iSchema IsNot Nothing Then ' JSON nodes are not always from objects.
			APIType = iSchema.APIType
			' A collection-shaped schema takes over the whole JSON value: a new collection is
			' filled and assigned, and the method returns without running the pair loop.
			If APIType = clsSBSchema.APIType.APIDictionaryList Then
				Dim intoCollection As Object = iSchema.Create ' APIDictionaryList
				Dim intoCollectionClone As Object = Nothing
				If PerformClone Then
					intoCollectionClone = iSchema.Create ' APIDictionaryList
				End If
				RecurseAPIDictionaryList(Schema, iSchema, Path, FromStream, outLastCharRead, intoCollection, intoCollectionClone, PerformClone)
				iSchema.SetValue(intoObject, intoCollection)
				If PerformClone Then
					iSchema.SetValue(outClone, intoCollectionClone)
				End If
				Exit Sub
			ElseIf APIType = clsSBSchema.APIType.APIIDList Then
				Dim intoCollection As Object = iSchema.Create ' APIIDList
				Dim intoCollectionClone As Object = Nothing
				If PerformClone Then
					intoCollectionClone = iSchema.Create ' APIIDList
				End If
				RecurseAPIIDList(Schema, iSchema, Path, FromStream, outLastCharRead, intoCollection, intoCollectionClone, PerformClone)
				iSchema.SetValue(intoObject, intoCollection)
				If PerformClone Then
					iSchema.SetValue(outClone, intoCollectionClone)
				End If
				Exit Sub
			End If
		End If
		
		'else treat it as a standard JSON Object, perhaps with APIDictionary or APIIDList members
		Dim Name As String
		Dim MemberSchema As clsSBSchema.SchemaItem
		Dim MemberFieldName As String
		Dim nextChar As Char
		Do
			' Get the Name of the JSON Pair
			Name = GetJSONPairName(FromStream, outLastCharRead, False)
			If Name Is Nothing Then
				'This is the end of the object and that's perfectly fine
				GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
				Exit Sub
			End If
			
			' Member paths join names with a backslash, for example Root\Items\Name, matching the
			' keys in the schema.
			MemberFieldName = Path & "\" & Name
			
			' Find its schema
			MemberSchema = Schema.GetSchema(MemberFieldName)
			If MemberSchema Is Nothing Then
				' For array fields the schema keys members under the element type name, so the
				' lookup is retried as Path\ElementType\Name.
				If SchemaItem IsNot Nothing AndAlso SchemaItem.FieldInfo IsNot Nothing AndAlso SchemaItem.FieldInfo.FieldType.IsArray Then
					'special cases
					MemberFieldName = Path & "\" & SchemaItem.Array.ItemType.Name & "\" & Name
					MemberSchema = Schema.GetSchema(MemberFieldName)
				End If
				
				If MemberSchema Is Nothing Then
					' Read the Value, throw away the result
					RecurseJSONValue(Schema, Nothing, MemberFieldName, FromStream, outLastCharRead, Nothing, Nothing, PerformClone)
					GoTo ContinueRecursing
				End If
			End If
			
			' Object-typed members are filled in place. An existing instance is reused; otherwise
			' a new one is created and assigned before recursing, and the clone gets its own
			' separate instance.
			If MemberSchema.FieldTypeCode = TypeCode.Object Then
				Dim intoMember As Object = MemberSchema.GetValue(intoObject)
				Dim cloneMember As Object = Nothing
				If intoMember Is Nothing Then
					intoMember = MemberSchema.Create
					MemberSchema.SetValue(intoObject, intoMember)
					If PerformClone Then
						cloneMember = MemberSchema.Create
						MemberSchema.SetValue(outClone, cloneMember)
					End If
				Else
					If PerformClone Then
						' If the member already existed in intoObject, its counterpart is fetched
						' from outClone instead of being created.
						cloneMember = MemberSchema.GetValue(outClone)
					End If
				End If
				RecurseJSONValue(Schema, MemberSchema, MemberFieldName, FromStream, outLastCharRead, intoMember, cloneMember, PerformClone)
                   
                   'If the memberschema is a valuetype then we need to put modified values back
                   If MemberSchema.FieldInfo.FieldType.IsValueType Then
                       MemberSchema.FieldInfo.SetValue(intoObject, intoMember)
                       If PerformClone Then MemberSchema.SetValue(outClone, cloneMember)
                   End If
			Else
				' Non-object members are read straight into their field on intoObject and outClone
				' through MemberSchema.
				RecurseJSONValue(Schema, MemberSchema, MemberFieldName, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
			End If
ContinueRecursing:
			' After a value, the next non-whitespace character must be ',' to continue or '}' to
			' finish.
			nextChar = GetNextNonWhitespaceChar(FromStream, outLastCharRead)
		Loop While nextChar = ","c
		If Not nextChar = "}"c Then Throw New Exception("Invalid JSON: Expected ',' or '}' but found '" & outLastCharRead & "' instead")
		' Leaves outLastCharRead on the first non-whitespace character after '}', which callers
		' then use as their own separator.
		GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
	End Sub
	
	''' <summary>
	''' Does not consume the returned character; it stays in outLastCharRead. Null characters
	''' count as whitespace. At end of stream it returns ControlChars.NullChar and outLastCharRead is Nothing.
	''' </summary>
	Private Shared Function GetNextNonWhitespaceChar(ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?) As Char
		While outLastCharRead.HasValue
			Select Case outLastCharRead.Value
				Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF, ControlChars.NullChar
					outLastCharRead = ReadUnicode(FromStream)
				Case Else
					Return outLastCharRead.Value
			End Select
		End While
		Return ControlChars.NullChar
	End Function
	''' <summary>
	''' Consumes the current character, then stops on the next non-whitespace character without
	''' consuming it.
	''' </summary>
	Private Shared Sub GetNextNonWhitespaceCharAfterThis(ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?)
		outLastCharRead = ReadUnicode(FromStream)
		GetNextNonWhitespaceChar(FromStream, outLastCharRead)
	End Sub
	''' <summary>
	''' outLastCharRead must have a value. The method skips whitespace and null characters until it
	''' reaches Match, and throws on anything else. With AndAdvancePastIt the match is consumed and
	''' outLastCharRead lands on the next non-whitespace character; without it, outLastCharRead
	''' stays on the match.
	''' </summary>
	Private Shared Sub MatchThisOrNextNonWhitespaceChar(ByVal Match As Char, ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByVal AndAdvancePastIt As Boolean)
		While True
			Select Case outLastCharRead.Value
				Case Match
					If AndAdvancePastIt Then GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
					Exit While
				Case " "c, CHAR_TAB, CHAR_CR, CHAR_LF, ControlChars.NullChar
					outLastCharRead = ReadUnicode(FromStream)
				Case Else
					Throw New Exception("Invalid JSON: Expected '" & Match & "' but found '" & outLastCharRead & "' instead")
			End Select
		End While
	End Sub
	''' <summary>
	''' Works like MatchThisOrNextNonWhitespaceChar, but discards the current character first.
	''' </summary>
	Private Shared Sub MatchNextNonWhitespaceCharAfterThis(ByVal Match As Char, ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByVal AndAdvancePastIt As Boolean)
		outLastCharRead = ReadUnicode(FromStream)
		MatchThisOrNextNonWhitespaceChar(Match, FromStream, outLastCharRead, AndAdvancePastIt)
	End Sub
	
	
	''' <summary>
	''' Reads a dictionary written as an array of small objects, [{&lt;key
	''' name&gt;:&lt;key&gt;,&lt;value name&gt;:&lt;value&gt;},...], and stores each value in
	''' intoObject under its key through the default indexer. The value pair may be missing. The
	''' caller must leave outLastCharRead on or before the '['.
	''' </summary>
	Private Shared Sub RecurseAPIDictionaryList(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)
		Dim Name As String
		MatchThisOrNextNonWhitespaceChar("["c, FromStream, outLastCharRead, True)
		' An empty list: step past ']' and return.
		If outLastCharRead = "]"c Then
			GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
			Exit Sub
		End If
		' The '{' is left unconsumed, because GetJSONPairName reads the next character itself.
		MatchThisOrNextNonWhitespaceChar("{"c, FromStream, outLastCharRead, False)
		Dim APIDictionaryList As clsSBSchema.APIDictionaryList = SchemaItem.APIDictionaryList
		' The value schema path is Path\ValueTypeName, looked up once and used for every entry.
		Dim ValueTypeName As String = Path & "\" & APIDictionaryList.ValueType.Name
		Dim ValueTypeSchema As clsSBSchema.SchemaItem = Schema.GetSchema(ValueTypeName)
		Dim at As Object
		Dim atc As Object
		Do
			' Only the first pair's value, the key, is used; its name is ignored.
			Name = GetJSONPairName(FromStream, outLastCharRead, False)
			If Name Is Nothing Then
				' A '}' where the key name should be means an empty element object, and the list
				' must then close with ']'.
				MatchNextNonWhitespaceCharAfterThis("]"c, FromStream, outLastCharRead, True)
				Exit Sub
			End If
			atc = Nothing
			' Object keys are built through the schema at Path\KeyName. Other keys are read as
			' plain values, and the same key value is reused for the clone.
			If APIDictionaryList.KeyTypeCode = TypeCode.Object Then
				at = APIDictionaryList.CreateKey
				If PerformClone Then atc = APIDictionaryList.CreateKey
				RecurseJSONValue(Schema, Schema.GetSchema(Path & "\" & APIDictionaryList.KeyName), Path & "\" & APIDictionaryList.KeyName, FromStream, outLastCharRead, at, atc, PerformClone)
			Else
				at = RecurseJSONValue(FromStream, outLastCharRead, False, False)
				If PerformClone Then atc = at
			End If
			
			' A '}' right after the key means the element has no value pair, so a new value from
			' CreateValue is stored under that key.
			If outLastCharRead = "}"c Then
				'we have a key with no value
				Dim vd As Object = APIDictionaryList.CreateValue
				Dim vdc As Object = Nothing
				If PerformClone Then
					vdc = APIDictionaryList.CreateValue
				End If
				intoObject(at) = vd
				If PerformClone Then
					outClone(atc) = vdc
				End If
				GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
			Else
				'Allow one value per name
				If APIDictionaryList.ValueTypeIsCollection Then
					' The collection's pair name is read and ignored.
					' RecurseAPIDictionaryListCollection then adds items to the collection for key
					' at.
					GetJSONPairName(FromStream, outLastCharRead, True) 'the name of the collection
					'This is a collection - so we have to add to the existing value collection
					RecurseAPIDictionaryListCollection(Schema, ValueTypeSchema, at, atc, ValueTypeName, APIDictionaryList.ValueItemType, APIDictionaryList.ValueItemTypeCode, APIDictionaryList.ValueItemConstructor, FromStream, outLastCharRead, intoObject, outClone, PerformClone)
					GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead) 'move past the collection (}] char)
				Else
					'Should be a single object or value
					Dim vd As Object = Nothing
					Dim vdc As Object = Nothing
					If APIDictionaryList.ValueTypeCode = TypeCode.Object Then
						vd = APIDictionaryList.CreateValue
						If PerformClone Then vdc = APIDictionaryList.CreateValue
						' The value schema was already found above, so PathAlreadyLookedUp is
						' True.
						RecurseJSONObject(Schema, ValueTypeSchema, ValueTypeName, True, FromStream, outLastCharRead, vd, vdc, PerformClone)
						intoObject(at) = vd
						If PerformClone Then
							outClone(atc) = vdc
						End If
						GetNextNonWhitespaceChar(FromStream, outLastCharRead) 'move past the object (or to the add char)
					Else
						' Non-object values are found by the value pair's own name, so the path is
						' Path\ValueName rather than the value type's name.
						Dim ValueName As String = GetJSONPairName(FromStream, outLastCharRead, True)
						ValueTypeSchema = Schema.GetSchema(Path & "\" & ValueName)
						RecurseJSONValue(Schema, ValueTypeSchema, Path & "\" & ValueName, FromStream, outLastCharRead, vd, vdc, PerformClone)
						intoObject(at) = vd
						If PerformClone Then
							outClone(atc) = vdc
						End If
						GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead) 'move past the value
					End If
				End If
			End If
			
			' Between elements, ',' must be followed by the next '{', ']' ends the list, and '}'
			' closes the last element and must be followed by ']'.
			Select Case GetNextNonWhitespaceChar(FromStream, outLastCharRead)
				Case ","c
					MatchNextNonWhitespaceCharAfterThis("{"c, FromStream, outLastCharRead, False)
				Case "]"c
					GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
					Exit Sub
				Case "}"c
					MatchNextNonWhitespaceCharAfterThis("]"c, FromStream, outLastCharRead, True)
					Exit Sub
				Case Else
					Throw New Exception("Invalid JSON: Expected ',' or '}' but found '" & outLastCharRead & "' instead")
			End Select
		Loop
	End Sub
	''' <summary>
	''' Reads a list object that has a Values array and an mlNextAPI_ID number. The two pairs may
	''' come in either order, and each may appear at most once.
	''' </summary>
	Private Shared Sub RecurseAPIIDList(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByRef intoObject As Object, ByRef outClone As Object, ByVal PerformClone As Boolean)
		' {"Values":[{<object>},...],"mlNextAPI_ID":2}
		Dim FoundValuesName As Boolean = False, FoundNextAPI_IDName As Boolean = False
		Dim ItemTypeName As String = Path & "\" & SchemaItem.APIIDList.ItemType.Name
		Dim ItemTypeSchema As clsSBSchema.SchemaItem = Schema.GetSchema(ItemTypeName)
		Dim Name As String
		Dim APIIDList As clsSBSchema.APIIDList
		Dim at As Object, atc As Object
		Do
			' Names are required here, so an empty {} throws.
			Name = GetJSONPairName(FromStream, outLastCharRead, True)
			Select Case Name
				Case "Values"
					If FoundValuesName Then Throw New Exception("Invalid JSON: Expected 'Values' to appear just once")
					FoundValuesName = True
					' Values must hold at least one object, because the next non-whitespace
					' character after '[' must be '{'.
					MatchNextNonWhitespaceCharAfterThis("["c, FromStream, outLastCharRead, True) 'get to the next Object
					MatchThisOrNextNonWhitespaceChar("{"c, FromStream, outLastCharRead, False)
					APIIDList = SchemaItem.APIIDList
					Do
						at = APIIDList.CreateItem
						atc = Nothing
						If PerformClone Then atc = APIIDList.CreateItem
						' The item schema was looked up once, as Path\ItemTypeName, before the
						' loop.
						RecurseJSONObject(Schema, ItemTypeSchema, ItemTypeName, True, FromStream, outLastCharRead, at, atc, PerformClone)
						' intoObject.Add is late-bound, and items are appended in JSON order.
						intoObject.Add(at)
						If PerformClone Then outClone.Add(atc)
						' RecurseJSONObject has left outLastCharRead on the character after the
						' item's closing '}'.
						Select Case outLastCharRead.Value
							Case ","c
								GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
							Case "]"c
								GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead) 'go past the closing ]
								Exit Do
							Case Else
								Throw New Exception("Invalid JSON: Expected ',' or ']' but found '" & outLastCharRead & "' instead")
						End Select
					Loop
					APIIDList = Nothing
				Case "mlNextAPI_ID"
					If FoundNextAPI_IDName Then Throw New Exception("Invalid JSON: Expected 'mlNextAPI_ID' to appear just once")
					FoundNextAPI_IDName = True
					Dim NextAPI_ID As Int64 = RecurseJSONValue(FromStream, outLastCharRead, False, False)
					' The same next ID is set on both intoObject and the clone.
					SchemaItem.APIIDList.SetNextAPIID(intoObject, NextAPI_ID)
					If PerformClone Then SchemaItem.APIIDList.SetNextAPIID(outClone, NextAPI_ID)
				Case Else
					Throw New Exception("Invalid JSON: Expected 'Values' or 'mlNextAPI_ID' but found '" & Name & "' instead")
			End Select
			' Once both pairs have been seen, the loop ends without checking for '}'. Otherwise it
			' continues only while the separator is not '}'.
			If FoundValuesName AndAlso FoundNextAPI_IDName Then
				'this has found both in any order
				Exit Do
			End If
		Loop Until outLastCharRead = "}"c
		' Steps past the closing '}' to the next non-whitespace character.
		GetNextNonWhitespaceCharAfterThis(FromStream, outLastCharRead)
	End Sub
	''' <summary>
	''' Reads a pair name, quoted or bare, and stops with outLastCharRead on the ':'. The opening
	''' '{' or ',' must already be consumed, because the first step reads a fresh character. Returns
	''' Nothing if '}' comes first and NameRequired is False.
	''' </summary>
	Private Shared Function GetJSONPairName(ByVal FromStream As IO.Stream, ByRef outLastCharRead As Char?, ByVal NameRequired As Boolean) As String
		Dim IsEscaped As Boolean = False
		Dim sBuilder As StringBuilder = Nothing
		outLastCharRead = ReadUnicode(FromStream)
		Dim QuoteFound As Boolean = False
		While outLastCharRead.HasValue
			If sBuilder Is Nothing Then
				' Leading whitespace is skipped, and the first significant character decides
				' whether the name is quoted, escaped or bare.
				Select Case GetNextNonWhitespaceChar(FromStream, outLastCharRead)
					Case """"c 'start of string
						QuoteFound = True
						sBuilder = New StringBuilder
					Case "}"c
						If NameRequired Then Throw New Exception("Invalid JSON: Expected name for JSON pair but found '" & outLastCharRead & "' instead")
						Return Nothing
					Case ":"c, "["c, "]"c, "{"c 'all these are part of the invalid JSON syntax
						Throw New Exception("Invalid JSON: Expected name for JSON pair but found '" & outLastCharRead & "' instead")
					Case "\"c
						sBuilder = New StringBuilder
						IsEscaped = True
					' A bare name keeps every character, including spaces, up to the ':'.
					Case Else
						sBuilder = New StringBuilder
						sBuilder.Append(outLastCharRead)
				End Select
			Else
				If IsEscaped Then
					If outLastCharRead.Value = "u"c Then
						Dim HexText As String = ""
						For i As Integer = 1 To 4
							outLastCharRead = ReadUnicode(FromStream)
							If Not outLastCharRead.HasValue Then Throw New Exception("Invalid JSON: Unexpected end of data")
							HexText &= outLastCharRead.Value
						Next
						sBuilder.Append(ChrW(Convert.ToInt32(HexText, 16)))
					Else
						' All other escapes are converted by ProcessEscapedStringValue.
						sBuilder.Append(ProcessEscapedStringValue(outLastCharRead.Value))
					End If
					IsEscaped = False
				Else
					Select Case outLastCharRead.Value
						Case """"c
							' A quote inside a bare name throws. In a quoted name it ends the
							' name, and the following ':' is required but left unconsumed.
							If Not QuoteFound Then Throw New Exception("Invalid JSON: Expected name for JSON pair but found '" & outLastCharRead & "' instead")
							MatchNextNonWhitespaceCharAfterThis(":"c, FromStream, outLastCharRead, False)
							Return sBuilder.ToString
						Case ":"c
							'we have the name at the moment
							If Not QuoteFound Then Return sBuilder.ToString
							sBuilder.Append(outLastCharRead)
						Case "\"c
							IsEscaped = True
						Case Else
							sBuilder.Append(outLastCharRead)
					End Select
				End If
			End If
			
			outLastCharRead = ReadUnicode(FromStream)
		End While
		' Reached when the stream ends before or inside a name.
		Throw New Exception("Invalid JSON: Expected name of object")
	End Function
End Class
