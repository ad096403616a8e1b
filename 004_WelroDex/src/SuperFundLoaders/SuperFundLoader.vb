' Builds lists of clSuperFundInfo from tables returned by Get_SportalTable, with each table and
' column name looked up through StringTable.GetMessageText. LoadSuperFundSummaries fills only
' FundRef, Name and URL, and passes each value through StripCtlChars. LoadSuperFundDetails fills
' the fuller set of fields straight from the row. GetSuperFunds only delegates to the detail
' loader. Both loaders return an empty list, not Nothing, when no table comes back.
Namespace SuperFundLoaders
Module SuperFundLoader

    Public Function LoadSuperFundSummaries() As List(Of WelroDex.Staff_OnBoarding.clSuperFundInfo)
        Dim ebUtils As New WelroDex.ebutils
        Dim SuperList As New List(Of WelroDex.Staff_OnBoarding.clSuperFundInfo)
        Dim aDsTable As DataTable = WelroDex.modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(464548))
        If aDsTable IsNot Nothing Then
            For Each aRow As DataRow In aDsTable.Rows
                Dim aSuperFund As New WelroDex.Staff_OnBoarding.clSuperFundInfo
                aSuperFund.FundRef = ebUtils.StripCtlChars(aRow.Item(StringTable.StringTable.GetMessageText(245602)))
                aSuperFund.Name = ebUtils.StripCtlChars(aRow.Item(StringTable.StringTable.GetMessageText(226400)))
                aSuperFund.URL = ebUtils.StripCtlChars(aRow.Item(StringTable.StringTable.GetMessageText(465090)))
                SuperList.Add(aSuperFund)
            Next
        End If
        Return SuperList
    End Function


    Public Function GetSuperFunds() As List(Of WelroDex.Staff_OnBoarding.clSuperFundInfo)
        Return LoadSuperFundDetails()
    End Function
    Public Function LoadSuperFundDetails() As List(Of WelroDex.Staff_OnBoarding.clSuperFundInfo)
        Dim SuperList As New List(Of WelroDex.Staff_OnBoarding.clSuperFundInfo)
        Dim aDsTable As DataTable = WelroDex.modSportal.Get_SportalTable(StringTable.StringTable.GetMessageText(465112))
        ' The row-count test changes nothing in the result, because a For Each over zero rows also
        ' leaves the list empty.
        If aDsTable IsNot Nothing AndAlso aDsTable.Rows.Count > 0 Then
            For Each aRow As DataRow In aDsTable.Rows
                Dim aSuperFund As New WelroDex.Staff_OnBoarding.clSuperFundInfo
                ' Each cell is converted implicitly to the property's type. A DBNull cell, or a
                ' non-date value for FromDate or ToDate, therefore raises a cast exception instead
                ' of being skipped.
                aSuperFund.ABN = aRow.Item(StringTable.StringTable.GetMessageText(283200))
                aSuperFund.ContributionRestrictions = aRow.Item(StringTable.StringTable.GetMessageText(466380))
                aSuperFund.FromDate = aRow.Item(StringTable.StringTable.GetMessageText(466434))
                ' FundRef and UniqueSuperIdentifier read the same column key, so the two
                ' properties always hold the same value.
                aSuperFund.FundRef = aRow.Item(StringTable.StringTable.GetMessageText(371966))
                aSuperFund.Name = aRow.Item(StringTable.StringTable.GetMessageText(466456))
                aSuperFund.ProductName = aRow.Item(StringTable.StringTable.GetMessageText(466478))
                aSuperFund.ToDate = aRow.Item(StringTable.StringTable.GetMessageText(466506))
                ' URL is not read from this table; it is set to an empty string rather than left
                ' as Nothing.
                aSuperFund.URL = ""
                aSuperFund.UniqueSuperIdentifier = aRow.Item(StringTable.StringTable.GetMessageText(371966))
                SuperList.Add(aSuperFund)
            Next
        End If
        Return SuperList
    End Function

End Module
End Namespace
