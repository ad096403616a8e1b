' Produces default values for a TypeCode and includes a private helper that walks a stream's bytes
' as UTF-16 character pairs. The helper reads the data before and after the current position, then
' restores that position so the caller's place in the stream is kept.
Imports System.Reflection

Module modExtensions

    ''' <summary>
    ''' Every numeric code returns a boxed Integer 0, not a value of the exact numeric type. For
    ''' TypeCode.Object, ObjectConstructor must be a parameterless constructor; for other codes it
    ''' is not used.
    ''' </summary>
    Public Function Create(ByVal TypeCode As TypeCode, ByVal ObjectConstructor As ConstructorInfo) As Object
        Select Case TypeCode
            Case System.TypeCode.Boolean : Return False
            Case System.TypeCode.Byte, System.TypeCode.SByte,
                System.TypeCode.Int16, System.TypeCode.UInt16,
                System.TypeCode.Int32, System.TypeCode.UInt32,
                System.TypeCode.Int64, System.TypeCode.UInt64,
                System.TypeCode.Single, System.TypeCode.Double, System.TypeCode.Decimal : Return 0
            Case System.TypeCode.String : Return ""
            Case System.TypeCode.DateTime : Return New Date
            Case System.TypeCode.Object : Return ObjectConstructor.Invoke(New Object() {})
            Case System.TypeCode.Empty, System.TypeCode.Char, System.TypeCode.DBNull : Return Nothing
            Case Else : Throw New Exception("Cannot create a basic type for TypeCode." & TypeCode.ToString)
        End Select
    End Function

    Private Sub ShowPos(ByVal Stream As IO.Stream)
        Dim Position As Long = Stream.Position
        If Position > 0 Then
            Stream.Seek(0, IO.SeekOrigin.Begin)
            ' Holds the bytes from the start of the stream up to the original position.
            Dim Data(0 To Position - 1) As Byte
            Stream.Read(Data, 0, Data.Count)
            Dim Bld As New System.Text.StringBuilder
            For x As Integer = 0 To Position - 2 Step 2
                ' Each pair is read as low byte then high byte, e.g. 0x41, 0x00 gives 0x0041. An
                ' odd trailing byte is skipped.
                Bld.Append(ChrW(Data(x + 1) * 256 + Data(x)))
            Next
        End If
        Dim lngRemain As Long = Stream.Length - Position
        If lngRemain > 0 Then
            ' The first read leaves the stream back at the original position, so this buffer holds
            ' the bytes from there to the end.
            Dim Data(0 To lngRemain - 1) As Byte
            Stream.Read(Data, 0, Data.Count)
            Dim Bld As New System.Text.StringBuilder
            For x As Integer = 0 To Data.Count - 2 Step 2
                Bld.Append(ChrW(Data(x + 1) * 256 + Data(x)))
            Next
        End If
        Stream.Seek(Position, IO.SeekOrigin.Begin)
    End Sub
End Module
