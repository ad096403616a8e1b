' Text, serialization and printing helpers on the shared Utils class. HTML is reduced to plain
' text using patterns looked up by number, file and path strings lose the characters the file
' system rejects, and message text is flattened and counted in 160-character SMS segments. Objects
' (through binary serialization) and strings (through UTF-8) are converted to and from Base64, and
' any failure hands back the input unchanged. The other methods check a date range, call a public
' static method by name through reflection, serialize to XML, and copy a custom grid into a
' C1FlexGrid so it can be printed.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization
Imports MemCompressor
Imports System.ServiceModel
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Text.RegularExpressions
Imports Renci.SshNet
Imports C1.Win.C1Command

Namespace WelroDex
Partial Public Class Utils
	''' <summary>
	''' Every pattern and replacement comes from the string tables by number. The steps run in
	''' order: two literal replacements, then a regex replacement and two regex removals on the raw
	''' text, then the paired table, three extra replacements and a final regex removal on the
	''' builder, so each stage sees the previous stage's output.
	''' </summary>
	Private Function ConvertHtmlToPlainText(ByVal HtmlText As String) As String
		Dim FindTexts As String()
		Dim ReplaceTexts As String()
		Dim PlainText As StringBuilder
		HtmlText = HtmlText.Replace(CStr(GetStringById(30658)), CStr(GetStringById(4832)))
		HtmlText = HtmlText.Replace(CStr(GetStringById(30666)), CStr(GetStringById(4832)))
		HtmlText = Regex.Replace(HtmlText, Global.StringTable.StringTable.GetMessageText(30674), CStr(GetStringById(25286)))
		HtmlText = Regex.Replace(HtmlText, Global.StringTable.StringTable.GetMessageText(30506), "", (RegexOptions.IgnoreCase Or RegexOptions.Singleline))
		HtmlText = Regex.Replace(HtmlText, CStr(GetStringById(30540)), "", (RegexOptions.IgnoreCase Or RegexOptions.Singleline))
		PlainText = New StringBuilder(HtmlText)
		' FindTexts and ReplaceTexts are paired by index. The loop runs over FindTexts.Length, so
		' an extra ReplaceTexts entry is ignored, and a shorter ReplaceTexts array throws
		' IndexOutOfRangeException.
		FindTexts = New String() {CStr(GetStringById(30410)), CStr(GetStringById(30282)), CStr(GetStringById(30426)), CStr(GetStringById(30302)), CStr(GetStringById(30320)), CStr(GetStringById(30442)), CStr(GetStringById(30456)), CStr(GetStringById(30472)), CStr(GetStringById(30488))}
		ReplaceTexts = New String() {CStr(GetStringById(4832)), CStr(GetStringById(30276)), Global.StringTable.StringTable.GetMessageText(7064), CStr(GetStringById(30296)), Global.StringTable.StringTable.GetMessageText(30314), CStr(GetStringById(30582)), CStr(GetStringById(30590)), CStr(GetStringById(30598)), CStr(GetStringById(30608))}
		For idx As Integer = 0 To FindTexts.Length - 1 Step +1
			PlainText.Replace(FindTexts(idx), ReplaceTexts(idx))
		Next
		' These run after the table loop, so their search strings match text already rewritten by
		' it.
		PlainText.Replace(Global.StringTable.StringTable.GetMessageText(12504), CStr(GetStringById(30686)))
		PlainText.Replace(CStr(GetStringById(30618)), CStr(GetStringById(30702)))
		PlainText.Replace(CStr(GetStringById(30630)), CStr(GetStringById(30718)))
		Return Regex.Replace(PlainText.ToString(), CStr(GetStringById(30640)), "")
	End Function

	Public Function RemoveInvalidFileNameChars(ByVal UserInput As String, Optional ReplaceChar As String = "") As String
		' With the default ReplaceChar the invalid characters are deleted rather than substituted,
		' and every occurrence of each one is handled in a single Replace call.
		Dim InvalidChars As Char() = Path.GetInvalidFileNameChars()
		For InvalidIdx As Integer = 0 To InvalidChars.Length - 1
			Dim InvalidChar = InvalidChars(InvalidIdx)
			UserInput = UserInput.Replace(InvalidChar, ReplaceChar)
		Next
		Return UserInput
	End Function

	Public Function RemoveInvalidPathNameChars(ByVal UserInput As String, Optional ReplaceChar As String = "") As String
		Dim InvalidChar As Char
		Dim InvalidChars As Char() = Path.GetInvalidPathChars()
		For InvalidIdx As Integer = 0 To InvalidChars.Length - 1
			InvalidChar = InvalidChars(InvalidIdx)
			UserInput = UserInput.Replace(InvalidChar, ReplaceChar)
		Next
		Return UserInput
	End Function

	''' <summary>
	''' Tabs, the looked-up sequence and CR-LF pairs each become a single space. Leading and
	''' trailing whitespace is then trimmed, so adjacent breaks leave runs of inner spaces that
	''' still count toward the SMS length.
	''' </summary>
	Public Function ReduceTxtForSMS(ByVal InitialText As String) As String
		Dim ReducedText As String = ""
		ReducedText = InitialText
		ReducedText = ReducedText.Replace(vbTab, " ")
		ReducedText = ReducedText.Replace(CStr(GetStringById(30332)), " ")
		While ReducedText.Contains(vbCrLf)
			ReducedText = ReducedText.Replace(vbCrLf, " ")
		End While
		ReducedText = ReducedText.TrimEnd(New Char() {ControlChars.Lf})
		Return ReducedText.Trim()
	End Function
	Public Function CalculateSMSCountForMessage(ByVal Messagebody As String) As Integer
		Dim ReducedText As String = ReduceTxtForSMS(Messagebody)
		' This is floating-point division, so the whole segments come from Truncate and a partial
		' segment adds one. For example, 161 characters gives 1.00625 → 1, plus 1 for the
		' remainder 1 = 2 messages; 320 gives exactly 2; empty text gives 0.
		Dim TextLen As Double = ReducedText.Length / 160
		Dim TextLenRes As Double = ReducedText.Length Mod 160
		Return (Math.Truncate(TextLen) + If(TextLenRes = 0, 0, 1))
	End Function
	Private Function ObjectToBytes(ByVal Obj As Object) As Byte()
		Dim ObjBytes As Byte()
		' A Nothing object yields Nothing instead of an empty array.
		If (Obj IsNot Nothing) Then
			Dim Formatter As New BinaryFormatter()
			Dim myMemoryStream As New MemoryStream()
			Formatter.Serialize(myMemoryStream, Obj)
			ObjBytes = myMemoryStream.ToArray()
		Else
			ObjBytes = Nothing
		End If
		Return ObjBytes
	End Function
	Private Function DeserializeFromBytes(ByVal ObjBytes As Byte()) As Object
		Dim Formatter As New BinaryFormatter()
		Dim myMemoryStream As New MemoryStream()
		myMemoryStream.Write(ObjBytes, 0, ObjBytes.Length)
		' Write leaves the position at the end of the stream, so without this rewind Deserialize
		' would start past the data and fail.
		myMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)
		Return Formatter.Deserialize(myMemoryStream)
	End Function
	''' <summary>
	''' Any exception, such as malformed Base64, undeserializable bytes or a Nothing item
	''' (ToBase64String rejects a null array), returns Item unchanged. An unrecognised Direction
	''' does the same, so callers cannot tell success from failure by type alone.
	''' </summary>
	Public Function ObjectToFromB64(ByVal Item As Object, ByVal Direction As String) As Object
		Dim ToFromB64 As Object
		Dim dt As Byte()
		Try
			Select Case Direction
				Case "ToB64"
					ToFromB64 = Convert.ToBase64String(ObjectToBytes(Item))
				Case "FromB64"
					dt = Convert.FromBase64String(CStr(Item))
					ToFromB64 = DeserializeFromBytes(dt)
				Case Else
					ToFromB64 = Item
			End Select
		Catch ex As Exception
			ToFromB64 = Item
		End Try
		Return ToFromB64
	End Function
	Public Function StringToFromB64(ByVal Item As String, ByVal Direction As String) As String
		Dim ToFromB64 As String
		Dim StrBytes As Byte()
		Try
			Select Case Direction
				Case "ToB64"
					ToFromB64 = Convert.ToBase64String(Encoding.UTF8.GetBytes(Item))
				Case "FromB64"
					StrBytes = Convert.FromBase64String(Item)
					ToFromB64 = Encoding.UTF8.GetString(StrBytes)
				Case Else
					ToFromB64 = Item
			End Select
		Catch ex As Exception
			ToFromB64 = Item
		End Try
		Return ToFromB64
	End Function
	''' <summary>
	''' Only the date parts are compared, inclusively at both ends, so the time of day never affects
	''' the result.
	''' </summary>
	Public Shared Function DateInrange(ByVal WhichDate As Date, ByVal FirstRangeDate As Date, ByVal LastRangeDate As Date) As Boolean
		FirstRangeDate.AddDays(-1)
		LastRangeDate.AddDays(1)
		Return (WhichDate.Date >= FirstRangeDate.Date) And (WhichDate.Date <= LastRangeDate.Date)
	End Function
	Private Shared Sub InvokeStaticMethod(ByVal obj As String, ByVal MethodWithNoReturn As String, ByVal Param() As Object)
		Dim objAsm As Assembly = Assembly.GetExecutingAssembly()
		' The type is resolved as "<executing assembly name>.<obj>". A missing type or a missing
		' public static method ends the call silently.
		Dim objType As Type = objAsm.[GetType](String.Format("{0}.{1}", objAsm.GetName().Name, obj))
		If objType Is Nothing Then
			Exit Sub
		End If
		Dim objMethod As MethodInfo = objType.GetMethod(MethodWithNoReturn, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static)
		If objMethod Is Nothing Then
			Exit Sub
		End If
		' Param must match the method's signature, or Invoke throws. Exceptions raised inside the
		' method arrive wrapped in TargetInvocationException.
		objMethod.Invoke(Nothing, Param)
	End Sub
	Public Function ToXML(ByVal ObjectToWrite As Object) As String
		Dim Str As MemoryStream = New MemoryStream()
		' A Nothing ObjectToWrite throws NullReferenceException here before any serialization.
		Dim XmlObj As XmlSerializer = New XmlSerializer(ObjectToWrite.GetType())
		Dim bytes() As Byte
		XmlObj.Serialize(Str, ObjectToWrite)
		bytes = Str.ToArray()
		' The reader is allowed to detect encoding from a byte-order mark and falls back to UTF-8.
		Return New StreamReader(New MemoryStream(bytes), Encoding.UTF8, True).ReadToEnd()
	End Function
	Public Sub PrintWLGridCtl(ByVal WLGrid As uctGrid, ByVal title As String, Optional ByVal LandScape As Boolean = True, Optional ByVal FromPage As Integer = 1, Optional ByVal ToPage As Integer = 9999, Optional ByVal NoPreview As Boolean = False)
		Dim C1G As New C1.Win.C1FlexGrid.C1FlexGrid
		C1G.Cols.Count = WLGrid.usrColumns.Count
		' One extra row is added because row 0 is the fixed caption row; data rows are therefore
		' written at row + 1.
		C1G.Rows.Count = WLGrid.rows.Count + 1
		C1G.Rows.Fixed = 1
		C1G.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
		For col As Integer = 0 To WLGrid.usrColumns.Count - 1
			C1G.Cols(col).Caption = WLGrid.usrColumns(col).HeaderText
			' Checkbox columns are typed Boolean so their values display as checkboxes instead of
			' text.
			If WLGrid.getGridColType(col) = uctGrid.enumType.CHECKBOX Then
				C1G.Cols(col).DataType = GetType(Boolean)
			End If
		Next
		For row As Integer = 0 To WLGrid.rows.Count - 1
			For col As Integer = 0 To WLGrid.usrColumns.Count - 1
				C1G(row + 1, col) = WLGrid.rows(row).cells(col).Value
			Next
		Next
		C1G.AutoSizeCols()
		C1G.AutoSizeRows()
		PrintC1Grid(C1G, title, LandScape, FromPage, ToPage, NoPreview)
	End Sub
End Class
End Namespace
