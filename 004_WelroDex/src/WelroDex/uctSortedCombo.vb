' A combo box control that keeps a parallel list of entries, each pairing a display string with a
' sort value and a key, so items can be sorted as strings, integers or dates and selected or
' removed by key. Add, Insert and RefreshAndSort write to the internal SortedItemList first and
' then rebuild the combo's items from it in the same order, so position i in the list is position
' i in the combo; key and index lookups rely on that match. Public selection methods can pass
' DoNotFireEvent, which sets a flag that the combo's own SelectedIndexChanged handler checks
' before raising this control's event. Sorting uses List.Sort with a comparer built from the
' current sort type and the SortReverse flag.
Namespace WelroDex
''' <summary>
''' DefaultMember names the Default Property Item below, so indexing the control reads or sets the
''' selected index.
''' </summary>
<System.ComponentModel.DefaultEvent("SelectedIndexChanged")> _
<System.ComponentModel.Designer(GetType(Global.SnapLineDesign2.SnapLineDesigner))> _
<System.Reflection.DefaultMember("Item")> _
Public Class uctSortedCombo

#Region " Control Methods "

    Public Sub New()
        MyBase.New()

        'This call is required for the Windows Form Designer.
        InitializeComponent()

        ' Entries sort as strings until SortType is set; the SortType setter replaces this list
        ' rather than changing it in place.
        Me.mSorter = New SortedItemList(SortTypes.STRING_SORT)

        'Resize to default size
        Me.cboMain.Width = Me.Width
    End Sub

#End Region

#Region " Variables "
    ''' <summary>
    ''' Holds every entry, including any added with NoUpdate that the combo does not show yet;
    ''' outside such batches its order is the combo's item order, so one index addresses both.
    ''' </summary>
    Private mSorter As SortedItemList

    ''' <summary>
    ''' Passed to every Sort as the reverse flag; setting SortReverse stores it without reordering
    ''' anything.
    ''' </summary>
    Private mbReverse As Boolean
    ''' <summary>
    ''' True only while a programmatic selection change is under way, so
    ''' cboMain_SelectedIndexChanged swallows the event; each setter resets it to False straight
    ''' afterwards.
    ''' </summary>
    Private mbIgnoreChange As Boolean


#End Region

#Region " Public Properties "
    ReadOnly Property Count() As Integer
        Get
            ' Counts the internal list, so entries added with NoUpdate are counted before they
            ' appear in the combo.
            Return Me.mSorter.Count
        End Get
    End Property

    Sub Clear()
        ' Both lists are emptied together so indexes stay aligned; the sort type and reverse flag
        ' are kept.
        Me.mSorter.Clear()
        Me.cboMain.Items.Clear()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return Me.cboMain.Text
        End Get
        Set(ByVal Value As String)
            Me.cboMain.Text = Value
        End Set
    End Property

    Public Property SortReverse() As Boolean
        Get
            Return Me.mbReverse
        End Get
        Set(ByVal Value As Boolean)
            Me.mbReverse = Value
        End Set
    End Property

    ''' <summary>
    ''' NO_SORT makes SortedItemList.Sort return at once, leaving entries in the order they were
    ''' added or inserted.
    ''' </summary>
    Public Enum SortTypes As Integer
        NO_SORT = 0
        STRING_SORT = 1
        INTEGER_SORT = 2
        DATE_SORT = 3
    End Enum

    ''' <summary>
    ''' Toggles the sorting mode in our internal SortedItemList; with SortTypes.NO_SORT the items keep the order in which they were added
    ''' </summary>
    Public Property SortType() As SortTypes
        Get
            Return Me.mSorter.GetSortType()
        End Get
        Set(ByVal Value As SortTypes)
            ' Any assignment replaces the list with a new one holding the same entries in the same
            ' order; the new sort type applies from the next sorting Add or RefreshAndSort.
            Dim loOld As SortedItemList = Me.mSorter
            Me.mSorter = New SortedItemList(Value)
            Me.mSorter.AddRange(loOld)
        End Set
    End Property

    Public Sub SelectFirstItem(Optional ByVal DoNotFireEvent As Boolean = False)
        Me.mbIgnoreChange = DoNotFireEvent
        ' On an empty combo nothing is selected and the flag is simply reset.
        If Me.cboMain.Items.Count > 0 Then
            Me.cboMain.SelectedIndex = 0
        End If
        Me.mbIgnoreChange = False
    End Sub

    Public Sub SelectByKey(ByVal KeyValue As Object, Optional ByVal SelectFirstItemIfNotFound As Boolean = False, Optional ByVal DoNotFireEvent As Boolean = False)
        ' The key's position in the internal list is used directly as the combo index, which works
        ' because the combo is rebuilt in list order. Only the first matching entry is found; if
        ' none matches and SelectFirstItemIfNotFound is False, the current selection is left as it
        ' is.
        Dim liIndex As Integer = Me.mSorter.IndexOf(KeyValue)

        Me.mbIgnoreChange = DoNotFireEvent
        If liIndex <> -1 Then
            Me.cboMain.SelectedIndex = liIndex
        ElseIf SelectFirstItemIfNotFound Then
            If Me.cboMain.Items.Count > 0 Then
                Me.cboMain.SelectedIndex = 0
            End If
        End If
        Me.mbIgnoreChange = False
    End Sub

    ''' <summary>
    ''' Selects the Combo index by Value, the displayed value, instead of KeyValue; this method gracefully handles ComboBox items with nothing 
    ''' selectable, and also handles multiple values that are identical--the first match is always selected.
    ''' </summary>
    Public Sub SelectByDisplayString(ByVal Value As String, Optional ByVal SelectFirstItemIfNotFound As Boolean = False, Optional ByVal DoNotFireEvent As Boolean = False)
        Me.mbIgnoreChange = DoNotFireEvent

        Dim liIndex As Integer = -1

        Dim liMax As Integer = Me.cboMain.Items.Count - 1
        Dim liCTR As Integer = 0

        Do Until liCTR > liMax
            ' Compares the combo's own items, not the internal list, and stops at the first match,
            ' so with two entries both shown as "Red" the lower index is selected.
            If Me.cboMain.Items(liCTR) = Value Then
                Me.cboMain.SelectedIndex = liCTR
                liIndex = liCTR
                Exit Do
            End If

            liCTR += 1
        Loop

        ' With no match and no fallback the existing selection is untouched; with the fallback, an
        ' empty combo still selects nothing.
        If liIndex = -1 Then
            If SelectFirstItemIfNotFound AndAlso Me.cboMain.Items.Count > 0 Then
                Me.cboMain.SelectedIndex = 0
            End If
        End If

        Me.mbIgnoreChange = False
    End Sub

    Public Sub RemoveByKey(ByVal KeyValue As Object)
        Dim liIndex As Integer = Me.mSorter.IndexOf(KeyValue)

        ' The same index is removed from both lists, keeping them aligned; an unknown key does
        ' nothing.
        If liIndex <> -1 Then
            Me.mSorter.RemoveAt(liIndex)
            Me.cboMain.Items.RemoveAt(liIndex)
        End If
    End Sub

    Public Sub RemoveSelectedItem()
        If Me.cboMain.SelectedIndex <> -1 Then
            ' The internal entry goes first; the combo's SelectedIndex still holds the old value
            ' here, so the next RemoveAt hits the same position. mbIgnoreChange is not set, so any
            ' selection change the removal causes is passed on as this control's
            ' SelectedIndexChanged.
            Me.mSorter.RemoveAt(Me.cboMain.SelectedIndex)
            Me.cboMain.Items.RemoveAt(Me.cboMain.SelectedIndex)
        End If
    End Sub

    Public Overloads Function Contains(ByVal DisplayValue As String) As Boolean
        Dim liMax As Integer = Me.mSorter.Count - 1
        Dim liCTR As Integer = 0

        Do Until liCTR > liMax
            ' Searches the internal list, so display strings added with NoUpdate are found before
            ' they are shown; matching is exact VB string equality and stops at the first hit.
            If Me.mSorter(liCTR).DisplayValue = DisplayValue Then
                Return True
            End If

            liCTR += 1
        Loop

        Return False
    End Function

    Public Sub Add(ByVal SortValue As Object, ByVal DisplayValue As String, ByVal KeyValue As Object, Optional ByVal NoUpdate As Boolean = False)
        Dim lSortType As SortTypes = CType(Me.mSorter.GetSortType(), SortTypes)
        Dim liMax As Integer
        Dim liCTR As Integer

        ' For integer and date sorts SortValue is test-converted only so a bad value fails here,
        ' with error number vbObjectError + 1, rather than later inside the comparer. For example
        ' "12" passes an integer sort and "abc" raises; string and unsorted lists accept anything.
        Select Case lSortType
            Case SortTypes.INTEGER_SORT
                Try
                    Dim lnValue As Integer = CInt(SortValue)
                Catch ex As Exception
                    Err.Raise(vbObjectError + 1, , "Invalid SortValue: " & SortValue & " (Integer expected)")
                End Try
            Case SortTypes.DATE_SORT
                Try
                    Dim ldValue As Date = CDate(SortValue)
                Catch ex As Exception
                    Err.Raise(vbObjectError + 1, , "Invalid SortValue: " & SortValue & " (Date expected)")
                End Try
        End Select

        Me.mSorter.Add(SortValue, DisplayValue, KeyValue)
        ' With NoUpdate True the entry only joins the internal list, so a batch can be added this
        ' way and shown by one RefreshAndSort instead of a sort and full refill per entry.
        If NoUpdate = False Then
            Me.mSorter.Sort(Me.mbReverse)
            ' The combo is cleared and refilled from the sorted list so its order matches again; a
            ' previous selection is not restored afterwards.
            Me.cboMain.Items.Clear()
            liMax = Me.mSorter.Count - 1
            liCTR = 0

            Do Until liCTR > liMax
                Me.cboMain.Items.Add(Me.mSorter(liCTR).DisplayValue)
                liCTR += 1
            Loop
        End If
    End Sub

    Public Sub RefreshAndSort()
        Dim liMax As Integer
        Dim liCTR As Integer

        ' Sorts with the current SortType and SortReverse, then rebuilds the combo; this is the
        ' step that shows NoUpdate entries and applies a changed SortType or SortReverse.
        Me.mSorter.Sort(Me.mbReverse)
        Me.cboMain.Items.Clear()
        liMax = Me.mSorter.Count - 1
        liCTR = 0

        Do Until liCTR > liMax
            Me.cboMain.Items.Add(Me.mSorter(liCTR).DisplayValue)
            liCTR += 1
        Loop
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal SortValue As Object, ByVal DisplayValue As String, ByVal KeyValue As Object)
        Dim lSortType As SortTypes = CType(Me.mSorter.GetSortType(), SortTypes)
        Dim liMax As Integer
        Dim liCTR As Integer

        Select Case lSortType
            Case SortTypes.INTEGER_SORT
                Try
                    Dim lnValue As Integer = CInt(SortValue)
                Catch ex As Exception
                    Err.Raise(vbObjectError + 1, , "Invalid SortValue: " & SortValue & " (Integer expected)")
                End Try
            Case SortTypes.DATE_SORT
                Try
                    Dim ldValue As Date = CDate(SortValue)
                Catch ex As Exception
                    Err.Raise(vbObjectError + 1, , "Invalid SortValue: " & SortValue & " (Date expected)")
                End Try
        End Select

        ' The entry goes in at Index as given and is not sorted, so it keeps that place only until
        ' the next sorting Add or RefreshAndSort, unless SortType is NO_SORT. List.Insert accepts
        ' 0 through Count and throws outside that range.
        Me.mSorter.Insert(Index, CObj(SortValue), DisplayValue, CObj(KeyValue))
        ' Unlike Add, the combo is always rebuilt here, which also brings in any entries still
        ' pending from NoUpdate adds.
        Me.cboMain.Items.Clear()
        liMax = Me.mSorter.Count - 1
        liCTR = 0

        Do Until liCTR > liMax
            Me.cboMain.Items.Add(Me.mSorter(liCTR).DisplayValue)
            liCTR += 1
        Loop
    End Sub

    ReadOnly Property SelectedKey() As Object
        Get
            ' -1 means no selection, so Nothing is returned rather than indexing the list.
            If Me.cboMain.SelectedIndex = -1 Then
                Return Nothing
            Else
                Return Me.mSorter.Item(Me.cboMain.SelectedIndex).KeyValue
            End If
        End Get
    End Property

    Public Sub SelectNothing(Optional ByVal DoNotFireEvent As Boolean = False)
        'The no-selection index is -1
        Me.mbIgnoreChange = DoNotFireEvent
        Me.cboMain.SelectedIndex = -1
        Me.mbIgnoreChange = False
    End Sub


    Property SelectedIndex(Optional ByVal DoNotFireEvent As Boolean = False) As Integer
        Get
            ' DoNotFireEvent only matters when setting; the getter ignores it.
            Return Me.cboMain.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            Me.mbIgnoreChange = DoNotFireEvent
            Me.cboMain.SelectedIndex = Value
            Me.mbIgnoreChange = False
        End Set
    End Property

    ''' <summary>
    ''' The selected index, read or set by indexing the control: cbo(False) reads it, and
    ''' cbo(True) = 2 selects without raising SelectedIndexChanged, as SelectedIndex does.
    ''' </summary>
    Default Property Item(ByVal DoNotFireEvent As Boolean) As Integer
        Get
            Return SelectedIndex(DoNotFireEvent)
        End Get
        Set(ByVal Value As Integer)
            SelectedIndex(DoNotFireEvent) = Value
        End Set
    End Property

    ReadOnly Property KeyValue(ByVal Index As Integer) As Object
        Get
            ' Only the upper bound is checked: an Index past the end gives Nothing, while a
            ' negative Index reaches the List indexer, which throws.
            If Index >= Me.mSorter.Count Then
                Return Nothing
            End If

            Return Me.mSorter(Index).KeyValue
        End Get
    End Property

    ReadOnly Property SortValue(ByVal Index As Integer) As Object
        Get
            ' Same bounds rule as KeyValue: past the end gives Nothing.
            If Index >= Me.mSorter.Count Then
                Return Nothing
            End If

            Return Me.mSorter(Index).SortValue
        End Get
    End Property

    Public Function ContainsKey(ByVal KeyValue As Object) As Boolean
        ' Matching here differs from IndexOf, which SelectByKey and RemoveByKey use: non-string
        ' keys go through Object.Equals, so a stored Integer 5 and a Long 5 are equal under = but
        ' not here.
        Return Me.mSorter.Contains(KeyValue)
    End Function


#End Region

#Region " Public Events "

    ''' <summary>
    ''' Carries only the sender, with no EventArgs; raised from cboMain_SelectedIndexChanged when
    ''' mbIgnoreChange is False.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object)

#End Region

#Region " Component Events "

    Private Sub uctSortedCombo_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.BackColorChanged
        Try
            ' Any exception from passing the colour to the inner combo is swallowed so the
            ' control's own colour change still stands.
            Me.cboMain.BackColor = Me.BackColor
        Catch
        End Try
    End Sub

    Private Sub uctSortedCombo_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
        Me.cboMain.Font = Me.Font
    End Sub

    Private Sub uctSortedCombo_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ForeColorChanged
        Me.cboMain.ForeColor = Me.ForeColor
    End Sub

    Private Sub uctSortedCombo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Only the width follows the control; the combo's height is left to the combo.
        Me.cboMain.Width = Me.Width
    End Sub

    Private Sub cboMain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMain.SelectedIndexChanged
        ' Suppressed while a method called with DoNotFireEvent True is changing the selection.
        If Not Me.mbIgnoreChange Then
            RaiseEvent SelectedIndexChanged(Me)
        End If
    End Sub

#End Region

#Region " Private Classes "

    ''' <summary>
    ''' One entry: SortValue drives ordering, DisplayValue is the text shown in the combo, and
    ''' KeyValue identifies the entry for lookup and removal.
    ''' </summary>
    Private Class SortedItem
        Public SortValue As Object
        Public DisplayValue As String
        Public KeyValue As Object
    End Class

    Partial Private Class SortedItemList
        Inherits List(Of SortedItem)

        ''' <summary>
        ''' Fixed at construction with no setter, so changing the sort type means building a new
        ''' list.
        ''' </summary>
        Private mSortType As SortTypes

        Public Sub New(ByVal SortType As SortTypes)
            Me.mSortType = SortType
        End Sub

        Public Function GetSortType() As SortTypes
            Return Me.mSortType
        End Function

        Public Overloads Sub Sort(ByVal Reverse As Boolean)
            ' NO_SORT skips sorting entirely, so Reverse is ignored and insertion order stays.
            If Me.GetSortType() = SortTypes.NO_SORT Then
                Exit Sub
            End If

            ' List.Sort is not stable, so entries with equal sort values may change places
            ' relative to each other.
            MyBase.Sort(New ItemComparer(Me.mSortType, Reverse))
        End Sub

        ''' <summary>
        ''' Wraps the three values in a new SortedItem and appends it; no sorting happens here.
        ''' </summary>
        Public Overloads Function Add(ByVal SortValue As Object, ByVal DisplayValue As String, ByVal KeyValue As Object) As SortedItem
            Dim loItem As New SortedItem()

            loItem.SortValue = SortValue
            loItem.DisplayValue = DisplayValue
            loItem.KeyValue = KeyValue
            MyBase.Add(loItem)

            Return loItem
        End Function

        Public Overloads Function Insert(ByVal Index As Integer, ByVal SortValue As Object, ByVal DisplayValue As String, ByVal KeyValue As Object) As SortedItem
            Dim loItem As New SortedItem()

            loItem.SortValue = SortValue
            loItem.DisplayValue = DisplayValue
            loItem.KeyValue = KeyValue
            MyBase.Insert(Index, loItem)

            Return loItem
        End Function

        Public Overloads Function IndexOf(ByVal KeyValue As Object) As Integer
            Dim liMax As Integer = Me.Count - 1
            Dim liCTR As Integer = 0

            Do Until liCTR > liMax
                ' Is matches the same object or two Nothing keys; = then compares by value with
                ' late binding, so a stored boxed 5 is found by a separately boxed 5. The first
                ' match from index 0 is returned.
                If MyBase.Item(liCTR).KeyValue Is KeyValue OrElse MyBase.Item(liCTR).KeyValue = KeyValue Then
                    Return liCTR
                End If

                liCTR += 1
            Loop

            Return -1
        End Function

        Public Overloads Function Contains(ByVal KeyValue As Object) As Boolean
            Dim liMax As Integer = Me.Count - 1
            Dim liCTR As Integer = 0

            Do Until liCTR > liMax
                ' String keys compare by value. Any other key matches through Object.Equals, so an
                ' equal number in a different box is found here, as in IndexOf.
                If TypeOf KeyValue Is String Then
                    If MyBase.Item(liCTR).KeyValue = KeyValue Then
                        Return True
                    End If
                Else
                    If Object.Equals(MyBase.Item(liCTR).KeyValue, KeyValue) Then
                        Return True
                    End If
                End If

                liCTR += 1
            Loop

            Return False
        End Function

        Partial Private Class ItemComparer
            Implements IComparer(Of SortedItem)

            Private mSortType As SortTypes
            Private mbReverse As Boolean

            Public Sub New(ByVal SortType As SortTypes, ByVal Reverse As Boolean)
                mSortType = SortType
                mbReverse = Reverse
            End Sub

            Public Function Compare(ByVal x As SortedItem, ByVal y As SortedItem) As Integer Implements IComparer(Of SortedItem).Compare
                Dim loFirst As Object = x.SortValue
                Dim loSecond As Object = y.SortValue

                ' Reverse swaps the operands rather than negating the result, so descending order
                ' comes from the same comparison.
                If Me.mbReverse Then
                    loFirst = y.SortValue
                    loSecond = x.SortValue
                End If

                Select Case Me.mSortType
                    Case SortTypes.INTEGER_SORT
                        ' The difference gives the sign the sort needs: 3 and 5 give -2, placing 3
                        ' first, and reversed they give 2. CInt rounds first, so 2.6 sorts as 3.
                        Return CInt(loFirst) - CInt(loSecond)
                    Case SortTypes.DATE_SORT
                        Return Date.Compare(CDate(loFirst), CDate(loSecond))
                    Case Else
                        ' STRING_SORT lands here; String.Compare is case-sensitive and
                        ' culture-aware, and numbers compare as text, so 10 sorts before 9.
                        Return String.Compare(CStr(loFirst), CStr(loSecond))
                End Select
            End Function
        End Class
    End Class

#End Region

End Class
End Namespace
