Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

    ''' <summary>Shown when a staff call through the progress form gives no result at all.</summary>
    Private Const gsDFTD As String = "The staff request did not complete."

    Private ReadOnly gsNL As String = Environment.NewLine

    ''' <summary>Put before the name of terminated or unknown staff; the same text _comodMain.StaffName uses.</summary>
    Private ReadOnly constPrefixTerminated As String = CStr(Global.StringTable.StringTable.GetMessageText(16318))

    ''' <summary>Dates listed to the user, in the short date form of the user's language.</summary>
    Private Const LANG_DATE_FORMAT As String = "d"

End Module
End Namespace
