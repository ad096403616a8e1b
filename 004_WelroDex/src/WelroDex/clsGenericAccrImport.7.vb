' Turns an XML node into delimited text, with one column for each distinct element or attribute
' path and one line for each row of values. BuildNodeText collects the paths with
' CollectNodeNames, has ParseXmlNodeRows fill a row-by-column grid that follows that list, and
' then drops empty columns and rows. It then folds continuation rows upward using AreCellsFilled
' and IsContinuationRow. Header names are written once, before the first row, and separators come
' from the string table.
Imports System.Xml

Namespace WelroDex

    Partial Public Class clsGenericAccrImport

        Private Shared Function BuildNodeText(ByVal x As XmlNode) As String
            Dim sReturn As String
            Dim alTagNames As List(Of String)
            Dim alTagOccur As List(Of List(Of String))
            Dim iCol As Integer
            Dim iRow As Integer
            Dim iClearRow As Integer
            Dim bEmpty As Boolean
            Dim iOccur As Integer
            Dim iTag As Integer
            Dim bEmptyRow As Boolean
            Dim curRow As Integer
            Dim curCol As Integer
            Dim nextCol As Integer
            Dim iLine As Integer
            Dim iHead As Integer
            Dim iVal As Integer

            ' Cell alTagOccur(row)(col) pairs with alTagNames(col), and the pruning below reads
            ' each row up to alTagNames.Count - 1, so every row needs at least that many cells.
            alTagNames = New List(Of String)
            alTagOccur = New List(Of List(Of String))

            ' get all possible tag names for the row
            Call CollectNodeNames(x, 0, "", alTagNames)

            ' get input file data
            Call ParseXmlNodeRows(x, 0, "", alTagNames, alTagOccur)

            sReturn = ""

            ' drop columns that have no value in any row
            For iCol = alTagNames.Count - 1 To 0 Step -1
                ' Columns are walked from the end so RemoveAt never shifts an index still to be
                ' visited. Each removal also hits every row, keeping the grid aligned with the
                ' names. With no rows, every column counts as empty, so the result is an empty
                ' string.
                bEmpty = True
                For iRow = 0 To alTagOccur.Count - 1
                    If alTagOccur(iRow)(iCol) <> "" Then
                        bEmpty = False
                        Exit For
                    End If
                Next

                If bEmpty Then
                    alTagNames.RemoveAt(iCol)
                    For iClearRow = 0 To alTagOccur.Count - 1
                        alTagOccur(iClearRow).RemoveAt(iCol)
                    Next
                End If
            Next

            ' drop rows that have no value in any column
            For iOccur = alTagOccur.Count - 1 To 0 Step -1
                ' Rows are also walked backward, so removing one does not skip its neighbour.
                bEmptyRow = True
                For iTag = 0 To alTagNames.Count - 1
                    If alTagOccur(iOccur)(iTag) <> "" Then
                        bEmptyRow = False
                        Exit For
                    End If
                Next

                If bEmptyRow Then
                    alTagOccur.RemoveAt(iOccur)
                End If
            Next

            ' merge continuation rows into the row above
            curRow = 0
            ' The bound keeps a following row available to merge.
            Do While curRow <= alTagOccur.Count - 2
                For curCol = 0 To alTagOccur(curRow).Count - 1
                    ' For example, take row ["A","",""] over row ["","B","C"] at curCol 0. Nothing
                    ' after column 0 is filled in the upper row, and nothing precedes column 0 in
                    ' the lower row, so if HasCellFlag agrees, the upper row becomes ["A","B","C"]
                    ' and the lower row is removed.
                    If AreCellsFilled(alTagOccur, curRow, curCol) Then
                        If IsContinuationRow(alTagOccur, curRow + 1, curCol) Then
                            For nextCol = curCol + 1 To alTagOccur(curRow + 1).Count - 1
                                alTagOccur(curRow)(nextCol) = alTagOccur(curRow + 1)(nextCol)
                            Next

                            If curRow + 1 > alTagOccur.Count - 1 Then
                                Exit For
                            End If

                            alTagOccur.RemoveAt(curRow + 1)
                        End If
                    End If

                    ' Merges can consume the last row below, so column scanning stops once no
                    ' following row is left.
                    If curRow >= alTagOccur.Count - 1 Then
                        Exit For
                    End If
                Next

                ' curRow only advances after every column has been tried, so the row that moves up
                ' after a merge is tested against the same row again.
                curRow += 1
            Loop

            ' build up output string
            For iLine = 0 To alTagOccur.Count - 1
                ' The header names are written only once, ahead of the first data line, and each
                ' name is followed by the same cell separator as the values.
                If iLine = 0 Then
                    For iHead = 0 To alTagNames.Count - 1
                        sReturn = sReturn & alTagNames(iHead) & LookupString(12144)
                    Next
                    sReturn = sReturn & LookupString(12150)
                End If

                For iVal = 0 To alTagOccur(iLine).Count - 1
                    sReturn = sReturn & alTagOccur(iLine)(iVal) & LookupString(12144)
                Next
                sReturn = sReturn & StringResources2.StringTable.GetMessageText(12150)
            Next

            BuildNodeText = sReturn

        End Function

        ''' <summary>
        ''' Returns True when cells 0 through iCols - 1 of the row are all empty, so an iCols of 0
        ''' gives True.
        ''' </summary>
        Private Shared Function AreCellsEmpty(ByVal a As Object, ByVal iRow As Integer, ByVal iCols As Integer) As Boolean
            Dim returnValue As Boolean
            Dim i1 As Integer

            returnValue = True

            For i1 = 0 To iCols - 1
                If a(iRow)(i1) <> "" Then
                    returnValue = False
                    Exit For
                End If
            Next

            AreCellsEmpty = returnValue
        End Function

        ''' <summary>
        ''' Returns True when every cell after iCol is empty, meaning the row's content ends at
        ''' iCol. The upper bound is a property of the row, read by a name taken from the string
        ''' table.
        ''' </summary>
        Private Shared Function AreCellsFilled(ByVal a As Object, ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            Dim returnValue As Boolean
            Dim i1 As Object

            returnValue = True

            For i1 = iCol + 1 To CallByName(a(iRow), StringResources2.StringTable.GetMessageText(26208), CallType.Get) - 1
                If a(iRow)(i1) <> "" Then
                    returnValue = False
                    Exit For
                End If
            Next

            AreCellsFilled = returnValue
        End Function

        Private Shared Function IsContinuationRow(ByVal a As Object, ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            ' A row continues the one above only if nothing precedes iCol and HasCellFlag agrees.
            ' AndAlso skips HasCellFlag once a leading cell has a value.
            Return AreCellsEmpty(a, iRow, iCol) AndAlso HasCellFlag(a, iRow, iCol)
        End Function

        ''' <summary>
        ''' Walks the tree in pre-order, so a node's attribute paths are listed before its own path
        ''' and parents come before children. Paths are joined with the separator from the string
        ''' table.
        ''' </summary>
        Private Shared Function CollectNodeNames(ByVal x As XmlNode, ByVal level As Integer, ByVal sTag As String, ByRef alTags As List(Of String)) As Boolean
            Dim sSubTag As String
            Dim sAttrTag As String
            Dim oAttr As Object
            Dim oChild As Object

            ' Other node types, such as text, add no name, and their children are not visited.
            If x.NodeType = XmlNodeType.Element Or x.NodeType = XmlNodeType.Document Then
                If x.Attributes IsNot Nothing Then
                    For Each oAttr In x.Attributes
                        If sTag = "" Then
                            sAttrTag = x.Name + LookupString(25222) + CallByName(oAttr, LookupString(26222), CallType.Get)
                        Else
                            sAttrTag = sTag + LookupString(25222) + x.Name + StringResources2.StringTable.GetMessageText(25222) + CallByName(oAttr, LookupString(26222), CallType.Get)
                        End If

                        ' Contains keeps the first-seen order and keeps repeated sibling paths
                        ' from adding duplicate columns.
                        If Not alTags.Contains(sAttrTag) Then
                            alTags.Add(sAttrTag)
                        End If
                    Next
                End If

                If sTag = "" Then
                    sSubTag = x.Name
                Else
                    sSubTag = sTag & LookupString(25222) & x.Name
                End If

                If Not alTags.Contains(sSubTag) Then
                    alTags.Add(sSubTag)
                End If

                For Each oChild In x.ChildNodes
                    Call CollectNodeNames(oChild, level + 1, sSubTag, alTags)
                Next
            End If

            Return True
        End Function

    End Class

End Namespace
