' Reads, writes and deletes named values for one site through SQL templates taken from the string
' table. Read, Write and Delete all go through GetOrSetBlob, which picks a template by action and
' fills its placeholders with the quoted blob id, site code, storage mode, current time and user
' name. It then either queries a table or runs a command. Non-string items are written through the
' Base64 conversion and flagged as encoded, so Read converts them back. The storage mode set by
' Write stays on the instance and is also filled into Read and Delete statements.
Namespace WelroDex
Public Class SportalBlob

    ''' <summary>
    ''' Values are written into SQL as integers, and Read treats a stored flag of 1, the
    ''' EncodedBinary value, as encoded.
    ''' </summary>
    Public Enum eStoreAs
        PlainString = 0
        EncodedBinary = 1
    End Enum

    Public Enum eBlobActions
        Read = 0
        Update = 1
        Delete = 2
    End Enum

#Region " Sql templates "

    Private m_Default_AddTo_SportalDefault_Update As String = StringTable.StringTable.GetMessageText(94976)
    Private m_Default_AddTo_SportalDefault_Delete As String = StringTable.StringTable.GetMessageText(96936)
    Private m_Default_AddTo_SportalDefault_Select As String = StringTable.StringTable.GetMessageText(97338)

#End Region

    Private m_SiteCodeNoteId As String = ""
    Private m_Utils As Utils = New Utils
    ''' <summary>
    ''' Starts as EncodedBinary; only Write and GetOrSetBlob change it, and the change lasts for
    ''' later calls on the same instance.
    ''' </summary>
    Private m_StoreAs As eStoreAs = eStoreAs.EncodedBinary

    Public Sub New(ByVal SiteCode As String)

        ' This site code fills the site placeholder in every statement this instance builds.
        m_SiteCodeNoteId = SiteCode

    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches the id.
    ''' </summary>
    Public Function Read(ByVal BlobId As String) As Object
        Dim ThisItem As Object = Nothing
        'Currently not handling Multi-Site Roster
        GetOrSetBlob(eBlobActions.Read, BlobId, ThisItem)
        Read = ThisItem
    End Function

    Public Sub Write(ByVal Storeas As eStoreAs, ByVal BlobId As String, ByVal Item As Object)
        'Currently not handling Multi-Site Roster
        m_StoreAs = Storeas
        GetOrSetBlob(eBlobActions.Update, BlobId, Item)
    End Sub

    Public Sub Delete(ByVal BlobId As String)
        'Currently not handling Multi-Site Roster
        Dim ThisItem As Object = Nothing
        GetOrSetBlob(eBlobActions.Delete, BlobId, ThisItem)
    End Sub

    Public Function GetOrSetBlob(ByVal Action As eBlobActions, ByVal BlobID As String, ByRef Item As Object) As Boolean

        Dim sql As String = ""
        Dim blob As String = ""
        Dim tbl As DataTable
        Dim site_str As String
        Dim blob_str As String
        Dim val As Object

        Select Case Action
            Case eBlobActions.Read
                sql = m_Default_AddTo_SportalDefault_Select
            Case eBlobActions.Update
                ' Only a string item keeps a PlainString request; any other item asking for
                ' PlainString is switched to EncodedBinary, so the stored flag tells Read to
                ' convert it back.
                If TypeOf Item Is String Then
                ElseIf m_StoreAs = eStoreAs.PlainString Then
                    m_StoreAs = eStoreAs.EncodedBinary
                End If
                sql = m_Default_AddTo_SportalDefault_Update
            Case eBlobActions.Delete
                sql = m_Default_AddTo_SportalDefault_Delete
        End Select

        site_str = m_Utils.Squote(m_SiteCodeNoteId)

        blob_str = m_Utils.Squote(BlobID)
        sql = sql.Replace(StringTable.StringTable.GetMessageText(97744), blob_str)

        sql = sql.Replace(StringTable.StringTable.GetMessageText(80300), site_str)

        ' The mode goes in as its integer, so EncodedBinary becomes "1".
        sql = sql.Replace(StringTable.StringTable.GetMessageText(97766), CInt(m_StoreAs).ToString)

        sql = sql.Replace(StringTable.StringTable.GetMessageText(80716), m_Utils.Squote(Now.ToString(StringTable.StringTable.GetMessageText(44156))))

        sql = sql.Replace(StringTable.StringTable.GetMessageText(80688), m_Utils.Squote(_comodFiles.Access.UserName))

        Try
            Select Case Action
                Case eBlobActions.Read

                    tbl = modSportal.Get_SportalTable(sql)

                    If tbl.Rows.Count > 0 Then

                        blob = CStr(tbl.Rows(0)(StringTable.StringTable.GetMessageText(97788)))
                        ' A flag of 1 means the text is Base64 to be turned back into an object;
                        ' any other flag returns the stored string as is.
                        If tbl.Rows(0)(StringTable.StringTable.GetMessageText(97814)) = 1 Then
                            val = m_Utils.ObjectToFromB64(blob, StringTable.StringTable.GetMessageText(23586))
                            Item = val
                        Else
                            Item = blob
                        End If

                        Return True

                    Else
                        Item = Nothing
                        Return False
                    End If

                Case eBlobActions.Update, eBlobActions.Delete

                    ' The item placeholder is filled only here, after conversion, so Read
                    ' statements never carry item data.
                    blob = m_Utils.ObjectToFromB64(Item, StringTable.StringTable.GetMessageText(30740))
                    sql = sql.Replace(StringTable.StringTable.GetMessageText(97832), m_Utils.Squote(blob))

                    modSportal.Run_SportalSqlCmd(sql)

                    Return True

            End Select

        Catch ex As Exception
            Throw ex
        End Try

        Return True

    End Function

End Class
End Namespace
