' Shared Utils helpers: loading bitmaps and icons from the executing assembly's manifest
' resources, computing four-character Soundex codes, building an error description, measuring
' text, padding strings, picking a delimited field, and finding month and week boundary dates. The
' methods keep no shared state and can be called in any order. GetEmbeddedIcon relies on StrField
' to derive a resource-name prefix. Several routines take literal pieces from GetStringById.
Imports C1.Win.C1FlexGrid
Imports System.Reflection
Imports System.IO
Imports WelroDex.GlobalModule
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class Utils


    ''' <summary>
    ''' Unlike GetEmbeddedIcon there is no fallback or error handling, so strName must be the exact
    ''' manifest resource name.
    ''' </summary>
    Function GetEmbeddedPicture(ByVal strName As String) As Bitmap
        Dim resources As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strName)

        Return New Bitmap(resources)
    End Function


    Function GetEmbeddedIcon(ByVal strName As String) As Icon
        ' The module name, e.g. "WelroDex.exe", is cut by StrField at its first dot to "WelroDex"
        ' and used as a namespace prefix for the second lookup.
        Dim strResName As String = System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.Name

        ' Try with the namespace
        strResName = StrField(strResName, ".", 1)
        strResName = strResName & "." & strName
        ' Nothing is returned when both lookups fail, because both exceptions are swallowed.
        GetEmbeddedIcon = Nothing
        Try
            GetEmbeddedIcon = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strName))
        Catch ex As Exception
            Try
                GetEmbeddedIcon = New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strResName))
            Catch ex2 As Exception
            End Try
        End Try
    End Function


    ''' <summary>
    ''' GetManifestResourceNames returns a String array, handed back through the untyped Array
    ''' return.
    ''' </summary>
    Function GetListOfEmbeddedResources() As Array
        Return System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames()
    End Function


    ''' <summary>
    ''' Same algorithm as Soundex2, except that all occurrences of two looked-up strings are first
    ''' removed from the input.
    ''' </summary>
    Function soundex3(ByVal s As String) As String
        ' This function returns the Soundex string for the given string. The
        ' string is expected to be a single word.
        Dim b As Integer
        Dim i As Integer
        Dim soundex As String
        Dim Code As String
        Dim Prev As String

        s = Replace(s, CStr(GetStringById(4832)), "")
        s = Replace(s, CStr(GetStringById(25248)), "")
        ' Validate input
        If Len(s) = 0 Then soundex3 = "" : Exit Function
        ' The first character must be an ASCII letter or a Latin-1 accented letter (codes 215 and
        ' 247 excluded), otherwise the result is empty; it is kept uppercased rather than encoded.
        b = Asc(Mid$(s, 1, 1))
        If Not (b >= 65 And b <= 90 Or b >= 97 And b <= 122) Then
            If Not (b >= 192 And b <= 214 Or b >= 216 And b <= 246 Or b >= 248) Then soundex3 = "" : Exit Function
        End If
        soundex = UCase(Chr(b))
        Prev = ""
        i = 2
        ' Encoding stops once three codes follow the initial letter, or at the end of the input;
        ' shorter results are padded with zeros, e.g. one code "A1" becomes "A100".
        Do While Len(soundex) < 4 And i <= Len(s)
            ' Get value for the current character
            b = Asc(Mid$(s, i))
            ' Translate value to Soundex code
            If b >= 65 And b <= 90 Then
                ' Uppercase letter
            ElseIf b >= 97 And b <= 122 Then
                ' Folding lowercase to uppercase makes b - 64 a position from 1 to 26 in the code
                ' table, e.g. "c" (99) becomes 67 and reads position 3.
                b = b - 32
            ElseIf b >= 192 And b <= 214 Or b >= 216 And b <= 246 Or b >= 248 Then
                ' Handle accented characters
                b = 0
            Else
                ' Any other character, such as a digit, space or punctuation, ends encoding and
                ' the rest of the word is ignored.
                Exit Do
            End If
            Code = ""
            ' Accented letters add no code but set Prev to "", so equal codes on either side of
            ' them are both kept.
            If b <> 0 Then
                Code = Mid$(CStr(GetStringById(31828)), b - 64, 1)
                ' Codes equal to the looked-up string are never added, and a code equal to the
                ' previous character's code is skipped so adjacent duplicates collapse.
                If Code <> CStr(GetStringById(4832)) And Code <> Prev Then
                    soundex = soundex & Code
                End If
            End If
            Prev = Code
            i = i + 1
        Loop

        ' The truth is that soundex values must be four characters with the format of
        ' uppercase letter followed by three numbers.  If the generated value is less
        ' than four characters, we pad the value with zeros.
        If Len(soundex) < 4 Then soundex = soundex & StrDup(4 - Len(soundex), "0")

        ' Return Soundex value
        Return soundex
    End Function

    ''' <summary>
    ''' Same Soundex algorithm as soundex3, applied to the input unchanged.
    ''' </summary>
    Function Soundex2(ByVal s As String) As String
        ' This function returns the Soundex string for the given string. The
        ' string is expected to be a single word.
        Dim b As Integer
        Dim i As Integer
        Dim soundex As String
        Dim Code As String
        Dim Prev As String

        ' Validate input
        If Len(s) = 0 Then Soundex2 = "" : Exit Function
        b = Asc(Mid$(s, 1, 1))
        If Not (b >= 65 And b <= 90 Or b >= 97 And b <= 122) Then
            If Not (b >= 192 And b <= 214 Or b >= 216 And b <= 246 Or b >= 248) Then Soundex2 = "" : Exit Function
        End If
        soundex = UCase(Chr(b))
        Prev = ""
        i = 2
        Do While Len(soundex) < 4 And i <= Len(s)
            ' Get value for the current character
            b = Asc(Mid$(s, i))
            ' Translate value to Soundex code
            If b >= 65 And b <= 90 Then
                ' Uppercase letter
            ElseIf b >= 97 And b <= 122 Then
                b = b - 32
            ElseIf b >= 192 And b <= 214 Or b >= 216 And b <= 246 Or b >= 248 Then
                ' Handle accented characters
                b = 0
            Else
                Exit Do
            End If
            Code = ""
            If b <> 0 Then
                Code = Mid$(CStr(GetStringById(31828)), b - 64, 1)
                If Code <> CStr(GetStringById(4832)) And Code <> Prev Then soundex = soundex & Code
            End If
            Prev = Code
            i = i + 1
        Loop

        ' The truth is that soundex values must be four characters with the format of
        ' uppercase letter followed by three numbers.  If the generated value is less
        ' than four characters, we pad the value with zeros.
        If Len(soundex) < 4 Then soundex = soundex & StrDup(4 - Len(soundex), "0")
        ' Return Soundex value
        Return soundex
    End Function


    Function buildErrStr(ByVal classname As String, ByVal FieldName As String, ByVal ItemValue As Object, ByVal ErrorMsg As String) As String
        Dim dObjectErrStr As String

        ' The Do ... Loop Until True body runs exactly once; ItemValue must not be Nothing because
        ' ToString is called on it.
        Do
            dObjectErrStr = "Error in class: " & classname
            dObjectErrStr = dObjectErrStr & ", ErrorMsg=" & ErrorMsg
            dObjectErrStr = dObjectErrStr & ", fieldname=" & FieldName
            dObjectErrStr = dObjectErrStr & ", itemvalue=" & ItemValue.ToString
        Loop Until True

        Return dObjectErrStr

    End Function


    Function Textwidth(ByVal Parent As Control, ByVal Txt As String) As Size
        Dim fnt As Font
        Dim rslt As SizeF
        Dim szrslt As New Size

        Do
            fnt = Parent.Font()
            Using g As Graphics = Parent.CreateGraphics()
                ' Measurement uses the control's font, is bounded by its client area, and uses
                ' GenericTypographic so no extra padding is added.
                rslt = g.MeasureString(Txt, fnt, Parent.ClientRectangle.Size, StringFormat.GenericTypographic, 0, 0)
            End Using

            ' The fractional SizeF values are converted implicitly to the integer Size fields.
            szrslt.Width = rslt.Width
            szrslt.Height = rslt.Height
        Loop Until True
        Return szrslt
    End Function

    Function FOMDate(ByVal Item As Object) As Date
        Dim dtDate As Date

        Do
            dtDate = CType(Item, Date)
            ' Rebuilds the date from "01", the first three letters of the month name, a looked-up
            ' separator and the year, then parses it, e.g. 15 March 2021 gives 1 March 2021; both
            ' naming and parsing follow the current culture.
            dtDate = CType("01" & Mid(MonthName(dtDate.Month), 1, 3) & CStr(GetStringById(4832)) & CStr(dtDate.Year), Date)

            FOMDate = dtDate
        Loop Until True

        Return FOMDate
    End Function


    Function EOMDate(ByVal Item As Object) As Date
        Dim dtDate As Date

        Do
            dtDate = CType(Item, Date)
            ' Steps one month forward, takes that month's first day, then subtracts a day, e.g. 31
            ' January becomes 28 February, then 1 February, then 31 January.
            dtDate = DateAdd(DateInterval.Month, 1, dtDate)
            dtDate = CType("01" & Mid(MonthName(dtDate.Month), 1, 3) & CStr(GetStringById(4832)) & CStr(dtDate.Year), Date)
            dtDate = DateAdd(DateInterval.Day, -1, dtDate)

            EOMDate = dtDate
        Loop Until True

        Return EOMDate
    End Function


    Function PadString(ByVal Item As String, ByVal PadLength As Integer, ByVal PadChar As String, ByVal Just As String) As String
        Dim strPad As String = ""
        Dim l As Integer
        Dim i As Integer

        l = PadLength
        ' The pad run is as long as the target length, so the concatenation below is always at
        ' least PadLength long.
        For i = 1 To l
            strPad = strPad & PadChar
        Next

        ' Only the exact, case-sensitive "Right" pads on the right; e.g. "42", 5, "0" gives
        ' "42000" here and "00042" otherwise, and a longer item is cut to its leftmost or
        ' rightmost PadLength characters.
        If Just = "Right" Then
            strPad = Item & strPad
            Return Left(strPad, PadLength)
        End If

        strPad = strPad & Item

        Return Right(strPad, PadLength)
    End Function

    Function EOWDate(ByVal DateIn As Date) As Date
        Dim fdow As Integer

        Do
            ' With the default first day of week, Sunday is 1, so a Sunday is returned unchanged
            ' and other days move forward to the next Sunday, e.g. Wednesday (4) plus 4 days.
            fdow = Weekday(DateIn)
            If fdow = 1 Then Exit Do
            DateIn = DateAdd(DateInterval.Day, 7 - fdow + 1, DateIn)
        Loop Until True

        Return DateIn
    End Function

    Function StrField(ByVal Item As String, ByVal Delim As String, ByVal Ipos As Long) As String
        Dim S() As String

        Do
            S = Split(Item, Delim)
            ' Fields are numbered from 1, e.g. ("a.b.c", ".", 2) gives "b"; a position of zero or
            ' less returns the whole item.
            If Ipos <= 0 Then StrField = Item : Exit Do
            If Ipos = 1 Then
                If UBound(S) <= 0 Then
                    StrField = Item
                    Exit Do
                End If
            End If

            ' A position past the last field returns an empty string instead of raising an index
            ' error.
            If (Ipos - 1) > UBound(S) Then StrField = "" : Exit Do

            StrField = S(Ipos - 1)

            Exit Do
        Loop

    End Function

End Class
End Namespace
