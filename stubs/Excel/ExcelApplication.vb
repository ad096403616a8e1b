' Stand-in for Microsoft Excel's automation object, the class CreateObject("Excel.Application") makes:
' the application, its open workbooks, and opening, saving and closing a workbook. Workbooks are read
' and written by ClosedXML, so only Open XML workbooks can be opened (whatever the file's extension, as Excel
' looks at the content), and SaveAs always writes an Open XML workbook whatever format number it is given.
' Only the members the program calls.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>There is no window to show: kept as set.</summary>
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>Closes every open workbook without saving.</summary>
        Public Sub Quit()
            Workbooks.CloseAll()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly _items As New List(Of Workbook)

        Public Function Open(ByVal fileName As String) As Workbook
            Dim wb As New Workbook(Me, fileName)
            _items.Add(wb)
            Return wb
        End Function

        ''' <summary>The open workbook at index, counted from 1 in the order they were opened.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
            Get
                Return _items(index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Friend Sub Remove(ByVal wb As Workbook)
            _items.Remove(wb)
        End Sub

        Friend Sub CloseAll()
            For Each wb In _items.ToArray()
                wb.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly _owner As Workbooks
        Private ReadOnly _book As XLWorkbook
        Private ReadOnly _content As IO.MemoryStream
        Private _fileName As String

        Friend Sub New(ByVal owner As Workbooks, ByVal fileName As String)
            _owner = owner
            _fileName = fileName
            ' Read from the content, not the name: ClosedXML refuses a name that doesn't end in .xlsx/.xlsm.
            _content = New IO.MemoryStream(IO.File.ReadAllBytes(fileName))
            _book = New XLWorkbook(_content)
        End Sub

        ''' <summary>Writes the workbook to fileName, which it then stands for.</summary>
        Public Sub SaveAs(ByVal fileName As String, Optional ByVal fileFormat As Object = Nothing)
            _book.SaveAs(fileName)
            _fileName = fileName
        End Sub

        ''' <summary>Closes the workbook, first saving it to its file when saveChanges is True.</summary>
        Public Sub Close(Optional ByVal saveChanges As Object = Nothing)
            If saveChanges IsNot Nothing AndAlso CBool(saveChanges) Then _book.SaveAs(_fileName)
            _book.Dispose()
            _content.Dispose()
            _owner.Remove(Me)
        End Sub
    End Class
End Namespace
