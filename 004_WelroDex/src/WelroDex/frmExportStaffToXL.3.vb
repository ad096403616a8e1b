' Describes the staff export fields in one delimited list and derives everything else from it: the
' columns of an in-memory DataTable, the friendly names and number formats used for output, and a
' checkbox grid where the user picks which fields to show. Each entry has the form friendly
' name~field name~type~format, and every helper rebuilds the list by calling FieldList.
' LoadFieldsToDisplay must fill grdFields before ShowOnReport is asked, because the lookup relies
' on the column names set there.
Imports System.Data.OleDb
Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilt by MakeDatatable with one column per FieldList entry and no rows.
    ''' </summary>
    Private _staffTable As DataTable

    Function MakeDatatable() As Boolean
        Dim strFields() As String
        Dim strFriendlyname As String
        Dim strDatatype As String

        strFields = FieldList()
        _staffTable = New DataTable

        With _staffTable
            .Clear()
            .Rows.Clear()
            .Columns.Clear()
            For i As Integer = 0 To strFields.Length - 1
                ' The third part is the type token, not a friendly name;
                ' "Ordinary~ORDINARY~Float~.00" gives a Double column named ORDINARY.
                strFriendlyname = strFields(i).Split("~")(2)
                Dim dc As New DataColumn
                dc.ColumnName = strFields(i).Split("~")(1)
                strDatatype = strFriendlyname.ToUpper
                ' Both sides are upper-cased, so matching ignores case; Integer maps to Integer,
                ' Float to Double, and Char or any other token to String.
                If strDatatype = "Integer".ToUpper Then
                    dc.DataType = GetType(Integer)
                ElseIf strDatatype = "Float".ToUpper Then
                    dc.DataType = GetType(Double)
                ElseIf strDatatype = "Char".ToUpper Then
                    dc.DataType = GetType(String)
                Else
                    dc.DataType = GetType(String)
                End If
                .Columns.Add(dc)
            Next
        End With

        ' Always returns True; no failure is reported.
        Return True
    End Function

    Public Function ShowOnReport(ByVal Fieldname As String) As Boolean
        Dim intIndex As Integer
        Dim flxFields As C1.Win.C1FlexGrid.C1FlexGrid
        Dim blnTickedForDisplay As Boolean

        intIndex = 0
        blnTickedForDisplay = True

        flxFields = grdFields
        ' Searches from row 1 to skip the header row, matching the whole Fieldname cell without
        ' case sensitivity and without wrapping; a miss gives a negative index.
        intIndex = flxFields.FindRow(Fieldname, 1, flxFields.Cols("Fieldname").Index, False, True, False)

        ' A field not found in the grid keeps the default True and is treated as shown.
        If intIndex >= 0 Then
            blnTickedForDisplay = CBool(flxFields(intIndex, "Display"))
        End If

        flxFields = Nothing

        Return blnTickedForDisplay

    End Function


    Public Function FriendlyName(ByVal FieldName As String) As String
        Dim strFriendlyname As String = FieldName

        Dim strFields2() As String
        strFields2 = FieldList()
        ' There is no early exit, so if several entries matched, the last would win; an unknown
        ' name is returned unchanged.
        For i As Integer = 0 To strFields2.Length - 1

            If strFields2(i).Split("~")(1).ToUpper = FieldName.ToUpper Then
                strFriendlyname = strFields2(i).Split("~")(0)
            End If
        Next
        Return strFriendlyname
    End Function

    Public Function FieldListFormat(ByVal Fieldname As String) As String
        Dim strFields() As String
        Dim strFormat As String = ""

        strFields = FieldList()
        For i As Integer = 0 To strFields.Length - 1
            If strFields(i).Split("~")(1).ToUpper = Fieldname.ToUpper Then
                ' Entries with only three parts, such as All Fields, have no format, so the result
                ' stays empty and the search goes on past that match.
                If strFields(i).Split("~").Length > 3 Then
                    strFormat = strFields(i).Split("~")(3)
                    Exit For
                End If
            End If
        Next

        Return strFormat
    End Function

    Function FieldList() As String()
        Dim strFields As String = ""
        Dim data() As String

        ' Entries are joined with commas and split at the end, so no part of an entry may contain
        ' a comma, and no part may contain a tilde.
        strFields += "Work Pattern 1 Name~WORK_PATTERN_1_NAME~Char~NLR,"
        strFields += "Work Pattern 2 Name~WORK_PATTERN_2_NAME~Char~NLR,"
        strFields += "Work Pattern 3 Name~WORK_PATTERN_3_NAME~Char~NLR,"
        strFields += "Work Pattern 4 Name~WORK_PATTERN_4_NAME~Char~NLR,"
        strFields += "Work Pattern 5 Name~WORK_PATTERN_5_NAME~Char~NLR,"
        strFields += "Ordinary~ORDINARY~Float~.00,"
        strFields += "NESBPAY Pay Type~NESBPAY_PAY_TYPE~Integer~0,"
        strFields += "NMIT Pay Type 1~NMIT_PAY_TYPE_1~Integer~0,"
        strFields += "NMIT Pay Type 2~NMIT_PAY_TYPE_2~Integer~0,"
        strFields += "NMIT Pay Type 3~NMIT_PAY_TYPE_3~Integer~0,"
        strFields += "Default Group Description~DEFAULT_GROUP_DESCRIPTION~Char~.00,"

        ' The three rate fields are included only when the user holds SEE_FINANCIALS, so the grid,
        ' the table and the lookups all omit them otherwise.
        If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            'Did this to test if user had permissions to see pay...check everything that involves the RATE/Pay
            strFields += "Department Rate~DEPARTMENT_RATE~Float~.00,"
            strFields += "Edited Rate~EDITED_RATE~Float~.00,"
            strFields += "NESBPAY Rate~NESBPAY_RATE~Float~.00,"
        End If

        strFields += "Default Wage Group No~DEFAULT_WAGEGROUP_NO~Integer~0,"
        strFields += "Pay Category~PAY_CATEGORY~Integer~0,"
        strFields += "Financial Category~FINANCIAL_CATEGORY~Integer~0,"
        ' The last entry has no trailing comma, so Split yields no empty element; it also has no
        ' format part.
        strFields += "All Fields~ALL_FIELDS~Char"

        data = Split(strFields, ",")

        Return data

    End Function

    Public Sub LoadFieldsToDisplay()
        Dim strFields() As String
        Dim flxFields As C1.Win.C1FlexGrid.C1FlexGrid
        Dim intNext As Integer

        strFields = FieldList()

        flxFields = grdFields

        ' Keeps only the header row, so repeated calls do not duplicate the fields.
        flxFields.Rows.Count = 1

        'Show the columns
        flxFields.Cols.Count = 3
        flxFields.Cols.Fixed = 0

        flxFields.Cols(0).Caption = "Display"
        flxFields.Cols(0).Name = "Display"
        flxFields.Cols(1).Caption = "Description"
        flxFields.Cols(1).Name = "FriendlyName"
        flxFields.Cols(2).Caption = "Fieldname"
        flxFields.Cols(2).Name = "Fieldname"

        ' A Boolean Display column shows as a checkbox that the user can untick.
        flxFields.Cols(0).DataType = GetType(Boolean)
        flxFields.Cols(1).DataType = GetType(String)

        'Show the data...Fieldname, Friendly name
        For intNext = 0 To strFields.Length - 1
            flxFields.AddItem("")
            ' Every field starts ticked for display.
            flxFields(flxFields.Rows.Count - 1, "Display") = True
            flxFields(flxFields.Rows.Count - 1, "FriendlyName") = strFields(intNext).Split("~")(0)
            flxFields(flxFields.Rows.Count - 1, "Fieldname") = strFields(intNext).Split("~")(1)
        Next

        ' The field name is hidden from the user but is still the column ShowOnReport searches.
        flxFields.Cols(2).Visible = False

        flxFields.AutoSizeCols()

        flxFields = Nothing

    End Sub
End Class

End Namespace
