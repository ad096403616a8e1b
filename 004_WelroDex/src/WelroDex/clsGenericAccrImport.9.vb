' Turns XML files into flat tables of column names and rows, and checks whether a file can be read
' as a given import format. CollectXmlRows walks an XML tree recursively and does one of two jobs:
' while blnMergerLoaded is true it only gathers column names, otherwise it writes values into
' Rows. The fill pass needs every column it meets to be in columnnames already, because a name
' that is not found gives index -1 and the write then throws. GetC1GridFromXmlFile resets the
' shared _flexGrid before Process runs on the loaded document.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Report
Imports WelroDex.C1FlexGrid_Sorting
Imports System.Xml
Namespace WelroDex
Partial Public Class clsGenericAccrImport


#Region "Support methods used in CollectXmlRows"
  Private Shared Function CollectXmlRows(ByVal Node As XmlNode,
                                         ByVal RowGroup As String,
                                         ByVal xmlRowCount As Integer,
                                         ByRef columnnames As List(Of String),
                                         ByRef Rows As List(Of List(Of String)),
                                         ByRef blnMergerLoaded As Boolean) As Boolean
    Dim rowindex As Integer
    Dim childCount As Integer
    Dim columnIndex As Integer
    Dim valueIndex As Integer
    Dim blnRowFree As Boolean
    Dim columnName As String
    Dim newrow As List(Of String)
    Dim attr As Object
    Dim xmlnode As XmlNode

    '''Recursively traverse through each Node and Column

    If blnMergerLoaded Then
      If Node.Attributes IsNot Nothing Then
        For Each attr In Node.Attributes
          ' In the column pass, attribute columns are named from RowGroup, the node name and a
          ' property of the attribute read by name through CallByName, joined by a looked-up
          ' separator.
          columnName = CStr((RowGroup & LookupString(25222) & Node.Name & LookupString(25222)) + CallByName(attr, LookupString(26222), CallType.Get))
          If blnMergerLoaded Then
            If Not columnnames.Contains(columnName) Then
              columnnames.Add(columnName)
            End If
          End If
        Next
      End If

      ' Non-element nodes that have children add their own name as a column, once.
      If Node.NodeType <> XmlNodeType.Element Then
        If Node.ChildNodes.Count > 0 Then
          For Each xmlnode In Node.ChildNodes
            If Not columnnames.Contains(Node.Name) Then
              columnnames.Add(Node.Name)
            End If
          Next
        End If
      End If
    End If

    ' In the fill pass the first call starts with one blank row, as wide as the column list, so
    ' later writes have a row to target.
    rowindex = Rows.Count - 1
    If rowindex < 0 AndAlso Not blnMergerLoaded Then
      'Add first row
      newrow = New List(Of String)
      For i As Integer = 0 To columnnames.Count - 1
        newrow.Add("")
      Next
      Rows.Add(newrow)
    End If
    ' Each call takes the last row again, so rows added by earlier recursive calls become the
    ' write target.
    rowindex = Rows.Count - 1

    If Node.Attributes IsNot Nothing Then
      'Add attributes as columns and insert values
      For Each attr In Node.Attributes
        ' Attribute columns here leave out the RowGroup prefix, so in the fill pass the lookup
        ' only succeeds for names stored in this shorter form.
        columnName = CStr((Node.Name & Global.StringTable.StringTable.GetMessageText(25222)) + CallByName(attr, LookupString(26222), CallType.Get))
        If blnMergerLoaded Then
          If Not columnnames.Contains(columnName) Then
            columnnames.Add(columnName)
          End If
        Else
          valueIndex = columnnames.IndexOf(columnName)
          Rows(rowindex)(valueIndex) = CStr(CallByName(attr, LookupString(26234), CallType.Get))
        End If
      Next
    End If

    ' Element names become columns. In the fill pass, a non-element node with a value, such as
    ' text, writes that value into its parent's column in the current row.
    If Node.NodeType = XmlNodeType.Element Then
      If Not columnnames.Contains(Node.Name) Then
        columnnames.Add(Node.Name)
      End If
    ElseIf Not blnMergerLoaded AndAlso Node.ParentNode IsNot Nothing Then
      If Node.Value IsNot Nothing Then
        valueIndex = columnnames.IndexOf(Node.ParentNode.Name)
        Rows(rowindex)(valueIndex) = Node.Value
      End If
    End If

    ' Lets the UI process messages, since a large document can make this walk long.
    Application.DoEvents()

    childCount = 0
    For Each xmlnode In Node.ChildNodes
      childCount = childCount + 1
      ' Only the first child of each node can start a new row. With columns [a,b,c], a current row
      ' ["1","2",""] and a first child named b, index 1 already holds "2", so a blank row is
      ' added.
      If Not blnMergerLoaded And childCount = 1 Then
        If xmlnode.NodeType = XmlNodeType.Element Then
          columnIndex = columnnames.IndexOf(xmlnode.Name)
          If columnIndex >= 0 Then
            'Start a new row when the current row already holds values for these columns
            blnRowFree = True
            For i As Integer = columnIndex To columnnames.Count - 1
              If Rows(rowindex)(i) <> "" Then
                blnRowFree = False
                Exit For
              End If
            Next
            If Not blnRowFree Then
              newrow = New List(Of String)
              For j As Integer = 0 To columnnames.Count - 1
                newrow.Add("")
              Next
              Rows.Add(newrow)
            End If
          End If
        End If
      End If
      ' The result of the recursive call is ignored, because the function always returns True.
      ' xmlRowCount counts depth only.
      CollectXmlRows(xmlnode, RowGroup, xmlRowCount + 1, columnnames, Rows, blnMergerLoaded)
    Next

    Return True
  End Function
#End Region

#Region "Standard Format"

#Region "Loaders"
  ''' <summary>
  ''' Read the XML of a file
  ''' </summary>
  ''' <param name="Filename"></param>
  ''' <returns>string of source XML from file</returns>
  Public Shared Function XMLToDelim(ByVal Filename As String) As String
    Dim xmlDoc As New System.Xml.XmlDocument
    Dim sResult As String = ""

    Try
      ' With no resolver, external DTDs and entities are not fetched while loading.
      xmlDoc.XmlResolver = Nothing
      xmlDoc.Load(Filename)
      sResult = xmlDoc.OuterXml
    Catch ex As Exception
    End Try
    ' Any load failure leaves the result as an empty string, so callers cannot tell a failed load
    ' from one that returned no text.
    Return sResult
  End Function

  ''' <summary>
  ''' check for the expected format of a file
  ''' </summary>
  ''' <param name="Filename"></param>
  ''' <param name="RequiredFormat"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function ValidFileFormat(ByVal Filename As String, _
                                        ByVal RequiredFormat As eFileFormatType) As Boolean
    ' Each format passes only if the file can be read that way; any exception, or an unlisted
    ' format, gives False.
    Select Case RequiredFormat
      Case eFileFormatType.Excel
        Try
          Dim grid As New C1.Win.C1FlexGrid.C1FlexGrid
          grid.LoadExcel(Filename, C1.Win.C1FlexGrid.FileFlags.AsDisplayed)
        Catch ex As Exception
          Return False
        End Try

      Case eFileFormatType.XML
        Dim xmlDoc As New System.Xml.XmlDocument
        Try
          xmlDoc.XmlResolver = Nothing
          xmlDoc.Load(Filename)
        Catch ex As Exception
          Return False
        End Try

      Case eFileFormatType.CSV
        'csv can contain commas within text elements
        Try
          ' The whole file is read into memory and must contain the looked-up separator text at
          ' least once.
          If Not (My.Computer.FileSystem.ReadAllText(Filename)) _
              .Contains(LookupString(21468)) Then Return False
        Catch ex As Exception
          Return False
        End Try

      Case eFileFormatType.TAB
        Try
          If Not (My.Computer.FileSystem.ReadAllText(Filename)) _
              .Contains(LookupString(12144)) Then Return False
        Catch ex As Exception
          Return False
        End Try

      Case Else
        Return False
    End Select
    Return True
  End Function
  Public Shared Function GetC1GridFromXmlFile(ByVal Filename As String) As C1.Win.C1FlexGrid.C1FlexGrid
    ' The shared grid is replaced on every call, so any grid returned earlier is no longer the one
    ' this code fills.
    _flexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
    _flexGrid.Cols.Fixed = 0
    _flexGrid.Rows.Fixed = 0
    _flexGrid.Cols.Count = 0
    _flexGrid.Rows.Count = 0

    Dim xmlDoc As New System.Xml.XmlDocument
    Try
      xmlDoc.XmlResolver = Nothing
      xmlDoc.Load(Filename)
      Process(xmlDoc)
      Return _flexGrid
    Catch ex As Exception
      ' A failure while loading or in Process returns Nothing instead of a partly filled grid.
      Return Nothing
    End Try
  End Function
#End Region

#End Region
End Class
End Namespace
