' Defines small helper types: a thread-runner state enum, a window-placement record kept as one
' comma-separated string, value holders for SQL display and table columns, and two ListView sort
' comparers. Each tFormLocationinfo property getter splits Info again and reads one field. Each
' setter rebuilds the whole string through ms, so the string itself is the only stored state.
' ListViewComparer picks numeric, then date, then text comparison for each pair of cells.
Imports WelroDex.Globals.Constants
Imports System.Net.Mail
Imports C1.Win.C1Input
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports C1.C1Zip
Imports C1.C1Pdf
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1Report
Imports System.Windows.Forms.ListView

Namespace WelroDex
Partial Public Class Utils
    Partial Public Class clThreadRunner(Of T)
        Public Enum eRunnerstate As Integer
            Notstarted = 0
            Started = 1
            Running = 2
            Aborted = 3
            Finished = 4
        End Enum

    End Class
    ''' <summary>
    ''' Field order in Info is top, left, height, width, state, display; each position matches the
    ''' index its property passes to ms.
    ''' </summary>
    Public Structure tFormLocationinfo
        Public Info As String
        ''' <summary>
        ''' Rebuilds Info with one field replaced. Fields that are absent come back as empty text,
        ''' so "10,20" with ms(2, 300) returns "10,20,300,,,". An index above 5 throws.
        ''' </summary>
        Public Function ms(ByVal index As Integer, ByVal value As Integer) As String
            Dim colinfo() As String
            Dim maxindex As Integer
            Dim ctr As Integer
            Dim sReturn As String

            colinfo = Split(Info, ",")
            ' Pads or truncates to exactly six fields (indexes 0 to 5) so the assignment below
            ' always has a slot and the result always has six fields.
            ReDim Preserve colinfo(5)
            sReturn = ""
            colinfo(index) = CStr(value)
            maxindex = colinfo.Length - 1
            ctr = 0
            While ctr <= maxindex
                sReturn &= colinfo(ctr) & ","
                ctr += 1
            End While
            'remove trailing ,
            sReturn = Microsoft.VisualBasic.Left(sReturn, Len(sReturn) - 1)
            Return sReturn
        End Function
        Public Property top As Integer
            Get
                ' The getters need the field to exist and hold an integer; an empty field left by
                ' ms padding makes CInt throw.
                Return CInt(Split(Info, ",")(0))
            End Get
            Set(value As Integer)
                Info = ms(0, value)
            End Set
        End Property
        Public Property left As Integer
            Get
                Return CInt(Split(Info, ",")(1))
            End Get
            Set(value As Integer)
                Info = ms(1, value)
            End Set
        End Property
        Public Property height As Integer
            Get
                Return CInt(Split(Info, ",")(2))
            End Get
            Set(value As Integer)
                Info = ms(2, value)
            End Set
        End Property
        Public Property width As Integer
            Get
                Return CInt(Split(Info, ",")(3))
            End Get
            Set(value As Integer)
                Info = ms(3, value)
            End Set
        End Property
        Public Property state As Integer
            Get
                Return CInt(Split(Info, ",")(4))
            End Get
            Set(value As Integer)
                Info = ms(4, value)
            End Set
        End Property
        Public Property display As Object
            Get
                ' Returns the raw text of the sixth field, unlike the other getters, while the
                ' setter still requires a value CInt can convert.
                Return Split(Info, ",")(5)
            End Get
            Set(value As Object)
                Info = ms(5, CInt(value))
            End Set
        End Property
    End Structure
    Public Structure tSqlPresent
        Public FormatStr As String
        Public ColAlignment As HorizontalAlignment
        Public ReturnValue As Object

    End Structure
    Public Class clDtColInfo
        Public Name As String
        Public ColType As Object

        Public Sub New(ByVal name As String, ByVal coltype As Object)
            Me.Name = name
            Me.ColType = coltype
        End Sub
    End Class
    ''' <summary>
    ''' Sorts ListView rows on one column in the given direction; rows with too few subitems compare
    ''' as empty text.
    ''' </summary>
    Public Class ListViewComparer
        Implements IComparer

        Private _columnIndex As Integer
        Private _sortOrder As SortOrder

        Public Sub New(ByVal ColumnIndex As Integer, ByVal SortOrder As SortOrder)
            _columnIndex = ColumnIndex
            _sortOrder = SortOrder
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
            ' Get the ListViewItems.
            Dim item_x As ListViewItem = CType(x, ListViewItem)
            Dim item_y As ListViewItem = CType(y, ListViewItem)

            ' Get the sub-item values.
            Dim string_x As String
            If item_x.SubItems.Count <= _columnIndex Then
                string_x = ""
            Else
                string_x = item_x.SubItems(_columnIndex).Text
            End If

            Dim string_y As String
            If item_y.SubItems.Count <= _columnIndex Then
                string_y = ""
            Else
                string_y = item_y.SubItems(_columnIndex).Text
            End If

            ' Compare them.
            Dim result As Integer
            If _sortOrder = SortOrder.Ascending Then
                ' Numbers are tested before dates, so text that parses as both, such as "2020",
                ' sorts numerically.
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    result = CDbl(string_x).CompareTo(CDbl(string_y))
                Else
                    If IsDate(string_x) And IsDate(string_y) Then
                        Dim d1 As DateTime = DateTime.Parse(string_x)
                        Dim d2 As DateTime = DateTime.Parse(string_y)
                        result = d1.CompareTo(d2)


                    Else
                        ' Pairs that are not both numbers or both dates, including an empty cell
                        ' against a number, fall back to culture-aware text order.
                        result = String.Compare(string_x, string_y)
                    End If

                End If
            Else
                If IsNumeric(string_x) And IsNumeric(string_y) Then
                    result = CDbl(string_y).CompareTo(CDbl(string_x))
                Else
                    If IsDate(string_x) And IsDate(string_y) Then
                        Dim d1 As DateTime = DateTime.Parse(string_y)
                        Dim d2 As DateTime = DateTime.Parse(string_x)
                        result = d1.CompareTo(d2)

                    Else

                        result = String.Compare(string_y, string_x)
                    End If

                    End If
            End If

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Plain text comparison on one column, defaulting to the first. It has no bounds check, so a
    ''' row with fewer subitems than the column index throws.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer
        Private _columnIndex As Integer
        Public Sub New()
            _columnIndex = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            _columnIndex = column
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return String.Compare(CType(x, ListViewItem).SubItems(_columnIndex).Text, CType(y, ListViewItem).SubItems(_columnIndex).Text)
        End Function
    End Class

    Private Structure ColumnSpec
        Public Id As Integer
        Public Index As Integer
        Public Caption As String
        Public Format As String
        Public Kind As Short
        Public Visible As Boolean
        Public Length As Integer
        Public Tag As String
    End Structure
End Class
End Namespace
