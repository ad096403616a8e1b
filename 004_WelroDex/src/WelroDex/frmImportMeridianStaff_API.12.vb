' Supports a staff-import form that parses quoted, delimited staff rows, pulls rows out of a
' shared staff list by location or rate, and summarises the list view's rows by category. Every
' row filter first parses the row with convertSplitString, then moves each matching row from the
' caller's list into a new list. Repeated calls therefore split one list into separate groups.
' analyzeStaff reads only the list view and writes four count labels.
#Region "Imports"

Imports System.ServiceModel
Imports Renci.SshNet
Imports WelroDex.Meridian_WebServices
Imports WelroDex.GarviDex_bll_1_0
Imports WelroDex.CustomWebService

#End Region

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Private mobjSettings As clGarviDexSettings

#End Region

#Region "Staff List View"

    Private Sub lvwStaff_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        ' Setting ListViewItemSorter makes the ListView re-sort at once, so each click sorts by
        ' the clicked column.
        lvwStaff.ListViewItemSorter = New ListViewItemComparer(e.Column)

    End Sub

#End Region

#Region "Read Staff CSV"

    ''' <summary>
    ''' Fields must each be wrapped in double quotes. Splitting on the quote puts field text at odd
    ''' indexes and separators at even ones. For "a","b","c" the split gives 7 pieces, and the
    ''' result is a, b, c.
    ''' </summary>
    Private Function convertSplitString(ByVal strString As String) As String()

        Dim strStrings(), strReturn() As String
        Dim intCount, intEnd As Integer

        strStrings = strString.Split(ControlChars.Quote)

        strReturn = Nothing

        If strStrings.Length > 0 Then

            For intCount = strStrings.Length - 1 To 0 Step -1

                ' Pieces that both start and end with message text 7064 lose their first and last
                ' character.
                If strStrings(intCount).StartsWith(StringResources2.StringTable.GetMessageText(7064)) AndAlso strStrings(intCount).EndsWith(StringResources2.StringTable.GetMessageText(7064)) Then
                    strStrings(intCount) = strStrings(intCount).Substring(1, strStrings(intCount).Length - 2)
                End If

            Next

            ' (Length - 3) / 2 is the highest index: 7 pieces gives (7 - 3) / 2 = 2, which is
            ' three slots. An empty input splits to one piece, which gives an upper bound of -1,
            ' so an empty array is returned.
            ReDim strReturn(CInt(((strStrings.Length - 3) / 2)))

            intEnd = 0

            ' Only the odd indexes 1, 3, 5 and so on are taken, which skips the separators between
            ' fields.
            For intCount = 1 To strStrings.Length - 2 Step 2

                strReturn(intEnd) = strStrings(intCount)
                intEnd = intEnd + 1

            Next

        End If

        Return strReturn

    End Function

#End Region

#Region "Get Staff From Same Location"

    Private Function getWagelochLocationStaff(ByVal lstStoreMapping As List(Of clGlobalSettings.clStoreMapping), ByRef lstStaff As List(Of String)) As List(Of String)

        Dim strStaff(), tempArray() As String
        Dim intCount, intCount2 As Integer
        Dim l As New List(Of String)

        ' The loop walks backwards so that RemoveAt does not shift the rows still to be checked.
        ' Insert(0) keeps the moved rows in their original order.
        For intCount = lstStaff.Count - 1 To 0 Step -1

            strStaff = convertSplitString(lstStaff(intCount))

            If strStaff IsNot Nothing Then
                ' Rows with too few fields to hold the index are skipped and stay in lstStaff.
                If strStaff.Length > LastMatchedIndex Then
                    For intCount2 = 0 To lstStoreMapping.Count - 1
                        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                            ' In TABS format the field holds a location, a tab, then a prefix. A
                            ' blank mapping prefix matches any prefix.
                            tempArray = strStaff(FlagIndex).Split(ControlChars.Tab)
                            If tempArray(0) = lstStoreMapping(intCount2).MeridianLocation AndAlso (lstStoreMapping(intCount2).Prefix.Trim = String.Empty OrElse tempArray(1) = lstStoreMapping(intCount2).Prefix) Then
                                l.Insert(0, lstStaff(intCount))
                                lstStaff.RemoveAt(intCount)
                                ' Exit For stops after the first matching mapping, so a row is
                                ' moved only once.
                                Exit For
                            End If
                        Else
                            If strStaff(FlagIndex) = lstStoreMapping(intCount2).MeridianLocation Then
                                l.Insert(0, lstStaff(intCount))
                                lstStaff.RemoveAt(intCount)
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

        Next

        Return l

    End Function

#End Region

#Region "Get Staff From Same Rate"

    Private Function getMeridianRate(ByVal strRate As String, ByRef lstStaff As List(Of String)) As List(Of String)

        Dim strStaff() As String
        Dim intCount As Integer
        Dim l As New List(Of String)

        ' The loop runs in reverse so RemoveAt and Insert(0) keep both lists in their original
        ' order.
        For intCount = lstStaff.Count - 1 To 0 Step -1
            strStaff = convertSplitString(lstStaff(intCount))
            If strStaff IsNot Nothing Then
                If strStaff.Length > LastMatchedIndex Then
                    ' Only rows whose field at FlagIndex equals strRate exactly are moved. All
                    ' other rows stay in lstStaff for later calls.
                    If strStaff(FlagIndex) = strRate Then
                        l.Insert(0, lstStaff(intCount))
                        lstStaff.RemoveAt(intCount)
                    End If
                End If
            End If
        Next

        Return l

    End Function

#End Region

#Region "Analyze Staff"

    Private Sub analyzeStaff()

        Dim intCreateChecked, intUpdateChecked, intDeleteChecked, intInvalidChecked As Integer
        Dim intCreateTotal, intUpdateTotal, intDeleteTotal, intInvalidTotal As Integer
        Dim intCount As Integer
        Dim strType As String

        intCreateChecked = 0
        intUpdateChecked = 0
        intDeleteChecked = 0
        intInvalidChecked = 0
        intCreateTotal = 0
        intUpdateTotal = 0
        intDeleteTotal = 0
        intInvalidTotal = 0

        ' The first pass counts every row by its text. Rows whose text matches none of the four
        ' values are not counted.
        For intCount = 0 To lvwStaff.Items.Count - 1

            strType = lvwStaff.Items(intCount).Text

            If strType = CStr(LookupByIndex(320414)) Then
                intInvalidTotal = intInvalidTotal + 1
            ElseIf strType = CStr(LookupByIndex(309928)) Then
                intCreateTotal = intCreateTotal + 1
            ElseIf strType = CStr(LookupByIndex(320362)) Then
                intUpdateTotal = intUpdateTotal + 1
            ElseIf strType = CStr(LookupByIndex(88870)) Then
                intDeleteTotal = intDeleteTotal + 1
            End If

        Next

        ' The second pass counts only the checked rows, using the same four categories.
        For intCount = 0 To lvwStaff.CheckedItems.Count - 1

            strType = lvwStaff.CheckedItems(intCount).Text

            If strType = CStr(LookupByIndex(320414)) Then
                intInvalidChecked = intInvalidChecked + 1
            ElseIf strType = StringResources2.StringTable.GetMessageText(309928) Then
                intCreateChecked = intCreateChecked + 1
            ElseIf strType = StringResources2.StringTable.GetMessageText(320362) Then
                intUpdateChecked = intUpdateChecked + 1
            ElseIf strType = CStr(LookupByIndex(88870)) Then
                intDeleteChecked = intDeleteChecked + 1
            End If

        Next

        ' Each label shows the message text 323048, then the checked count, then the separator
        ' text 72724, then the total. For example, 2 checked of 5 shows 2, the separator, then 5.
        CType(GetCreateLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(323048) & CStr(intCreateChecked) & CStr(LookupByIndex(72724)) & intCreateTotal.ToString()
        CType(GetUpdateLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(323048) & CStr(intUpdateChecked) & CStr(LookupByIndex(72724)) & intUpdateTotal.ToString()
        CType(GetDeleteLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(323048) & CStr(intDeleteChecked) & StringResources2.StringTable.GetMessageText(72724) & intDeleteTotal.ToString()
        CType(GetInvalidLabel(Me), Label).Text = StringResources2.StringTable.GetMessageText(323048) & CStr(intInvalidChecked) & CStr(LookupByIndex(72724)) & intInvalidTotal.ToString()

    End Sub

#End Region

End Class
End Namespace
