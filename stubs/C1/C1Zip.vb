' Stand-in for ComponentOne's zip library (C1.C1Zip.C1ZipFile): opens or creates a zip file and adds
' files and streams to it, encrypted with the password when one is set. The zip work is done by
' SharpZipLib. Only the members the program calls.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace C1.C1Zip

    Public Class C1ZipFile
        Private _zip As ZipFile
        Private _password As String
        Public ReadOnly Property Entries As C1ZipEntryCollection

        ''' <summary>Opens the zip file at fileName, creating an empty one when there is none.</summary>
        Public Sub New(ByVal fileName As String)
            _zip = If(File.Exists(fileName), New ZipFile(fileName), ZipFile.Create(fileName))
            Entries = New C1ZipEntryCollection(Me)
        End Sub

        ''' <summary>Password for the entries added from now on; Nothing or "" adds them unencrypted.</summary>
        Public Property Password As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                _zip.Password = If(value = "", Nothing, value)
            End Set
        End Property

        ''' <summary>Writes one entry at once, so the file on disk is always a complete zip.</summary>
        Friend Sub AddEntry(ByVal source As IStaticDataSource, ByVal entryName As String)
            _zip.BeginUpdate()
            _zip.Add(source, entryName)
            _zip.CommitUpdate()
        End Sub

        Public Sub Close()
            If _zip Is Nothing Then Return
            _zip.Close()
            _zip = Nothing
        End Sub
    End Class

    Public Class C1ZipEntryCollection
        Private ReadOnly _owner As C1ZipFile

        Friend Sub New(ByVal owner As C1ZipFile)
            _owner = owner
        End Sub

        ''' <summary>Adds the file at fileName under its own name.</summary>
        Public Sub Add(ByVal fileName As String)
            _owner.AddEntry(New StaticDiskDataSource(fileName), Path.GetFileName(fileName))
        End Sub

        ''' <summary>Adds what stream holds from its current position on, under entryName.</summary>
        Public Sub Add(ByVal stream As Stream, ByVal entryName As String)
            _owner.AddEntry(New StreamSource(stream), entryName)
        End Sub

        Private Class StreamSource
            Implements IStaticDataSource
            Private ReadOnly _stream As Stream
            Friend Sub New(ByVal stream As Stream)
                _stream = stream
            End Sub
            Public Function GetSource() As Stream Implements IStaticDataSource.GetSource
                Return _stream
            End Function
        End Class
    End Class
End Namespace
