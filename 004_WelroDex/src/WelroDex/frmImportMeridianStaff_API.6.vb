' Builds a delimited text report of staff records from an XML file the user picked in ofdMain, and
' returns it as one string, or an empty string on any parse or read failure. Before parsing, it
' clears the per-host, per-user import folder, then writes a timestamped copy of the source file
' and a small text file holding the access user name. For each staff element under the document's
' second top-level node, it walks that element's child records. Each record becomes one output
' line built from the staff id, a code, five tagged fields, a status date, two three-state flags
' and four quoted text values.
Imports System.Text
Imports System.Xml
Imports WelroDex.Cloud.Session
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits Form

#Region "Meridian Participant Import Procedures"
    Private Function BuildStaffImportReport() As String
        Dim returnValue As String = ""

        Dim thisUtils As New Utils
        Dim doc As New XmlDocument

        ' A load failure is reported to the user and yields an empty report, before any folder is
        ' cleared or written.
        Try
            doc.Load(ofdMain.FileName)
        Catch ex As Exception
            MessageBox.Show(Me, CStr(LookupByIndex(26248)) & ex.Message, CStr(LookupByIndex(143256)))
            Return ""
        End Try

        ' The same timestamp feeds both file names, so the copied source and the user-name file
        ' pair up by name.
        Dim currentDate As Date = Now
        Dim dateStamp As String = Format(currentDate, CStr(LookupByIndex(341280)))

        ' The whole import folder is removed permanently, not sent to the recycle bin, so files
        ' from earlier imports for this host and user are lost.
        If My.Computer.FileSystem.DirectoryExists(_comodFiles.Paths.Import(modSession.Host, modSession.Username)) Then
            My.Computer.FileSystem.DeleteDirectory(_comodFiles.Paths.Import(modSession.Host, modSession.Username), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        End If

        ' These file steps sit outside any Try, so an IO failure here goes to the caller rather
        ' than to a message box.
        My.Computer.FileSystem.CopyFile(ofdMain.FileName, _comodFiles.Paths.Import(modSession.Host, modSession.Username) & StringTable.StringTable.GetMessageText(17466) & dateStamp & StringTable.StringTable.GetMessageText(341324) & Format(currentDate, StringTable.StringTable.GetMessageText(135412)), True)

        My.Computer.FileSystem.WriteAllText(_comodFiles.Paths.Import(modSession.Host, modSession.Username) & CStr(LookupByIndex(17466)) & dateStamp & CStr(LookupByIndex(341346)) & Format(currentDate, StringTable.StringTable.GetMessageText(135412)), CStr(LookupByIndex(341360)) & _comodFiles.Access.UserName, False, Encoding.ASCII)

        Try
            returnValue = CStr(LookupByIndex(341398))

            Dim fieldTags() As String = { _
                StringTable.StringTable.GetMessageText(26678), _
                StringTable.StringTable.GetMessageText(25432), _
                StringTable.StringTable.GetMessageText(26706), _
                StringTable.StringTable.GetMessageText(26730), _
                CStr(LookupByIndex(26750))}

            ' The loops start at 1, so the first child of the root and the first child of each
            ' staff node are skipped. A child that is not an XmlElement, or a staff node lacking
            ' the id tag, throws. The Catch below then discards the whole report built so far.
            For staffIndex As Integer = 1 To doc.ChildNodes.Item(1).ChildNodes.Count - 1

                Dim staffId As String = CType(doc.ChildNodes.Item(1).ChildNodes(staffIndex), XmlElement).GetElementsByTagName(CStr(LookupByIndex(26774))).Item(0).InnerText
                Dim staffNode As XmlNode = doc.ChildNodes(1).ChildNodes.Item(staffIndex)

                For recordIndex As Integer = 1 To staffNode.ChildNodes.Count - 1
                    Dim recordElement As XmlElement = CType(staffNode.ChildNodes(recordIndex), XmlElement)

                    Dim codeNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(26790)))
                    Dim code As String = ""
                    If codeNodes.Count > 0 Then
                        ' Entry 7064 is stripped from the code because the same entry wraps each
                        ' value in recordLine.
                        code = Replace(codeNodes(0).InnerText, StringTable.StringTable.GetMessageText(7064), "")
                    End If

                    Dim recordLine As String = CStr(LookupByIndex(7064)) & staffId & CStr(LookupByIndex(12144)) & code & StringTable.StringTable.GetMessageText(7064)

                    ' Each of the five tags adds an entry 26814 separator and its value. A missing
                    ' tag still adds the separator with an empty value, so the column count stays
                    ' fixed.
                    For fieldIndex As Integer = 0 To fieldTags.Length - 1
                        Dim fieldNodes As XmlNodeList = recordElement.GetElementsByTagName(fieldTags(fieldIndex))
                        Dim fieldValue As String = ""
                        If fieldNodes.Count > 0 Then
                            fieldValue = Replace(fieldNodes.Item(0).InnerText, StringTable.StringTable.GetMessageText(7064), "")
                        End If
                        recordLine = recordLine & StringTable.StringTable.GetMessageText(26814) & fieldValue & CStr(LookupByIndex(7064))
                    Next

                    Dim statusNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(26822)))
                    ' Only when the status text matches entry 26854 is a date written. The
                    ' record's own date is used when present. Otherwise yesterday's date, relative
                    ' to Now, is formatted with entry 12760.
                    If statusNodes.Count > 0 AndAlso statusNodes.Item(0).InnerText = CStr(LookupByIndex(26854)) Then
                        Dim dateNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(341684)))
                        If dateNodes.Count > 0 Then
                            Dim dateValue As String = dateNodes.Item(0).InnerText
                            returnValue = returnValue & StringTable.StringTable.GetMessageText(4824) & recordLine & CStr(LookupByIndex(26878)) & dateValue & CStr(LookupByIndex(7064))
                        Else
                            returnValue = returnValue & CStr(LookupByIndex(4824)) & recordLine & CStr(LookupByIndex(26878)) & Format(Now.AddDays(-1), StringTable.StringTable.GetMessageText(12760)) & CStr(LookupByIndex(7064))
                        End If
                    Else
                        returnValue = returnValue & StringTable.StringTable.GetMessageText(4824) & recordLine & CStr(LookupByIndex(26892))
                    End If

                    Dim eventValue As String = ""
                    Dim eventNodes As XmlNodeList = recordElement.GetElementsByTagName(StringTable.StringTable.GetMessageText(26908))
                    If eventNodes.Count > 0 Then
                        eventValue = eventNodes.Item(0).InnerText
                    End If

                    ' Each flag has three states. If the tag is missing or holds any other text,
                    ' Set stays False and entry 4832 is written. If it equals entry 12138, Set is
                    ' True and Default stays True, so 12138 is written. If it equals entry 12132,
                    ' Default becomes False, so 12132 is written.
                    Dim firstFlagDefault As Boolean = True
                    Dim firstFlagSet As Boolean = False
                    Dim firstFlagNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(26930)))
                    If firstFlagNodes.Count > 0 Then
                        Dim firstFlagValue As String = firstFlagNodes.Item(0).InnerText
                        If firstFlagValue = CStr(LookupByIndex(12138)) Then
                            firstFlagSet = True
                        ElseIf firstFlagValue = CStr(LookupByIndex(12132)) Then
                            firstFlagDefault = False
                            firstFlagSet = True
                        End If
                    End If

                    Dim secondFlagDefault As Boolean = True
                    Dim secondFlagSet As Boolean = False
                    Dim secondFlagNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(26958)))
                    If secondFlagNodes.Count > 0 Then
                        Dim secondFlagValue As String = secondFlagNodes.Item(0).InnerText
                        If secondFlagValue = CStr(LookupByIndex(12138)) Then
                            secondFlagSet = True
                        ElseIf secondFlagValue = CStr(LookupByIndex(12132)) Then
                            secondFlagDefault = False
                            secondFlagSet = True
                        End If
                    End If

                    Dim noteValue As String = ""
                    Dim noteNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(26986)))
                    If noteNodes.Count > 0 Then
                        noteValue = noteNodes(0).InnerText
                    End If

                    Dim startValue As String = ""
                    ' rangeNodes is reused for the end tag below. Each lookup takes only the first
                    ' matching element, wherever it is nested in the record.
                    Dim rangeNodes As XmlNodeList = recordElement.GetElementsByTagName(CStr(LookupByIndex(27008)))
                    If rangeNodes.Count > 0 Then
                        startValue = rangeNodes(0).InnerText
                    End If

                    Dim endValue As String = ""
                    rangeNodes = recordElement.GetElementsByTagName(CStr(LookupByIndex(27024)))
                    If rangeNodes.Count > 0 Then
                        endValue = rangeNodes.Item(0).InnerText
                    End If

                    ' The two flag outputs are joined with no separator between them. A record
                    ' with only the first flag set to entry 12132 therefore yields 12132 followed
                    ' by 4832.
                    returnValue = returnValue & CStr(LookupByIndex(26814)) & CStr(If(firstFlagSet, If(firstFlagDefault, LookupByIndex(12138), StringTable.StringTable.GetMessageText(12132)), LookupByIndex(4832)))
                    returnValue = returnValue & CStr(If(secondFlagSet, If(secondFlagDefault, LookupByIndex(12138), LookupByIndex(12132)), LookupByIndex(4832)))
                    ' The event, note, start and end values pass through DoubleQuote. They are
                    ' joined by entry 21468 and are not stripped of entry 7064 like the earlier
                    ' fields.
                    returnValue = returnValue & CStr(LookupByIndex(27042)) & CStr(DoubleQuote(thisUtils, eventValue)) & CStr(LookupByIndex(21468)) & CStr(DoubleQuote(thisUtils, noteValue))
                    returnValue = returnValue & CStr(LookupByIndex(21468)) & CStr(DoubleQuote(thisUtils, startValue)) & CStr(LookupByIndex(21468)) & CStr(DoubleQuote(thisUtils, endValue))
                Next

                staffNode = Nothing
            Next

        Catch ex As Exception
            ' Any failure while building the report drops the partial result and returns an empty
            ' string. The archived copy and the user-name file written above remain.
            MessageBox.Show(Me, StringTable.StringTable.GetMessageText(27088) & ex.Message, StringTable.StringTable.GetMessageText(143256))
            Return ""
        End Try

        Return returnValue
    End Function
#End Region


End Class
End Namespace
