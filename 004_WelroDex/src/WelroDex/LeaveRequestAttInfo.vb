Namespace WelroDex
    Public Class LeaveRequestAttInfo
        Public info As String
        Public datatype As String
        Public encoding As String
        Public filename As String
        Public filetype As String
        ''' <summary>
        ''' The caller's data is stored exactly as passed; nothing here encodes or checks it.
        ''' </summary>
        Public rawb64 As String

        ''' <summary>
        ''' The constructor treats JPEG as one case and any other value as the second, so a new
        ''' member would get the second text.
        ''' </summary>
        Enum eFileType
            JPEG
            PDF
        End Enum
        Enum eDatatype
            Image
            File
        End Enum
        ''' <summary>
        ''' Only encoding is set, so every other field stays Nothing.
        ''' </summary>
        Public Sub New()
            encoding = StringTable.StringTable.GetMessageText(88320)
        End Sub
        Public Sub New(Filename As String, filetype As eFileType, datatype As eDatatype, rawb64 As String)
            encoding = StringTable.StringTable.GetMessageText(88320)
            Me.filename = (Filename)
            encoding = StringTable.StringTable.GetMessageText(88320)
            ' The stored value is text from the string table, not the enum name: Image picks one
            ' entry and every other value picks the other.
            Me.datatype = If(datatype = eDatatype.Image, StringTable.StringTable.GetMessageText(88336), StringTable.StringTable.GetMessageText(37850))
            Me.filetype = If(filetype = eFileType.JPEG, StringTable.StringTable.GetMessageText(88360), StringTable.StringTable.GetMessageText(88350))
            ' This runs after datatype, filetype and encoding are set, because info joins their
            ' text in that order, with string-table text between them.
            info = StringTable.StringTable.GetMessageText(88372) & Me.datatype & StringTable.StringTable.GetMessageText(17368) & Me.filetype & StringTable.StringTable.GetMessageText(33868) & encoding
            Me.rawb64 = rawb64
        End Sub
    End Class
End Namespace
