Namespace WelroDex
''' <summary>
''' A List Class as an alternative to Dictionary
''' </summary>
''' <typeparam name="T">List Key</typeparam>
''' <typeparam name="ValueType">Valuetype</typeparam>
<Serializable()> Public Class clUnSortedList(Of T, ValueType)
    Implements IDisposable

    ''' <summary>
    ''' KeyList and ValueList are parallel: the value for KeyList(i) is ValueList(i), so every add
    ''' or remove must change both lists at the same position.
    ''' </summary>
    Friend KeyList As New List(Of T)
    Friend ValueList As New List(Of ValueType)


#Region "Properties"

    ''' <summary>
    ''' Accessor for the Keys List
    ''' </summary>
    ''' <value>List of type T</value>
    ''' <returns>List of type T</returns>
    ''' <remarks>Keys and Values are Locked Together</remarks>
    Public Property Keys() As List(Of T)
        Get
            ' This is the live list, so edits made through it change the collection itself.
            Return KeyList
        End Get
        Set(ByVal value As List(Of T))
            ' Assigning a new list breaks the pairing unless Values is replaced with a list of the
            ' same length in matching order.
            KeyList = value
        End Set
    End Property
    ''' <summary>
    ''' Accessor for the Values List
    ''' </summary>
    ''' <value>A List of type ValueType</value>
    ''' <returns>A list of type ValueType</returns>
    ''' <remarks>Keys and Values are Locked Together</remarks>
    Public Property Values() As List(Of ValueType)
        Get
            Return ValueList
        End Get
        Set(ByVal value As List(Of ValueType))
            ValueList = value
        End Set
    End Property

    ''' <summary>
    ''' Number of items in the list
    ''' </summary>
    ''' <returns>Number of elements in List</returns>
    ''' <remarks>Short for KeyList.Count</remarks>
    Public Function Count() As Long
        Return KeyList.Count
    End Function

    ''' <summary>
    ''' Clears both the Keys and Values list
    ''' </summary>
    ''' <remarks>Both List fall inside the Class</remarks>
    Public Sub Clear()
        KeyList.Clear()
        ValueList.Clear()

    End Sub

    ''' <summary>
    ''' This will retrieve the value for a Key or will set a value for a key
    ''' </summary>
    ''' <param name="Key">Key to Get Value from</param>
    ''' <value>Value to set to value of Key</value>
    ''' <returns>Value of Type ValueType corresponding to the Key</returns>
    Default Public Property Item(ByVal Key As T) As ValueType
        Get
            Dim intIndex As Long = KeyList.IndexOf(Key)
            If intIndex >= 0 Then Return ValueList.Item(CInt(intIndex))
            ' A missing key gives the default of ValueType (0 for numeric types, Nothing for
            ' reference types), so a missing key looks the same as a stored default.
            Return Nothing
        End Get
        Set(ByVal Value As ValueType)
            Dim intIndex As Long = KeyList.IndexOf(Key)
            ' The key must already be present, because this setter never adds a new pair.
            ValueList.Item(CInt(intIndex)) = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' This adds a key and a value to the appropriate list
    ''' </summary>
    ''' <param name="key">The key to add</param>
    ''' <param name="value">The value to add</param>
    ''' <returns>Integer Count of total items</returns>
    ''' <remarks>Both List fall inside the Class</remarks>
    Public Function Add(ByVal key As T, ByVal Value As ValueType) As Integer

        ' Duplicate keys are rejected with -1 instead of an exception, and this check scans the
        ' whole list.
        If KeyList.Contains(key) = False Then
            KeyList.Add(key)
            ValueList.Add(Value)
            ' This is the count after adding, so the third pair returns 3.
            Return KeyList.Count
        End If

        Return -1

    End Function

    ''' <summary>
    ''' Removes a particular key and it's accompanying value from the list.
    ''' </summary>
    ''' <param name="Key">Key of type T to be removed</param>
    ''' <returns>True/False based on success of Remove Statement</returns>
    ''' <remarks>This Removes Based on Index</remarks>
    Public Function Remove(ByVal Key As T) As Boolean
        Dim pos As Integer = KeyList.IndexOf(Key)
        If pos >= 0 Then
            KeyList.RemoveAt(pos)
            ' Removing at the same index keeps the two lists aligned.
            ValueList.RemoveAt(pos)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tests whether a particular key exists in the list
    ''' </summary>
    ''' <param name="Key">Key to test for</param>
    ''' <returns>True or False if the key exists</returns>
    ''' <remarks>CaseSensitive</remarks>
    Public Function ContainsKey(ByVal Key As T) As Boolean
        Return KeyList.Contains(Key)
    End Function

    ''' <summary>
    ''' Tests whether a particular value exists in the list
    ''' </summary>
    ''' <param name="Value">Value to test for</param>
    ''' <returns>True or False if the value exists</returns>
    ''' <remarks>CaseSensitive</remarks>
    Public Function ContainsValue(ByVal Value As ValueType) As Boolean
        Return ValueList.Contains(Value)
    End Function

#End Region


#Region "IDisposable Support"
    Public Overridable Sub Dispose() Implements IDisposable.Dispose

    End Sub

#End Region


End Class
End Namespace
