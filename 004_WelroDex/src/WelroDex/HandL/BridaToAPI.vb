Namespace BridaTo_API_1_0
''' <summary>
''' Names the point-of-sale sales client (clHandL) sends and compares: the sites served by the
''' second API version, the table and method of a request, and the kinds of sales record.
''' </summary>
Public NotInheritable Class BridaToAPI

    Public NotInheritable Class SiteCode
        Public Const SiteCodeLP As String = "LP"
        Public Const SiteCodeMP2 As String = "MP2"
        Public Const SiteCodeMP3 As String = "MP3"
        Public Const SiteCodeRPH As String = "RPH"
    End Class

    Public NotInheritable Class Tables
        ''' <summary>The path after the version segment, and the token scope of the first API version.</summary>
        Public Const Sales As String = "sales"
    End Class

    Public NotInheritable Class Methods
        Public Const [GET] As String = "GET"
    End Class

    ''' <summary>Values of doc_type in a sales record.</summary>
    Public NotInheritable Class DocTypes
        Public Const dtAccount As String = "account"
        Public Const dtSale As String = "sale"
        Public Const dtTender As String = "tender"
    End Class

End Class
End Namespace
