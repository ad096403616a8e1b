' Nested helper types for the import-layout form: a searchable list of column mappings and a small
' drag helper. Each mapping ties a code, a group name and a control together. Lookups find a
' mapping by code or by control, either alone or widened to every mapping with the same name.
' DragInfo stores the start of a drag and turns later mouse positions into a new control location.
Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits Form

    ''' <summary>
    ''' Every lookup is a linear scan in list order. Duplicate codes or controls are allowed, and
    ''' the single-item getters return the first match.
    ''' </summary>
    Private Class ColumnMappingSet
        Inherits List(Of ColumnMapping)

        ''' <summary>
        ''' Despite the parameter name, this matches on Name, not Code. It returns a new set that
        ''' holds the same mapping objects, or an empty set when nothing matches.
        ''' </summary>
        Public Function FilterByCode(ByVal value As String) As ColumnMappingSet
            Dim result As New ColumnMappingSet
            For Each mapping As ColumnMapping In Me
                If mapping.Name = value Then
                    result.Add(mapping)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Resolves the first mapping with this code to its Name and returns the whole group. If no
        ''' code matches it returns Nothing, unlike FilterByControl.
        ''' </summary>
        Public Function CollectMatchingNames(ByVal code As String) As ColumnMappingSet
            For Each mapping As ColumnMapping In Me
                If mapping.Code = code Then
                    Return FilterByCode(mapping.Name)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Controls are compared by reference. With no match the empty set is returned, so callers
        ''' need no Nothing check here.
        ''' </summary>
        Public Function FilterByControl(ByVal ctrl As Control) As ColumnMappingSet
            Dim result As New ColumnMappingSet
            For Each mapping As ColumnMapping In Me
                If mapping.BoundControl Is ctrl Then
                    Return FilterByCode(mapping.Name)
                End If
            Next
            Return result
        End Function

        Default Public Overloads Property Item(ByVal code As String) As ColumnMapping
            Get
                For Each mapping As ColumnMapping In Me
                    If mapping.Code = code Then
                        Return mapping
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As ColumnMapping)
                ' Copies the fields onto every entry with this code instead of replacing list
                ' slots. Code held elsewhere that points at those objects sees the change.
                For Each mapping As ColumnMapping In Me
                    If mapping.Code = code Then
                        mapping.Code = value.Code
                        mapping.Name = value.Name
                        mapping.BoundControl = value.BoundControl
                    End If
                Next
            End Set
        End Property

        Default Public Overloads Property Item(ByVal ctrl As Control) As ColumnMapping
            Get
                For Each mapping As ColumnMapping In Me
                    If mapping.BoundControl Is ctrl Then
                        Return mapping
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As ColumnMapping)
                For Each mapping As ColumnMapping In Me
                    If mapping.BoundControl Is ctrl Then
                        mapping.Code = value.Code
                        mapping.Name = value.Name
                        mapping.BoundControl = value.BoundControl
                    End If
                Next
            End Set
        End Property
    End Class

    Public Class ColumnMapping
        Public Code As String
        Public Name As String
        Public BoundControl As Control

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Code is the field's own text; Name groups fields that must be placed together; the
        ''' control is the label the user drags onto the grid.
        ''' </summary>
        Public Sub New(ByVal code As String, ByVal name As String, ByVal boundControl As Control)
            Me.Code = code
            Me.Name = name
            Me.BoundControl = boundControl
        End Sub
    End Class

#Region "Drag and Drop Support"
    ''' <summary>
    ''' Created when a drag begins, so later moves are measured from the first mouse point.
    ''' </summary>
    Public Class DragInfo
        Public Property InitialMouseCoords As Point
        Public Property InitialLocation As Point

        Public Sub New(ByVal MouseCoords As Point, ByVal Location As Point)
            Me.InitialMouseCoords = MouseCoords
            Me.InitialLocation = Location
        End Sub

        ''' <summary>
        ''' Adds the mouse offset to the start location. For example, start (10,20) with mouse
        ''' (100,100), then mouse (130,90) gives (40,10).
        ''' </summary>
        Public Function NewLocation(ByVal MouseCoords As Point) As Point
            Return New Point(Me.InitialLocation.X + (MouseCoords.X - Me.InitialMouseCoords.X),
                             Me.InitialLocation.Y + (MouseCoords.Y - Me.InitialMouseCoords.Y))
        End Function
    End Class
#End Region

End Class
End Namespace
