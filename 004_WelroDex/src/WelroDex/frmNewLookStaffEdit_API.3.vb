' Fills the staff edit form's drop-down lists with fixed choices. Most entries are LookupItems
' that pair display text with a numeric code. Texts come from the message string table or from
' GetItemByIndex. Each list is built in a List(Of LookupItem) and then handed to its combo box's
' item collection. The codes carry the meaning, not the list positions, and several lists store
' their codes out of display order.
Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Private Sub LoadComboBoxItems()
        Dim comboBoxItems As List(Of LookupItem)
        comboBoxItems = New List(Of LookupItem)
        ' Employment basis starts with a blank entry with code 0, so no basis is picked by
        ' default; codes 1 to 7 follow in display order.
        comboBoxItems = New LookupItem() {New LookupItem("", 0),
                                          New LookupItem(StringTable.StringTable.GetMessageText(409014), 1)}.ToList()
        comboBoxItems.AddRange({New LookupItem(StringTable.StringTable.GetMessageText(409036), 2),
                                New LookupItem(CStr(GetItemByIndex(268562)), 3)})
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(409058)), 4),
                                New LookupItem(CStr(GetItemByIndex(969404)), 5)})
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(969446)), 6),
                                New LookupItem(StringTable.StringTable.GetMessageText(969484), 7)})
        AddComboItems(GetComboItems5(GetEmploymentBasisBox(Me)), ToEntryArray(comboBoxItems))

        ' No-TFN reasons are shown in code order 4, 1, 2, 3, so the first visible entry maps to
        ' code 4. Read the selection by its code, not by SelectedIndex.
        comboBoxItems = New LookupItem() {New LookupItem(CStr(GetItemByIndex(969512)), 4),
                                          New LookupItem(CStr(GetItemByIndex(969546)), 1)}.ToList()
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(969604)), 2),
                                New LookupItem(CStr(GetItemByIndex(969654)), 3)})
        CType(GetComboItems5(cboNoTFNReason), ComboBox.ObjectCollection).AddRange(comboBoxItems.ToArray())

        ' Only one PAYG class entry is built here, so the count check below holds and the PAYG
        ' class panel is hidden. The panel stays visible only if this list gains more entries.
        comboBoxItems = New LookupItem() {New LookupItem(StringTable.StringTable.GetMessageText(969712), 0)}.ToList()
        If comboBoxItems.Count = 1 Then
            pnlPAYGClass.Visible = False
        End If
        AddComboItems(GetComboItems5(GetPaygClassCombo(Me)), comboBoxItems.ToArray())

        ' Pensioner has no blank entry, and its codes run 1 to 3 in display order.
        comboBoxItems = New LookupItem() {New LookupItem(StringTable.StringTable.GetMessageText(969730), 1),
                                          New LookupItem(CStr(GetItemByIndex(969746)), 2)}.ToList()
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(969786)), 3)})
        AddComboItems(GetComboItems5(cboPensioner), ToEntryArray(comboBoxItems))

        ' Medicare increase items are plain objects with no numeric code attached, only their
        ' text.
        AddComboItems(GetComboItems5(GetMedicareIncreaseBox(Me)), New Object() {GetItemByIndex(969864),
                                                                                 StringTable.StringTable.GetMessageText(969872),
                                                                                 GetItemByIndex(969886)})

        ' Medicare variation codes are shown in the order 2, 1, 3, so the first visible entry is
        ' code 2.
        comboBoxItems = New LookupItem() {New LookupItem(StringTable.StringTable.GetMessageText(969898), 2),
                                          New LookupItem(CStr(GetItemByIndex(969958)), 1)}.ToList()
        comboBoxItems.Add(New LookupItem(StringTable.StringTable.GetMessageText(970018), 3))
        AddComboItems(GetComboItems5(GetMedicareVariationBox(Me)), comboBoxItems.ToArray())

        ' The fund state list begins with a blank entry with code 0, then codes 2 through 9; no
        ' entry uses code 1.
        comboBoxItems = New LookupItem() {New LookupItem("", 0),
                                          New LookupItem(CStr(GetItemByIndex(371812)), 2),
                                          New LookupItem(StringTable.StringTable.GetMessageText(371774), 3)}.ToList()
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(371822)), 4),
                                New LookupItem(CStr(GetItemByIndex(371784)), 5),
                                New LookupItem(CStr(GetItemByIndex(277058)), 6)})
        comboBoxItems.AddRange({New LookupItem(CStr(GetItemByIndex(371830)), 7),
                                New LookupItem(StringTable.StringTable.GetMessageText(371794), 8),
                                New LookupItem(CStr(GetItemByIndex(371804)), 9)})
        CType(GetComboItems5(ReadFundState(Me)), ComboBox.ObjectCollection).AddRange(comboBoxItems.ToArray())
    End Sub

End Class
End Namespace
