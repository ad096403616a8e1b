Namespace WelroDex.MYOB
''' <summary>
''' How dates go to the accounting API: the sortable pattern yyyy-MM-ddTHH:mm:ss with no zone, as
''' MYOB_Model's Date property sends them.
''' </summary>
Public Module MYOBDateFormat
    Public Const API_Date_Format As String = "s"
End Module
End Namespace
