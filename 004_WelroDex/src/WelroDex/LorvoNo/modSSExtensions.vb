' Adds a staff mapping to a mapping collection only when no existing entry matches it on every key
' field, so repeated calls with the same mapping leave a single copy.
Namespace WelroDex.LorvoNo
    Public Module modSSExtensions
        Public Sub AddIfNew(ByVal ToItem As BridaToClasses.clSimpleSalonStaffMappings, ByVal ThisItem As BridaToClasses.clSimpleSalonStaffMappings.clStaffMapping)
            Dim Found As Boolean = False

            ' This is a linear scan: with an empty list the loop body never runs and the item is
            ' added, and any duplicates already in the list before the call stay there.
            For i As Integer = 0 To ToItem.Items.Count - 1
                Dim item = ToItem.Items(i)
                If item.StaffCode = ThisItem.StaffCode Then
                    If item.Sitecode = ThisItem.Sitecode Then
                        If item.CentralSiteCode = ThisItem.CentralSiteCode Then
                            If item.DomeCompanyID = ThisItem.DomeCompanyID Then
                                If item.DomeOperatorID = ThisItem.DomeOperatorID Then
                                    Found = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            If Not Found Then
                ToItem.Items.Add(ThisItem)
            End If
        End Sub
    End Module
End Namespace
