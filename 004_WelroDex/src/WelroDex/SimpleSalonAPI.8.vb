' Plain data holders inside the SimpleSalonAPI partial class: a roster type and a resource, each
' paired with a list wrapper that carries a success flag and paging fields alongside its items.
Namespace WelroDex
Partial Public Class SimpleSalonAPI

    Public Class RosterType

        Public Property roster_type_id() As Int32

        Public Property name() As String

        Public Property colour() As String

        Public Property allow_bookings() As Boolean

        Public Sub New()

        End Sub

    End Class

    ''' <summary>
    ''' Unlike Resources, this wrapper also holds total_rows and company_id; roster_types stays
    ''' Nothing until assigned, since the constructor sets nothing.
    ''' </summary>
    Public Class RosterTypesList

        Public Property success() As Boolean

        Public Property page_number() As Int32

        Public Property rows_per_page() As Int32

        Public Property total_rows() As Int32

        Public Property company_id() As Int32

        Public Property roster_types() As List(Of RosterType)

        Public Sub New()

        End Sub

    End Class

    Public Class Resource

        Public Property company_id() As Int32

        Public Property name() As String

        Public Property description() As String

        Public Property resource_id() As Int32

        Public Sub New()

        End Sub

    End Class


    ''' <summary>
    ''' Without total_rows, this wrapper alone cannot show how many pages remain.
    ''' </summary>
    Public Class Resources

        Public Property success() As Boolean

        Public Property page_number() As Int32

        Public Property rows_per_page() As Int32

        Public Property resources() As List(Of Resource)

        Public Sub New()

        End Sub

    End Class

End Class
End Namespace
