' Wraps three SMS-received API calls for a site: reading a date range, writing new entries and
' clearing all entries. Each public function packs its inputs into a SmsReceiveRequest and passes
' that, with a private worker, to DoProcess. It then unpacks the returned request: Nothing means
' False, and a failed Success shows Message and returns False. Each request gets the shared
' BridaToAPIv2_0 core.
Imports ObsaTo.Core
Imports WelroDex.MessageBox

Namespace WelroDex.SMSReceivedUtilsv2_0
Public Module modAPISMSReceivedv2_0

	''' <summary>
	''' One type carries the inputs in, and the workers build a fresh instance for the results.
	''' </summary>
	Private Class SmsReceiveRequest
		Public SiteName As String
		Public StartDate As Date, EndDate As Date
		Public NewSmsReceived As SMSReceivedList
		Public ExtraSmsReceived As SMSReceivedList
		Public Message As String
		''' <summary>
		''' Each instance creates its own Items list, so the Count checks see zero rather than
		''' Nothing when the API adds no items.
		''' </summary>
		Public Items As New List(Of String)
		Public Success As Boolean
		Public ApiCore As ObsaTo.Core
	End Class

	Public Function Read(Form As Form, SiteName As String, StartDate As Date, EndDate As Date, ByRef outSMSReceived As SMSReceivedList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
		Dim MyDo As New SmsReceiveRequest
		Dim strResult As SmsReceiveRequest
		MyDo.SiteName = SiteName
		MyDo.StartDate = StartDate
		MyDo.EndDate = EndDate
		MyDo.ApiCore = BridaToAPIv2_0

		' The result is cast back from DoProcess because the worker's request comes back untyped.
		strResult = CType(DoProcess(Form, AddressOf _GetSMSReceived, MyDo, "", "", False, ReEnableControlsOnSuccess, False), SmsReceiveRequest)
		' Nothing counts as failure, and no message is shown here.
		If strResult Is Nothing Then
			Read = False
			Exit Function
		End If
		If strResult.Success = True Then
			' outSMSReceived is assigned only on success, so after a failure the caller's variable
			' keeps its old value.
			outSMSReceived = strResult.NewSmsReceived
			Read = True
		Else
			modMessageBox.Show(Form, strResult.Message, My.Application.Info.AssemblyName)
			Read = False
			Exit Function
		End If
	End Function
	Private Function _GetSMSReceived(uProcess As delUpdatePercentage, MyDo As SmsReceiveRequest) As SmsReceiveRequest
		Dim MyResult As New SmsReceiveRequest

		' The worker ignores uProcess and fills the result only through the API call's arguments.
		MyResult.Success = MyDo.ApiCore.GetSMSReceived(MyDo.SiteName, MyDo.StartDate, MyDo.EndDate, MyResult.NewSmsReceived, MyResult.Message)

		Return MyResult
	End Function

	Public Function WriteNew(Form As Form, SiteName As String, NewSMSReceived As SMSReceivedList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

		Dim MyDo As New SmsReceiveRequest
		Dim strResult As SmsReceiveRequest
		MyDo.SiteName = SiteName
		MyDo.NewSmsReceived = NewSMSReceived
		MyDo.ApiCore = BridaToAPIv2_0

		strResult = CType(DoProcess(Form, AddressOf _UpdateNewSMSReceived, MyDo, "", "", False, ReEnableControlsOnSuccess, False), SmsReceiveRequest)
		If strResult Is Nothing Then
			WriteNew = False
			Exit Function
		End If
		If strResult.Success = True Then
			Dim i As Integer
			' Items may hold messages even when the call succeeded. For example, items "A" and "B"
			' are shown as "A", a line break, then "B" in one box, and WriteNew still returns
			' True.
			If strResult.Items.Count > 0 Then
				Dim sError As String = ""
				For i = 0 To strResult.Items.Count - 1
					sError = sError & If(sError = "", "", vbCrLf) & strResult.Items.Item(i)
				Next
				modMessageBox.Show(Form, sError, My.Application.Info.AssemblyName)
			End If
			WriteNew = True
		Else
			modMessageBox.Show(Form, strResult.Message, My.Application.Info.AssemblyName)
			WriteNew = False
			Exit Function
		End If
	End Function
	Private Function _UpdateNewSMSReceived(uProcess As delUpdatePercentage, MyDo As SmsReceiveRequest) As SmsReceiveRequest
		Dim MyResult As New SmsReceiveRequest

		MyResult.Success = MyDo.ApiCore.UpdateNewSMSReceived(GetAuditDescription(), MyDo.SiteName, MyDo.NewSmsReceived, MyResult.Items, MyResult.Message)

		Return MyResult
	End Function

	Public Function ClearAll(Form As Form, SiteName As String, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

		Dim MyDo As New SmsReceiveRequest
		Dim strResult As SmsReceiveRequest
		MyDo.SiteName = SiteName
		MyDo.ApiCore = BridaToAPIv2_0

		strResult = CType(DoProcess(Form, AddressOf _ClearAllSMSReceived, MyDo, "", "", False, ReEnableControlsOnSuccess, False), SmsReceiveRequest)
		If strResult Is Nothing Then
			ClearAll = False
			Exit Function
		End If
		If strResult.Success = True Then
			Dim i As Integer
			' ClearAllSMSReceived never receives Items, so this list stays empty and no box is
			' shown.
			If strResult.Items.Count > 0 Then
				Dim sError As String = ""
				For i = 0 To strResult.Items.Count - 1
					sError = sError & If(sError = "", "", vbCrLf) & strResult.Items.Item(i)
				Next
				modMessageBox.Show(Form, sError, My.Application.Info.AssemblyName)
			End If
			ClearAll = True
		Else
			modMessageBox.Show(Form, strResult.Message, My.Application.Info.AssemblyName)
			ClearAll = False
			Exit Function
		End If
	End Function
	Private Function _ClearAllSMSReceived(uProcess As delUpdatePercentage, MyDo As SmsReceiveRequest) As SmsReceiveRequest
		Dim MyResult As SmsReceiveRequest = Nothing

		MyResult = New SmsReceiveRequest
		' The audit description is converted to a string before it is passed.
		MyResult.Success = MyDo.ApiCore.ClearAllSMSReceived(CStr(GetAuditDescription()), MyDo.SiteName, MyResult.Message)

		Return MyResult
	End Function

End Module
End Namespace
