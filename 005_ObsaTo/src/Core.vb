' Makes deep copies of API objects by walking a per-type schema, and builds signed authentication
' headers for requests. The public APIClone overloads fetch the schema for T from a shared cache,
' building it under a lock the first time. They then start the private recursive APIClone at the
' root path. That routine sorts each node into collections, ID lists, dictionary lists, arrays,
' nested objects or plain values, and the Clone* helpers call back into it for object-typed items.
' When an extra clone is asked for, every step builds a second copy alongside the first. The
' signing functions join sorted headers, sorted query parameters and the escaped URI with line
' feeds, and sign the result with the password.
Imports System.Net

Partial Public Class Core

	Private mbFlareDebugging As Boolean
	Private Const FLARE_SANDBOX_URL As String = "https://sandbox-connect.flarehr.com/api/v0.1"
	Private Const FLARE_LIVE_URL As String = "https://connect.flarehr.com/api/v0.1"
	Private Const ENDPOINT As String = "HRCustomPlaceholder"
	''' <summary>
	''' 1048576 is 1024 × 1024 bytes, one MiB.
	''' </summary>
	Private Const CHUNK_SIZE_BYTES As Integer = 1048576
	Private Const START_ISODATE As String = "ISODATE("""
	Private Const START_OBJECTID As String = "OBJECTID("""
	Private Const START_NUMBERLONG As String = "NUMBERLONG("
	Private Const START_TIMESTAMP As String = "TIMESTAMP("
	Private msPassword As System.Security.SecureString
	Public Const AUDIT_DESCRIPTION As String = "AuditDesc"
	Private Const EXPIRED_TOKEN_TEXT As String = "Forbidden" & vbCrLf & "Token is invalid or expired"
	''' <summary>
	''' 262144 is 256 × 1024 bytes, a quarter of CHUNK_SIZE_BYTES.
	''' </summary>
	Private Const BUFFER_BYTES As Integer = 262144
	Private mfrmDebug As frmDebug

	''' <summary>
	''' Cache of built schemas keyed by assembly-qualified type name, shared by every instance and
	''' thread; access goes through SyncLock Schemas.
	''' </summary>
	Private Shared Schemas As New Dictionary(Of String, clsSBSchema)

	Private Shared CHAR_TAB As Char = Convert.ToChar(vbTab)
	Private Shared CHAR_CR As Char = Convert.ToChar(vbCr)
	Private Shared CHAR_LF As Char = Convert.ToChar(vbLf)
	Private Shared CHAR_BACK As Char = Convert.ToChar(vbBack)
	Private Shared CHAR_FORMFEED As Char = Convert.ToChar(vbFormFeed)

	Public Shared ROUTING_SERVER_TEST As String = "test-apiroute.bridato.com.au"

#Region " API Web Request Core Methods "

	Public Shared FASTER As Boolean = False

	<Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
	Public Shared Function APIClone(Of T As New)(ByVal ToClone As T) As T
		' Single-copy form: no extra clone is built, so the ByRef slot is just Nothing.
		Return APIClone(ToClone, Nothing, False)
	End Function

	<Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
	Public Shared Function APIClone(Of T As New)(ByVal ToClone As T, ByRef outExtraClone As T) As T
		' Whatever the caller passed in outExtraClone is replaced by a fresh T before copying
		' starts.
		outExtraClone = New T
		Return APIClone(ToClone, outExtraClone, True)
	End Function

	Private Shared Function APIClone(Of T As New)(ByVal ToClone As T, ByRef outExtraClone As T, ByVal PerformExtraClone As Boolean) As T

		Dim Schema As clsSBSchema = Nothing

		' The lookup and the Add sit in one lock, so two threads cannot both build and add the
		' same key; Dictionary.Add would throw on the duplicate.
		SyncLock Schemas

			' Keying by AssemblyQualifiedName keeps same-named types from different namespaces or
			' assemblies apart, while paths inside the schema start from the short Name.
			If Not Schemas.TryGetValue(GetType(T).AssemblyQualifiedName, Schema) Then
				Schema = New clsSBSchema
				Schema.AddRoot(Of T)()
				' The schema is filled before it is added to the cache, so other threads only ever
				' see a finished one.
				GetNodeSBSchema(GetType(T).Name, Schema, GetType(T))
				Schemas.Add(GetType(T).AssemblyQualifiedName, Schema)
			End If

		End SyncLock

		'Do the clone
		Dim outClone As New T
		' The root path is the short type name, the same name used when building the schema. For
		' collection and list roots the recursive call replaces outClone through ByRef; for plain
		' objects it writes fields into the New T.
		APIClone(Schema, Nothing, GetType(T).Name, False, ToClone, outClone, outExtraClone, PerformExtraClone)

		Return outClone

	End Function

	''' <summary>
	''' Path is a backslash-joined chain of member or type names under the root, such as
	''' "Root\Field\ItemType". PathAlreadyLookedUp lets callers pass a node they already fetched, so
	''' the lookup is skipped.
	''' </summary>
	Private Shared Sub APIClone(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal PathAlreadyLookedUp As Boolean, ByVal objToClone As Object, ByRef intoObject As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean)
		'outExtraClone will be an PerformExtraClone clone of ToClone
		'i.e. the same information cloned twice so can be compared with intoObject later
		'to discover developer errors

		'Just going down one tree. First set for one particular tree branch.
		'Which of course is actually a node
		Dim Node As clsSBSchema.SchemaItem
		If PathAlreadyLookedUp Then
			Node = SchemaItem
		Else
			Node = Schema.GetSchema(Path)
		End If
		' An unregistered path copies nothing, and intoObject keeps whatever it already held.
		If Node Is Nothing Then Exit Sub

		If Node.IsCollection Then

			' A Nothing source collection leaves intoObject untouched rather than making an empty
			' collection.
			If objToClone IsNot Nothing Then
				intoObject = Node.Collection.Create
				If PerformExtraClone Then
					outExtraClone = Node.Collection.Create
				End If
				CloneCollection(Schema, Node, Path, objToClone, intoObject, outExtraClone, PerformExtraClone)
			End If

		Else

			Select Case Node.APIType
				Case clsSBSchema.APIType.APIIDList
					If objToClone IsNot Nothing Then
						intoObject = CloneAPIIDList(Schema, Node, Path, objToClone, outExtraClone, PerformExtraClone)
					End If

				Case clsSBSchema.APIType.APIDictionaryList
					If objToClone IsNot Nothing Then
						intoObject = CloneAPIDictionaryList(Schema, Node, Path, objToClone, outExtraClone, PerformExtraClone)
					End If

				Case Else

					' Object nodes are copied field by field; each field's schema is found by
					' appending its name to the current path.
					If Node.RootTypeCode = TypeCode.Object OrElse Node.FieldTypeCode = TypeCode.Object Then

						For var = 0 To Node.Fields.Count - 1

							Dim SchemaField As clsSBSchema.SchemaItem = Schema.GetSchema(Path & "\" & Node.Fields(var))

							Dim fieldValueToClone As Object = Nothing
							Dim fieldValueToExtraClone As Object = Nothing

							If SchemaField.FieldTypeCode = TypeCode.Object Then

								If SchemaField.FieldInfo.FieldType.IsArray Then

									' CloneArray gets the parent objects, not the field values,
									' and writes into the array that intoObject's field already
									' holds, or into a new array when that one is missing or
									' shorter than the source array. A Nothing source array is
									' skipped.
									CloneArray(Schema, SchemaField, Path & "\" & Node.Fields(var), objToClone, intoObject, outExtraClone, PerformExtraClone)

								ElseIf SchemaField.FieldInfo.FieldType.IsValueType Then

									' A value-type field comes back boxed, so the target gets its
									' own copy of the struct; the same copy goes to the extra
									' clone.
									Dim valueToClone As Object = SchemaField.GetValue(objToClone)
									SchemaField.SetValue(intoObject, valueToClone)
									If PerformExtraClone Then
										SchemaField.SetValue(outExtraClone, valueToClone)
									End If

								Else

									' A Nothing reference field is skipped, so the target keeps
									' whatever value its constructor gave that field.
									If SchemaField.GetValue(objToClone) IsNot Nothing Then

										fieldValueToClone = SchemaField.Create
										If PerformExtraClone Then
											fieldValueToExtraClone = SchemaField.Create
										End If
										' The field node is already known, so PathAlreadyLookedUp
										' is True and no second lookup happens.
										APIClone(Schema, SchemaField, Path & "\" & Node.Fields(var), True, SchemaField.GetValue(objToClone), fieldValueToClone, fieldValueToExtraClone, PerformExtraClone)
										SchemaField.SetValue(intoObject, fieldValueToClone)
										If PerformExtraClone Then
											SchemaField.SetValue(outExtraClone, fieldValueToExtraClone)
										End If

									End If

								End If

							Else

								' Non-object type codes (numbers, String, Date and the like) are
								' assigned directly; strings are shared, which is harmless because
								' they are immutable.
								fieldValueToClone = SchemaField.GetValue(objToClone)
								If PerformExtraClone Then
									fieldValueToExtraClone = fieldValueToClone
								End If

								SchemaField.SetValue(intoObject, fieldValueToClone)
								If PerformExtraClone Then
									SchemaField.SetValue(outExtraClone, fieldValueToExtraClone)
								End If

							End If

						Next

					Else

						' A node whose type code is not Object is handed over as the same value or
						' reference, not copied.
						intoObject = objToClone
						If PerformExtraClone Then
							outExtraClone = objToClone
						End If

					End If

			End Select

		End If

	End Sub

	''' <summary>
	''' Reuses the target array when it is long enough. Example: source length 3 into a target of
	''' length 5 reuses it and leaves indices 3 and 4 as they were; into a target of length 2 a new
	''' array of length 3 is made.
	''' </summary>
	Private Shared Sub CloneArray(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal objToClone As Object, ByRef intoObject As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean)

		Dim ValueToClone As Object = SchemaItem.GetValue(objToClone)
		If ValueToClone Is Nothing Then Exit Sub
		Dim ValueIntoObject As Object = SchemaItem.GetValue(intoObject)
		If ValueIntoObject Is Nothing OrElse ValueIntoObject.Length < ValueToClone.Length Then
			ValueIntoObject = Array.CreateInstance(SchemaItem.Array.ItemType, ValueToClone.Length)
			SchemaItem.SetValue(intoObject, ValueIntoObject)
		End If

		Dim ValueIntoObjectExtra As Object = Nothing
		If PerformExtraClone Then
			ValueIntoObjectExtra = SchemaItem.GetValue(outExtraClone)
			If ValueIntoObjectExtra Is Nothing OrElse ValueIntoObjectExtra.Length < ValueToClone.Length Then
				ValueIntoObjectExtra = Array.CreateInstance(SchemaItem.Array.ItemType, ValueToClone.Length)
				SchemaItem.SetValue(outExtraClone, ValueIntoObjectExtra)
			End If
		End If

		With SchemaItem.Array

			' Array items are found in the schema under the item type name, not under an index.
			Dim SBPath As String = Path & "\" & .ItemType.Name

			'Is this path registered as a schema?
			Dim ValueItemNode As clsSBSchema.SchemaItem = Nothing
			' Only object items need a node; primitive items are copied directly below.
			If .ItemTypeCode = TypeCode.Object Then
				ValueItemNode = Schema.GetSchema(SBPath)
			End If

			For var = 0 To ValueToClone.Length - 1

				Dim ItemValueToClone As Object
				Dim ItemValueToExtraClone As Object = Nothing

				If .ItemTypeCode = TypeCode.Object Then

					ItemValueToClone = SchemaItem.Array.CreateItem
					If PerformExtraClone Then
						ItemValueToExtraClone = SchemaItem.Array.CreateItem
					End If
					' Each object item gets a new instance, so the copy shares no item objects
					' with the source.
					APIClone(Schema, ValueItemNode, SBPath, True, ValueToClone(var), ItemValueToClone, ItemValueToExtraClone, PerformExtraClone)

				Else

					ItemValueToClone = ValueToClone(var)
					ItemValueToExtraClone = ItemValueToClone

				End If

				ValueIntoObject(var) = ItemValueToClone

				If PerformExtraClone Then
					ValueIntoObjectExtra(var) = ItemValueToExtraClone
				End If

			Next

		End With

	End Sub

	''' <summary>
	''' objToClone is used late-bound through Count, Keys(index) and its indexer, so the source type
	''' must offer all three.
	''' </summary>
	Private Shared Function CloneAPIDictionaryList(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal objToClone As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean) As Object

		Dim outClone As Object = SchemaItem.Create
		If PerformExtraClone Then
			outExtraClone = SchemaItem.Create
		End If

		With SchemaItem.APIDictionaryList

			' Values are looked up under the value type name, while object keys use the path built
			' from KeyName.
			Dim SBPath As String = Path & "\" & .ValueType.Name

			'Is this path registered as a schema?
			Dim ValueTypeNode As clsSBSchema.SchemaItem = Schema.GetSchema(SBPath)

			For var = 0 To objToClone.Count - 1

				Dim KeyToClone As Object
				Dim KeyToExtraClone As Object = Nothing
				If .KeyTypeCode = TypeCode.Object Then
					KeyToClone = .CreateKey
					If PerformExtraClone Then
						KeyToExtraClone = .CreateKey
					End If
					APIClone(Schema, Schema.GetSchema(Path & "\" & .KeyName), (Path & "\" & .KeyName), True, objToClone.Keys(var), KeyToClone, KeyToExtraClone, PerformExtraClone)

				Else
					KeyToClone = objToClone.Keys(var)
					If PerformExtraClone Then
						KeyToExtraClone = KeyToClone
					End If

				End If

				Dim ValueToClone As Object = Nothing
				Dim ValueToExtraClone As Object = Nothing

				' Collection-valued entries get their own helper, which builds a new collection
				' per key.
				If .ValueTypeIsCollection Then

					CloneAPIDictionaryListCollection(Schema, ValueTypeNode, KeyToClone, SBPath, .ValueItemType, .ValueItemTypeCode, .ValueItemConstructor, objToClone(objToClone.Keys(var)), ValueToClone, ValueToExtraClone, PerformExtraClone)

				ElseIf .ValueTypeCode = TypeCode.Object Then

					ValueToClone = .CreateValue
					If PerformExtraClone Then
						ValueToExtraClone = .CreateValue
					End If
					' The value node was fetched once before the loop and is reused for every
					' entry.
					APIClone(Schema, ValueTypeNode, SBPath, True, objToClone(objToClone.Keys(var)), ValueToClone, ValueToExtraClone, PerformExtraClone)

				Else

					ValueToClone = objToClone(objToClone.Keys(var))
					If PerformExtraClone Then
						ValueToExtraClone = ValueToClone
					End If

				End If

				' The copy is filled through its indexer with the cloned key and value.
				outClone(KeyToClone) = ValueToClone

				If PerformExtraClone Then
					outExtraClone(KeyToExtraClone) = ValueToExtraClone
				End If

			Next

		End With

		Return outClone

	End Function

	''' <summary>
	''' Copies an ID-keyed list, carrying over the next-ID counter and each item's ID.
	''' </summary>
	Private Shared Function CloneAPIIDList(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal objToClone As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean) As Object

		Dim outClone As Object = SchemaItem.Create
		If PerformExtraClone Then
			outExtraClone = SchemaItem.Create
		End If

		With SchemaItem.APIIDList

			Dim SBPath As String = Path & "\" & .ItemType.Name

			'Is this path registered as a schema?
			Dim Node As clsSBSchema.SchemaItem = Schema.GetSchema(SBPath)

			' The next-ID counter is set on the copy before any items, so later additions to the
			' copy go on numbering where the source would. Example: a source counter of 42 gives a
			' copy counter of 42.
			Dim LastValue As Long = .GetNextAPIID(objToClone)

			.SetNextAPIID(outClone, LastValue)
			If PerformExtraClone Then
				.SetNextAPIID(outExtraClone, LastValue)
			End If

			For var = 0 To objToClone.Count - 1

				Dim ItemValueToClone As Object
				Dim ItemValueToExtraClone As Object = Nothing

				If .ItemTypeCode = TypeCode.Object Then

					ItemValueToClone = .CreateItem
					' Each item's ID is set explicitly on the new item, so items keep their
					' identifiers in the copy and in the extra clone.
					Dim APIID As Long = .GetAPIID(objToClone(var))
					.SetAPIID(ItemValueToClone, APIID)
					If PerformExtraClone Then
						ItemValueToExtraClone = .CreateItem
						.SetAPIID(ItemValueToExtraClone, APIID)
					End If

					APIClone(Schema, Node, SBPath, True, objToClone(var), ItemValueToClone, ItemValueToExtraClone, PerformExtraClone)

				Else

					ItemValueToClone = objToClone(var)
					If PerformExtraClone Then
						ItemValueToExtraClone = ItemValueToClone
					End If

				End If

				' Items are added in source index order, so list order is kept.
				outClone.Add(ItemValueToClone)

				If PerformExtraClone Then
					outExtraClone.Add(ItemValueToExtraClone)
				End If

			Next

		End With

		Return outClone

	End Function

	Private Overloads Shared Sub CloneAPIDictionaryListCollection(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, _
																	ByVal Key As Object, ByVal Path As String, ByVal ValueItemType As Type, ByVal ValueItemTypeCode As TypeCode, ByVal ValueItemConstructor As System.Reflection.ConstructorInfo, _
																	ByVal objToClone As Object, ByRef intoObject As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean)

		' Items of a dictionary value collection always sit under the fixed "Items" segment,
		' whatever their type name.
		Dim SBPath As String = Path & "\Items"
		Dim Node As clsSBSchema.SchemaItem = Schema.GetSchema(SBPath)

		intoObject = SchemaItem.Create
		If PerformExtraClone Then
			outExtraClone = SchemaItem.Create
		End If

		For var = 0 To objToClone.Count - 1

			Dim ItemValueToClone As Object
			Dim ItemValueToExtraClone As Object = Nothing

			If ValueItemTypeCode = TypeCode.Object Then

				' Item instances come from the constructor passed in, not from SchemaItem.
				ItemValueToClone = modExtensions.Create(ValueItemTypeCode, ValueItemConstructor)
				If PerformExtraClone Then
					ItemValueToExtraClone = modExtensions.Create(ValueItemTypeCode, ValueItemConstructor)
				End If
				APIClone(Schema, Node, SBPath, True, objToClone(var), ItemValueToClone, ItemValueToExtraClone, PerformExtraClone)

			Else

				ItemValueToClone = objToClone(var)
				ItemValueToExtraClone = ItemValueToClone

			End If

			intoObject.Add(ItemValueToClone)

			If PerformExtraClone Then
				outExtraClone.Add(ItemValueToExtraClone)
			End If

		Next

	End Sub

	''' <summary>
	''' Precondition: intoObject (and outExtraClone when asked for) already holds an empty
	''' collection made by the caller; this routine only adds to it.
	''' </summary>
	Private Shared Sub CloneCollection(ByVal Schema As clsSBSchema, ByVal SchemaItem As clsSBSchema.SchemaItem, ByVal Path As String, ByVal objToClone As Object, ByRef intoObject As Object, ByRef outExtraClone As Object, ByVal PerformExtraClone As Boolean)

		' Collection items are found in the schema under ItemClassName.
		Dim SBPath As String = Path & "\" & SchemaItem.Collection.ItemClassName
		Dim Node As clsSBSchema.SchemaItem = Schema.GetSchema(SBPath)

		With SchemaItem.Collection

			For var = 0 To objToClone.Count - 1

				Dim ItemValueToClone As Object
				Dim ItemValueToExtraClone As Object = Nothing

				If .ItemTypeCode = TypeCode.Object Then

					ItemValueToClone = SchemaItem.Collection.CreateItem
					If PerformExtraClone Then
						ItemValueToExtraClone = SchemaItem.Collection.CreateItem
					End If
					APIClone(Schema, Node, SBPath, True, objToClone(var), ItemValueToClone, ItemValueToExtraClone, PerformExtraClone)

				Else

					' Primitive items are shared between the copy and the extra clone.
					ItemValueToClone = objToClone(var)
					ItemValueToExtraClone = ItemValueToClone

				End If

				intoObject.Add(ItemValueToClone)

				If PerformExtraClone Then
					outExtraClone.Add(ItemValueToExtraClone)
				End If

			Next

		End With

	End Sub
#End Region

#Region " Authentication "

	''' <summary>
	''' Canonical text: request type, sorted headers, sorted query parameters, then the escaped URI
	''' parameters, one line feed between sections. Example: headers "b:2","a:1" and query x=1 give
	''' the type name, then "a:1", LF, "b:2", then "x=1", then the URI text.
	''' </summary>
	Public Shared Function GetAuthHeader(ByVal RequestType As RequestType, _
										ByVal Username As String, ByVal Password As String, _
										ByVal Headers As List(Of String), _
										ByVal EscapedURIParameters As String, _
										ByVal QueryString As QueryString, _
										ByRef outSignedWith As String) As String

		Dim Headers2 As String = ""
		' Sorting happens in place, so the caller's list is reordered; it makes the same set of
		' headers sign the same way in any input order.
		Headers.Sort()
		For var = 0 To Headers.Count - 1
			' The If keeps a line feed off the front; with no headers the section is empty but its
			' separators stay, so later sections keep their places.
			Headers2 = Headers2 & If(Headers2 = "", "", vbLf) & Headers(var)
		Next

		Dim Params As String = ""
		' QueryString is sorted in place as well, then written as name=value lines.
		QueryString.Sort()
		For var = 0 To QueryString.Count - 1
			Params = Params & If(Params = "", "", vbLf) & QueryString(var).Name & "=" & QueryString(var).Value
		Next

		outSignedWith = RequestType.ToString & vbLf & _
												Headers2 & vbLf & _
												Params & vbLf & _
												EscapedURIParameters

		' outSignedWith hands back the exact text that was signed, keyed with Password.
		Return GetHMACSHASignature(outSignedWith, Password)

	End Function

	''' <summary>
	''' Same canonical form as GetAuthHeader but with three sections and no query-string line.
	''' </summary>
	Public Shared Function GetOldAuthHeader(ByVal RequestType As RequestType, _
										ByVal Username As String, ByVal Password As String, _
										ByVal Headers As List(Of String), _
										ByVal EscapedURIParameters As String, _
										ByRef outSignedWith As String) As String

		Dim Headers2 As String = ""
		' In-place sort again, so header order in the input does not change the signature.
		Headers.Sort()
		For var = 0 To Headers.Count - 1
			Headers2 = Headers2 & If(Headers2 = "", "", vbLf) & Headers(var)
		Next

		outSignedWith = RequestType.ToString & vbLf & _
												Headers2 & vbLf & _
												EscapedURIParameters

		Return GetHMACSHASignature(outSignedWith, Password)

	End Function

#End Region

End Class
