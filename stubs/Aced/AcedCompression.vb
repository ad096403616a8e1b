' Stand-in for the Aced.Compression library (AcedDeflator, AcedInflator): compresses a byte block with
' .NET's DeflateStream. A compressed block is the original length (4 bytes, little-endian) followed
' by the deflate data, so the reader can size its buffer first. Only the members the program calls.
Imports System.IO
Imports System.IO.Compression

Namespace Aced.Compression

    Public Enum AcedCompressionLevel
        Maximum = 0
    End Enum

    Public Class AcedDeflator
        ''' <summary>
        ''' Compresses length bytes of source from sourceIndex. The result has beforeGap free bytes in
        ''' front of the compressed block and afterGap free bytes after it.
        ''' </summary>
        Public Function Compress(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal length As Integer, ByVal level As AcedCompressionLevel, ByVal beforeGap As Integer, ByVal afterGap As Integer) As Byte()
            Using packed As New MemoryStream()
                packed.Write(New Byte(beforeGap - 1) {}, 0, beforeGap)
                packed.Write(BitConverter.GetBytes(length), 0, 4)
                Using deflate As New DeflateStream(packed, CompressionLevel.Optimal, True)
                    deflate.Write(source, sourceIndex, length)
                End Using
                packed.Write(New Byte(afterGap - 1) {}, 0, afterGap)
                Return packed.ToArray()
            End Using
        End Function
    End Class

    Public Class AcedInflator
        ''' <summary>The length the block at sourceIndex has once decompressed.</summary>
        Public Shared Function GetDecompressedLength(ByVal source As Byte(), ByVal sourceIndex As Integer) As Integer
            Return BitConverter.ToInt32(source, sourceIndex)
        End Function

        ''' <summary>Decompresses the block at sourceIndex into destination from destinationIndex.</summary>
        Public Sub Decompress(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer)
            Dim length As Integer = GetDecompressedLength(source, sourceIndex)
            Using deflate As New DeflateStream(New MemoryStream(source, sourceIndex + 4, source.Length - sourceIndex - 4), CompressionMode.Decompress)
                Dim done As Integer = 0
                While done < length
                    Dim n As Integer = deflate.Read(destination, destinationIndex + done, length - done)
                    If n = 0 Then Throw New InvalidDataException("The compressed block ends early.")
                    done += n
                End While
            End Using
        End Sub
    End Class
End Namespace
