Namespace WelroDex
Public Class IniFileMod
    Dim _AppFullName As String
    Public AppBasedIniFile As String
    Public AppBasedName As String

    Public Sub New()
        _AppFullName = Application.ExecutablePath
        ' Swaps the last three characters of the path for "ini", so "C:\App\Tool.exe" gives
        ' "C:\App\Tool.ini"; this holds only for a three-letter extension.
        AppBasedIniFile = Microsoft.VisualBasic.Left(_AppFullName, Len(_AppFullName) - 3) + "ini"
        ' Takes the text after the last backslash; with no backslash InStrRev gives 0 and the
        ' whole path is kept.
        AppBasedName = Mid(_AppFullName, InStrRev(_AppFullName, "\") + 1)
    End Sub
    'API function 
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFileName As String) As Int32
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal NSize As Int32, ByVal lpFileName As String) As Int32
    '*******************************************************************************
    'Purpose: это  section: key=value, чтение из ini-файла
    'Входная величина:  имя FileName ini-файла, имя Appname section, имя KeyName ключа
    'Выходная величина:  для KeyName = value
    '*******************************************************************************

    Public Function ReadIni(ByVal FileName As String, ByVal Appname As String, ByVal KeyName As String) As String
        Dim Buf As String, Nsize As Long
        Dim Appname1, KeyName1, Ini_FileName1 As String
        ' The API copies at most 511 characters plus a terminating null, so longer values come
        ' back cut short.
        Buf = Space(512)
        Dim strret As Long
        Appname1 = Appname
        KeyName1 = KeyName
        Ini_FileName1 = FileName
        Nsize = Len(Buf)
        ' The API returns the count of characters copied; 0 means a missing key or an empty value,
        ' and both yield "".
        strret = GetPrivateProfileString(Appname1, KeyName1, "", Buf, Nsize, Ini_FileName1)
        If strret <> 0 Then
            ' Only the text before the first tab is kept.
            ReadIni = StrField(Trim(Microsoft.VisualBasic.Left(Buf, CInt(strret))), vbTab, 1)
        Else
            ReadIni = ""
        End If

    End Function
    '*******************************************************************************
    'Purpose: запись: section: key=valut в ini-файл
    'Входная величина:  имя FileName ini-файла, имя Appname section, имя KeyName ключа
    ' ItemValue это value
    '*******************************************************************************
    Public Function WriteIni(ByVal FileName As String, ByVal Appname As String, ByVal KeyName As String, ByVal ItemValue As String) As String
        Dim stret As Long
        Dim appname1, keyname1, Itemvalue1, filename1 As String
        appname1 = Appname
        keyname1 = KeyName

        Itemvalue1 = ItemValue
        filename1 = FileName
        ' A nonzero result means success, so callers get "0" on failure.
        stret = WritePrivateProfileString(appname1, keyname1, Itemvalue1, filename1)
        WriteIni = CStr(stret)
    End Function

    '*******************************************************************************
    'Purpose: С помощью вспомогательной функции StrField
    'выделяем из строки часть, разделённую Delim и имеющую определенный номер.
    'The StrField функция, разбивает  Item(строка) на подстроки  и 
    'возвращает содержимое определенного подстроки.
    'Подстроки разделяются строкой- границитель  Divider входной строки Item
    'Входная величина:  Item ini-строка, Divider строка разделителей Ipos, определяет возвр. подстроку
    'Выходная величина: string  из  строки  или   "" или входная строка
    '*******************************************************************************

    Shared Function StrField(ByVal Item As String, ByVal Delim As String, ByVal Ipos As Long) As String

        Dim Res() As String
        Res = Split(Item, Delim)
        If Ipos > 0 Then
            ' Ipos counts from 1: StrField("a|b|c", "|", 2) gives "b" and position 4 gives "".
            ' Without a delimiter in Item, or with Ipos below 1, Item is returned whole.
            If UBound(Res) > 0 Then
                If Ipos - 1 > UBound(Res) Then
                    StrField = ""
                Else
                    StrField = Res(Ipos - 1)
                End If
            Else
                StrField = Item
            End If
        Else
            StrField = Item
        End If
    End Function
End Class
End Namespace
